Imports NORNETO.ModMain
Imports NORNETO.MODsoils

Module MOD_Seismic
    ''' <summary>
    ''' Entry point for one stage MyN and one wall. MyW.EQI/EQJ end up holding earth pressure plus
    ''' scaled water, plus inertia unless AddInertiaToHydrodynamicB redirects it; MyW.EQIw/EQJw hold
    ''' the scaled water alone. PassSeismicToStageB makes it also store the stage totals
    ''' ST.EQ_FEQsoil and ST.EQ_FEQwater. tempECHO is passed by reference through every routine it
    ''' calls, so their log lines accumulate in call order.
    ''' </summary>
    Public Sub Calculate_Seismic_Pres(ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef MyW As Wall, _
                                      ByRef ST As Stage, ByRef GWT As GroundWater, _
                                      ByRef MyI As ProjectInformation, ByRef MyB As Boring, _
                                      ByRef tempUserCode As General_SoilCode, _
                                      ByVal IncludeOnlyHydrodynamicB As Boolean, ByRef tempECHO As String, _
                                      ByVal PassSeismicToStageB As Boolean, _
                                      ByVal AddInertiaToHydrodynamicB As Boolean, _
                                      ByRef DS As DesignSection, ByRef Windex As Integer, _
                                      ByRef UseCustomLineMode As Boolean, ByRef MySoils() As Soil, ByRef MySpaceS As String)

        Dim tempDS() As Double
        Dim tempHydroPres() As Double
        Dim tempHydroF As Double = 0.0#
        Dim IsValid As Boolean = False
        Dim i As Integer
        Dim kFlag As Double = 1.0#
        ' Fixed to True, so when CALC_EQ_Wood reaches its automatic variant from here, that
        ' variant replaces its stepped diagram with a single averaged value.
        Dim UseAverageEQB As Boolean = True
        ' The stage totals are cleared first, so if seismic is off or the Try block below stops
        ' early they read zero instead of whatever they held before.
        If PassSeismicToStageB = True Then
            ST.EQ_FEQsoil = 0.0#
            ST.EQ_FEQwater = 0.0#
        End If

        ' DEFINE KFLAG FOR HYDRODYNAMIC COMPONENT
        kFlag = ST.EQ_kFlag
        If ST.EQ_Use = True Then
            ' A rigid wall goes straight to the Wood pressures. It skips the building-code
            ' acceleration update, the acceleration log line and the hydrodynamic-only shortcut,
            ' but still receives hydrodynamic water and inertia below.
            If ST.EQ_WallIsRigid = True Then
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                '  WALL IS RIGID: SEISMIC PRESSURES WITH WOOD METHOD,
                '    ST.EQ_Method is irrelevant
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                tempECHO = tempECHO & MySpaceS & "* SEISMIC PRESSURES ADDED AS EXTERNAL LOADS WITH WOOD METHOD (RIGID WALL BEHAVIOR)." & vbCrLf
                CALC_EQ_Wood(MyN, DR_SIDE, MyW, ST, GWT, MyI, MyB, tempUserCode, UseAverageEQB, tempECHO, DS, UseCustomLineMode, MySpaceS)
            Else

                If ST.EQ_UseCodeAx = True Then
                    ' Seismic_BuildingCodeAx can rewrite ST.EQ_ax and ST.EQ_ay (through
                    ' DM08_EQ_Italian). It must therefore run before the accelerations are logged
                    ' and before any method reads them.
                    Seismic_BuildingCodeAx(MyW, ST, MyI.UnitSystem, ST.EQ_CodeIndex)
                End If

                tempECHO = tempECHO & MySpaceS & "*Stage " & MyN & ", Wall " & Windex & _
                              ", SEISMIC Ax= " & Math.Round(ST.EQ_ax, 5) & " g, Az= " & _
                              Math.Round(ST.EQ_ay, 5) & "g" & vbCrLf & vbCrLf

                If IncludeOnlyHydrodynamicB = True Then
                    For i = 0 To MyW.EQI.GetUpperBound(0)
                        MyW.EQI(i, MyN) = 0.0#
                        MyW.EQJ(i, MyN) = 0.0#
                    Next i
                    GoTo myNextLOOP
                End If

                ' The chosen method writes EQI/EQJ for stage MyN. Method 2 writes nothing here,
                ' and methods 3 and 6 both use the linear diagram stored in
                ' ST.EQ_Ztop/Zbot/Utop/Ubot.
                Select Case ST.EQ_Method
                    Case 0
                        tempECHO = tempECHO & MySpaceS & "* SEISMIC PRESSURES ADDED AS EXTERNAL LOADS WITH SEMIRIGID METHOD" & vbCrLf
                        Seismic_SEMIRIGID(MyN, DR_SIDE, MyW, ST, GWT, MyI, tempECHO, MySpaceS)
                        ' Forcing kFlag to 0 makes CALC_EQ_Hydrodynamic drop water pressure at
                        ' nodes below the soil surface. With this method only free water above the
                        ' soil gets a hydrodynamic load, and the log below prints the impervious
                        ' line.
                        kFlag = 0.0#

                    Case 1
                        tempECHO = tempECHO & MySpaceS & "* SEISMIC PRESSURES ADDED AS EXTERNAL LOADS WITH RICHARDS-SHI METHOD." & vbCrLf & _
                                                         MySpaceS & "*         EQ pressure redistributed as a trapezoid with center as 60% of H." & vbCrLf
                        '     CALC_EQ_R handles soil removal due to excavation.
                        CALC_EQ_R_SHI(MyN, DR_SIDE, MyW, ST, GWT, MyI, tempECHO, MySpaceS)

                    Case 2

                    Case 3
                        tempECHO = tempECHO & MySpaceS & "* SEISMIC PRESSURES ADDED AS EXTERNAL LOADS WITH USER DEFINED PRESSURES." & vbCrLf
                        CALC_EQ_USER(MyN, DR_SIDE, MyW, ST)

                    Case 4
                        tempECHO = tempECHO & MySpaceS & "* SEISMIC PRESSURES ADDED AS EXTERNAL LOADS WITH WOOD METHOD (RIGID WALL BEHAVIOR)." & vbCrLf
                        CALC_EQ_Wood(MyN, DR_SIDE, MyW, ST, GWT, MyI, MyB, tempUserCode, UseAverageEQB, tempECHO, DS, UseCustomLineMode, MySpaceS)

                    Case 5
                        tempECHO = tempECHO & MySpaceS & "* SEISMIC PRESSURES ADDED AS EXTERNAL LOADS WITH MONONOBE-OKABE." & vbCrLf
                        ' ST.EQ_kFlag is reused as the Mononobe permeability check (-1 automatic,
                        ' 1 pervious, 0 impervious). The surface angle is passed as zero.
                        CALC_EQ_R_MononobeEC8(MyN, DR_SIDE, MyW, ST, GWT, MyI, ST.EQ_kFlag, 0.0#, tempECHO, MySpaceS)


                    Case 6
                        tempECHO = tempECHO & MySpaceS & "* SEISMIC PRESSURES ADDED AS EXTERNAL LOADS WITH USER DEFINED PRESSURES." & vbCrLf
                        CALC_EQ_USER(MyN, DR_SIDE, MyW, ST)


                End Select
            End If

' Both the normal method path and the hydrodynamic-only shortcut continue here.
myNextLOOP:

            ' Only the log line depends on kFlag here; the same value then drives how
            ' CALC_EQ_Hydrodynamic handles water inside the soil.
            Select Case kFlag
                Case -1
                    tempECHO = tempECHO & MySpaceS & "* HYDRODYNAMIC SEISMIC PRESSURES ADDED AS EXTERNAL LOADS WITH AUTO DETECTION BASED ON EC8 PERMEABILITY LIMITS." & vbCrLf


                Case 0
                    tempECHO = tempECHO & MySpaceS & "* HYDRODYNAMIC SEISMIC PRESSURES ADDED AS EXTERNAL LOADS, ALL SOILS TREATED AS IMPERVIOUS." & vbCrLf

                Case 1
                    tempECHO = tempECHO & MySpaceS & "* HYDRODYNAMIC SEISMIC PRESSURES ADDED AS EXTERNAL LOADS, ALL SOILS TREATED AS PERVIOUS." & vbCrLf


            End Select

            Call CALC_EQ_Hydrodynamic(MyN, kFlag, DR_SIDE, MyW, ST, GWT, MyI, MyB, tempUserCode, tempDS, tempHydroPres, _
                               ST.EQ_HydroDynamic_UsePressures, tempECHO, MySoils, DS, UseCustomLineMode)

            ' Multiplier read from the first S entry of the soil code. It scales the water values
            ' added below and both stage totals; the earth-pressure values already in EQI/EQJ are
            ' not rescaled here.
            Dim tempEQF As Double = 1.0#

            Try
                tempEQF = tempUserCode.S(0).F_EQ

                ' i becomes the last node index. The J value there would begin a segment below the
                ' last node, so it is cleared before summing.
                i = tempDS.GetUpperBound(0)
                tempHydroPres(i) = 0.0#

                If tempEQF <> 1.0# Then
                    tempECHO = tempECHO & MySpaceS & "* SEISMIC SOIL & HYDRODYNAMIC PRESSURES MULTIPLIED BY FACTOR OF " & tempEQF & vbCrLf
                End If

                ' The log accumulated so far goes to MyScratch.WriteMSG here. Lines appended later
                ' by the inertia routines are not part of this write.
                Call MyScratch.WriteMSG(tempECHO)

                Dim tempFsoil As Double = 0.0#
                Dim tempFwater As Double = 0.0#

                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' ADD EFFECTS OF HYDRODYNAMIC AND EQ
                ' EQI,EQJ ARE PURELY SEISMIC
                ' EQIw,EQJw ARE HYDRODYNAMIC
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                If PassSeismicToStageB = True Then
                    For i = 0 To i - 1
                        tempFwater = tempFwater + Math.Abs(tempHydroPres(i) + tempDS(i + 1)) * tempEQF * 0.5 * (MyW.EL(i) - MyW.EL(i + 1))
                        tempFsoil = tempFsoil + Math.Abs(MyW.EQJ(i, MyN) + MyW.EQI(i + 1, MyN)) * tempEQF * 0.5 * (MyW.EL(i) - MyW.EL(i + 1))
                    Next
                    ST.EQ_FEQsoil = tempFsoil
                    ST.EQ_FEQwater = tempFwater
                End If

                ' EQIw/EQJw are overwritten with the scaled water values, while EQI/EQJ get the
                ' same values added on top of the earth pressure. EQI/EQJ therefore become the
                ' combined load and EQIw/EQJw the water part alone.
                For i = 0 To tempDS.GetUpperBound(0)
                    MyW.EQIw(i, MyN) = tempDS(i) * tempEQF
                    MyW.EQJw(i, MyN) = tempHydroPres(i) * tempEQF
                    MyW.EQI(i, MyN) += tempDS(i) * tempEQF
                    MyW.EQJ(i, MyN) += tempHydroPres(i) * tempEQF

                Next
            Catch ex As Exception
                i = i
            End Try

            ' complete calculation
            If ST.EQ_UseWallInertia = True Then
                Call Seismic_AddWallInertiaEffects(MyN, ST.EQ_ax, DR_SIDE, _
                                                   MyW, MyI, ST, _
                                                   tempECHO, AddInertiaToHydrodynamicB)

                Try
                    ' Each design-section wall element that is active in stage MyN and has
                    ' WallIndex equal to Windex adds inertia over its own elevation range. An
                    ' exception ends this loop silently.
                    For i = 0 To DS.WallElements.GetUpperBound(0)
                        If DS.WallElements(i).IsActive(MyN) = True And DS.WallElements(i).WallIndex = Windex Then
                            Call Seismic_AddWallElementInertiaEffects(DS.WallElements(i), _
                                                                        MyN, ST.EQ_ax, DR_SIDE, _
                                                                        MyW, MyI, ST, _
                                                                        tempECHO, AddInertiaToHydrodynamicB, _
                                                                        Windex, WallSections)
                        End If
                    Next
                Catch ex As Exception

                End Try

            End If

        End If

    End Sub
    ''' <summary>
    ''' Richards-Shi coefficient for angle F and C, both entering the trigonometric and division
    ''' terms. GZ1 is reduced by (1 - aY) to GZ2. TH is the angle of the combined acceleration. When
    ''' TH is not below F the formula is skipped and 0 is returned, except that TH = F = 0 returns
    ''' 1. isVALID is True for TH &lt; F or that zero case, and an exception leaves 0.
    ''' </summary>
    Public Function KAE_R_SHI(ByRef F As Double, ByRef C As Double, ByRef aX As Double, ByRef aY As Double, ByRef GZ1 As Double, ByRef isVALID As Boolean) As Double
        ' Richards -Shi 1994,
        Dim TH As Double
        isVALID = False
        KAE_R_SHI = 0.0#
        Try
            '      Assume Kae has same triangular shaped diagram as Ka......
            TH = Math.Atan(aX / (1 - aY))
            If TH < F Then
                isVALID = True
            Else
                If TH = 0.0# And F = 0.0# Then
                    isVALID = True
                    KAE_R_SHI = 1.0#
                End If
                GoTo myNEXT
            End If
            Dim GZ2 As Double
            Dim TFR As Double
            ' Example: GZ1=100 and aY=0.1 give GZ2=90. With C=0 the root reduces to √(tan²F -
            ' tan²TH), which is real only while TH < F; that is why the angle check comes first.
            GZ2 = (1 - aY) * GZ1
            TFR = 2.0# / Math.Cos(F) * Math.Sqrt((Math.Tan(F) + C / GZ2) ^ 2 - Math.Tan(TH) ^ 2)
            KAE_R_SHI = (1 + Math.Sin(F) ^ 2) / (Math.Cos(F) ^ 2) + C * 2.0# * Math.Tan(F) / GZ2 - TFR
        Catch ex As Exception
        End Try

myNEXT:

    End Function

    ''' <summary>
    ''' The Kae value of KAE_R_SHI (tempK1) minus the same formula with GZ1 unreduced and tan TH
    ''' taken as zero (tempK2), so the result is the seismic increment alone. There is no angle
    ''' check here and isVALID stays False, so callers compare TH with the friction themselves. A
    ''' negative value under the root gives NaN, not an exception.
    ''' </summary>
    Public Function KEFF_R_SHI(ByRef F As Double, ByRef C As Double, ByRef aX As Double, ByRef aY As Double, ByRef GZ1 As Double, ByRef isVALID As Boolean) As Double
        ' Richards -Shi 1994,
        Dim TH As Double, GZ2 As Double, TFR As Double
        Dim tempK1 As Double, tempK2 As Double, tempK3 As Double
        isVALID = False
        KEFF_R_SHI = 0.0#
        Try
            '      Assume Kae has same triangular shaped diagram as Ka......
            TH = Math.Atan(aX / (1 - aY))
            GZ2 = (1 - aY) * GZ1
            TFR = 2.0# / Math.Cos(F) * Math.Sqrt((Math.Tan(F) + C / GZ2) ^ 2 - Math.Tan(TH) ^ 2)
            tempK1 = (1 + Math.Sin(F) ^ 2) / (Math.Cos(F) ^ 2) + C * 2.0# * Math.Tan(F) / GZ2 - TFR
            tempK2 = (1.0# + Math.Sin(F) ^ 2) / Math.Cos(F) ^ 2 + C * 2.0# * Math.Tan(F) / GZ1 - 2.0# * (Math.Tan(F) + C / GZ1) / Math.Cos(F)
            KEFF_R_SHI = tempK1 - tempK2
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Returns the same value as the six-argument overload and also appends a step-by-step trace
    ''' (angle, stresses, Kae, static term, difference) to tempECHO. Callers replace the silent
    ''' result with this one at sample nodes, so the two overloads must stay algebraically
    ''' identical.
    ''' </summary>
    Public Function KEFF_R_SHI(ByRef F As Double, ByRef C As Double, ByRef aX As Double, ByRef aY As Double, ByRef GZ1 As Double, ByRef isVALID As Boolean, ByRef tempECHO As String, ByRef MySpaceS As String) As Double
        ' Richards -Shi 1994,
        Dim TH As Double, GZ2 As Double, TFR As Double, tempK1 As Double, tempK2 As Double, tempK3 As Double
        isVALID = False
        KEFF_R_SHI = 0.0#
        Try
            '      Assume Kae has same triangular shaped diagram as Ka......
            TH = Math.Atan(aX / (1 - aY))
            GZ2 = (1 - aY) * GZ1
            TFR = 2.0# / Math.Cos(F) * Math.Sqrt((Math.Tan(F) + C / GZ2) ^ 2 - Math.Tan(TH) ^ 2)
            tempK1 = (1 + Math.Sin(F) ^ 2) / (Math.Cos(F) ^ 2) + C * 2.0# * Math.Tan(F) / GZ2 - TFR
            ' Angles are printed in degrees (radians × 180/π) and rounded for display only; the
            ' returned value is not rounded.
            tempECHO = tempECHO & MySpaceS & "* Acceleration angle TH= " & Math.Round(TH * 180 / Math.PI, 2) & " deg" & vbCrLf
            tempECHO = tempECHO & MySpaceS & "*     friction    = " & Math.Round(F * 180 / Math.PI, 2) & " deg, cohesion= " & Math.Round(C, 3) & " " & GeneralInfo.UnitS & vbCrLf
            tempECHO = tempECHO & MySpaceS & "*     gz          = (1-aZ) x SV = (1 - " & Math.Round(aY, 3) & " x " & Math.Round(GZ1, 3) & GeneralInfo.UnitS & ") = " & Math.Round(GZ2, 3) & GeneralInfo.UnitS & vbCrLf
            tempECHO = tempECHO & MySpaceS & "*     temp.factor = 2 x [tan(fr) + (c /gz)^2 - tan(TH)^2] /cos(fr) = " & Math.Round(TFR, 3) & vbCrLf
            tempECHO = tempECHO & MySpaceS & "*     Kae         = (1+sin(fr)^2)/Cos(fr))^2 + 2 x c x tan(fr)/gz - temp.factor = " & Math.Round(tempK1, 4) & " (equation 13, Richards Shi 1994) " & vbCrLf
            tempK2 = (1.0# + Math.Sin(F) ^ 2) / Math.Cos(F) ^ 2 + 2.0# * C * Math.Tan(F) / GZ1 - 2.0# * (Math.Tan(F) + C / GZ1) / Math.Cos(F)
            tempECHO = tempECHO & MySpaceS & "*     Kzero.g     = (1+Sin(fr)^2)/(Cos(fr)) ^ 2 + 2 x c x tan(fr) / (SV) - 2 * (Tan(fr) + c / SV) / Cos(fr) = " & Math.Round(tempK2, 3) & vbCrLf
            KEFF_R_SHI = tempK1 - tempK2
            tempECHO = tempECHO & MySpaceS & "*     Keffective  = Kae - Kzero.g = " & Math.Round(KEFF_R_SHI, 4) & vbCrLf
        Catch ex As Exception
        End Try

    End Function

    Public Sub CALC_EQ_R_SHI(ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef MyW As Wall, ByRef ST As Stage, _
                           ByRef GWT As GroundWater, ByRef MyI As ProjectInformation, _
                           ByRef tempECHO As String, ByRef MySpaceS As String)
        ' Richards -Shi 1994,

        Dim tempIsValid As Boolean
        Dim tempWG As Double = 0.0#


        Dim tempNd As Integer = MyW.Nd
        Dim iBot1 As Integer
        ' iBot1 is the node found for the ground on the side opposite the one DR_SIDE loads: the
        ' right surface's first point for DR_SIDE ≤ 0, the left surface's last point otherwise.
        If DR_SIDE <= 0 Then
            iBot1 = Find_iAtEL(MyW, ST.SurfaceR(0).Y)
        Else
            Dim j1 As Integer = ST.SurfaceL.GetUpperBound(0)
            iBot1 = Find_iAtEL(MyW, ST.SurfaceL(j1).Y)
        End If

        If ST.EQ_Hexc = True Then
            tempNd = iBot1
        End If


        ' tempiBOTTOM is used as the top node of the redistributed diagram. It starts at
        ' MyW.iSur(MyN) and moves to the loaded side's own grade when the opposite ground stands
        ' higher; in that case tempNd returns to the full wall depth.
        Dim tempiBOTTOM As Integer = MyW.iSur(MyN)
        Dim tempiGRADE As Double = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
        Dim tempiGR01 As Double = ST.SurfaceR(0).Y

        If DR_SIDE = -1 Then
            If tempiGR01 > tempiGRADE Then
                tempiBOTTOM = Find_iAtEL(MyW, tempiGRADE)
                tempNd = MyW.Nd
            End If
        ElseIf DR_SIDE = 1 Then
            If tempiGR01 < tempiGRADE Then
                tempiBOTTOM = Find_iAtEL(MyW, tempiGR01)
                tempNd = MyW.Nd
            End If
        End If

        ' The per-node arrays are sized to tempNd, so with ST.EQ_Hexc they reach only the
        ' excavation-limited bottom. Dragi/Dragj are sized to the full wall because the trapezoid
        ' below can extend to MyW.Nd.
        Dim KeffI(tempNd) As Double, KeffJ(tempNd) As Double, LiqPres(tempNd) As Double, KaE(tempNd) As Double, Ka(tempNd) As Double
        Dim RA(tempNd) As Double, RP(tempNd) As Double
        Dim ALPHA(tempNd) As Double, DFR(tempNd) As Double
        Dim Diag(tempNd) As Double
        Dim tempFR As Double
        Dim tempC As Double
        Dim tempSV As Double
        Dim tempSVT As Double
        Dim EQKl(tempNd) As Double
        Dim EQKr(tempNd) As Double
        Dim tempSVg As Double
        Dim ax As Double
        Dim ay As Double
        Dim TH As Double
        Dim FRA(tempNd) As Double
        Dim FRP(tempNd) As Double
        Dim EQi(tempNd) As Double
        Dim EQj(tempNd) As Double
        Dim DFRa(tempNd) As Double
        Dim DFRp(tempNd) As Double
        Dim CpressA(tempNd) As Double
        Dim CpressP(tempNd) As Double
        Dim Dragi(MyW.Nd) As Double
        Dim Dragj(MyW.Nd) As Double
        Dim tempECHO2 As String
        Dim tempOut As String
        Dim tempScaleFactor As Double
        Dim tempWallFriction As Double
        Dim tempPressure As Double
        Dim tempBuoyancy As Double = 0.0#
        Dim tempFTHRUST As Double
        Dim tempiBOTTOM2 As Double
        Dim tempBe As Double
        Dim tempAfac As Double
        Dim tempCODE As Double
        Dim tempWL As Double
        Dim tempWR As Double

        Dim tempInit As Integer
        Dim Kaeq As Double
        Dim MyL As Double
        Dim myPHUp As Double
        Dim isPervious As Boolean
        Dim tempSn As Double
        Dim tempSn2 As Double
        Dim Dh As Double
        Dim tempNWimpervious As Double
        Dim tempNWpervious As Double
        Dim tempNXexc As Double
        Dim tempSv1 As Double
        Dim tempSv2 As Double
        Dim tempSvL As Double
        Dim tempSvR As Double
        Dim ValidEQ1 As Boolean
        Dim counter As Integer
        Dim iTop As Integer
        Dim AlphaSurface As Double
        Dim NallowsEQ As Boolean
        Dim msg As String
        Dim ii As Integer

        ' Water levels come from GWT for stage MyN. When a custom water surface is on, it is
        ' sampled at MyW.X for the left value and at the right surface's first X for the other.
        Dim myWATER As Double = GWT.Z(MyN)
        Dim myWATEREXC As Double = GWT.Zexc(MyN)
        If GWT.UseCustomSurface(MyN) = True Then
            myWATER = GWT.CustomSurface(MyN).Y_Surface(MyW.X)
            myWATEREXC = GWT.CustomSurface(MyN).Y_Surface(ST.SurfaceR(0).X)
        End If

        ax = Math.Abs(ST.EQ_ax)
        ay = ST.EQ_ay
        ' TH = atan(ax / (1 - ay)). With ax=0.2 and ay=0 it is about 11.3°, so any node whose
        ' friction exceeds that angle passes the check below.
        TH = Math.Atan(ax / (1 - ay))


        ' Both factors are 1, so cohesion and friction enter the coefficients unchanged.
        tempScaleFactor = 1.0#
        tempWallFriction = 1.0#

        If DR_SIDE = -1 Then
            'LEFT SIDE CALCULATIONS
            Dim tempWT As Double = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y

            ' LiqPres(0) is the depth of free water above the left ground times GWT.g times
            ' MyI.ConvG. On the left it is computed but not subtracted from tempSVT; the
            ' right-side loop does subtract its own value.
            If tempWT < myWATER Then
                LiqPres(0) = (myWATER - tempWT) * GWT.g * MyI.ConvG
            End If

            For tempInit = 0 To tempNd
                tempSVT = MyW.SvTL(tempInit, MyN)
                tempC = MyW.SpLI(tempInit).c(MyN) * tempScaleFactor
                tempFR = MyW.SpLI(tempInit).Fr(MyN) * tempWallFriction
                If tempSVT > 0.0# Then
                    ' The silent call gives Keff at each stressed node. When the soil index
                    ' changes, or at the last node, the logging overload recomputes the same value
                    ' and writes a sample. counter is not set before this loop, so it starts at
                    ' zero. It is shared with the J check, so a J sample appears only where the J
                    ' soil index differs from the last one recorded.
                    KeffI(tempInit) = KEFF_R_SHI(tempFR, tempC, ax, ay, tempSVT, ValidEQ1)
                    If MyW.SpLI(tempInit).SoilIndex <> counter Or tempInit = tempNd Then
                        tempECHO = tempECHO & MySpaceS & "* Sample calculation at EL: " & Math.Round(MyW.EL(tempInit), 3) & vbCrLf
                        KeffI(tempInit) = KEFF_R_SHI(tempFR, tempC, ax, ay, tempSVT, ValidEQ1, tempECHO, MySpaceS)
                        Dragi(tempInit) = tempSVT * KeffI(tempInit) * (1 - ay)
                        tempECHO = tempECHO & MySpaceS & "*    Seismic pressure: EQ= SVtotal x Keffective * (1-Az) = " & Math.Round(Dragi(tempInit), 3) & " " & GeneralInfo.UnitS & vbCrLf & vbCrLf
                        counter = MyW.SpLI(tempInit).SoilIndex
                    End If
                End If
                ' Applied at every node. Where stress is not positive KeffI keeps its default 0,
                ' so the increment is 0. Example: SVT=150, Keff=0.12 and ay=0.05 give 150 × 0.12 ×
                ' 0.95 = 17.1.
                Dragi(tempInit) = tempSVT * KeffI(tempInit) * (1 - ay)
                ' The test uses the I-side friction and only aborts where total stress is
                ' positive, so nodes without stress above the ground do not stop the run.
                If TH < tempFR Then
                    ValidEQ1 = True
                Else
                    ValidEQ1 = False
                End If
                ' A failing node ends the coefficient loop. The jump skips the thrust and
                ' redistribution steps.
                If ValidEQ1 = False And tempSVT > 0.0# Then
                    msg = "Accelerations are outside permissible limits for" & vbCrLf
                    msg = msg & "Richards-Shi 1994 Method (same criteria as Mononobe-Okabe)" & vbCrLf
                    msg = msg & "Seismic calculation will be aborted."
                    MsgBox(msg, MsgBoxStyle.OkOnly, "DEEP: SEISMIC PRESSURES ERROR")
                    msg = "* " & msg.Replace(vbCrLf, vbCrLf & MySpaceS & "* ")
                    tempECHO = tempECHO & msg & vbCrLf
                    GoTo mySkipOut
                End If

                ' The J side uses the SpLJ soil, which can differ from SpLI at a layer boundary. A
                ' node on a boundary can therefore carry two different increments.
                tempC = MyW.SpLJ(tempInit).c(MyN) * tempScaleFactor
                tempFR = MyW.SpLJ(tempInit).Fr(MyN) * tempWallFriction

                If tempSVT > 0.0# Then
                    KeffJ(tempInit) = KEFF_R_SHI(tempFR, tempC, ax, ay, tempSVT, ValidEQ1)
                    If MyW.SpLJ(tempInit).SoilIndex <> counter Then
                        tempECHO = tempECHO & MySpaceS & "* Sample calculation at EL: " & Math.Round(MyW.EL(tempInit), 3) & vbCrLf
                        KeffJ(tempInit) = KEFF_R_SHI(tempFR, tempC, ax, ay, tempSVT, ValidEQ1, tempECHO, MySpaceS)
                        Dragj(tempInit) = tempSVT * KeffJ(tempInit) * (1 - ay)
                        tempECHO = tempECHO & MySpaceS & "*    Seismic pressure: EQ= SVtotal x Keffective * (1-Az) = " & Math.Round(Dragj(tempInit), 3) & " " & GeneralInfo.UnitS & vbCrLf & vbCrLf
                        counter = MyW.SpLJ(tempInit).SoilIndex
                    End If
                End If
                Dragj(tempInit) = tempSVT * KeffJ(tempInit) * (1 - ay)

                If TH < tempFR Then
                    ValidEQ1 = True
                Else
                    ValidEQ1 = False
                End If
                If ValidEQ1 = False And tempSVT > 0.0# Then
                    msg = "Accelerations are outside permissible limits for" & vbCrLf
                    msg = msg & "Richards-Shi 1994 Method (same criteria as Mononobe-Okabe)" & vbCrLf
                    msg = msg & "Seismic calculation will be aborted."
                    MsgBox(msg, MsgBoxStyle.OkOnly, "DEEP: SEISMIC PRESSURES ERROR")
                    msg = "* " & msg.Replace(vbCrLf, vbCrLf & MySpaceS & "* ")
                    tempECHO = tempECHO & msg & vbCrLf
                    GoTo mySkipOut
                End If
                CpressA(tempInit) = ax

            Next

            For tempInit = 0 To tempNd

                CpressP(tempInit) = Math.Abs(MyW.WpresL(tempInit, MyN)) * CpressA(tempInit)

            Next

        Else
            ' RIGHT SIDE CALCULATIONS
            Dim tempWT As Double = ST.SurfaceR(0).Y

            ' Free water standing above the right ground is taken off the total stress here, so
            ' its weight does not enter tempSVT.
            If tempWT < myWATEREXC Then
                LiqPres(0) = (myWATEREXC - tempWT) * GWT.g * MyI.ConvG
            End If

            ' counter starts at -1 on this side, so the first node with positive stress always
            ' writes a sample.
            counter = -1
            For tempInit = 0 To tempNd
                tempSVT = MyW.SvTR(tempInit, MyN) - LiqPres(0)
                tempC = MyW.SpRI(tempInit).c(MyN) * tempScaleFactor
                tempFR = MyW.SpRI(tempInit).Fr(MyN) * tempWallFriction
                If tempSVT > 0.0# Then
                    KeffI(tempInit) = KEFF_R_SHI(tempFR, tempC, ax, ay, tempSVT, ValidEQ1)
                    If MyW.SpRI(tempInit).SoilIndex <> counter Or tempInit = tempNd Then
                        tempECHO = tempECHO & MySpaceS & "* Sample calculation at EL: " & Math.Round(MyW.EL(tempInit), 3) & vbCrLf
                        KeffI(tempInit) = KEFF_R_SHI(tempFR, tempC, ax, ay, tempSVT, ValidEQ1, tempECHO, MySpaceS)
                        Dragi(tempInit) = tempSVT * KeffI(tempInit) * (1 - ay)
                        tempECHO = tempECHO & MySpaceS & "*    Seismic pressure: EQ= SVtotal x Keffective * (1-Az) = " & Math.Round(Dragi(tempInit), 3) & " " & GeneralInfo.UnitS & vbCrLf & vbCrLf
                        counter = MyW.SpRI(tempInit).SoilIndex
                    End If
                End If
                Dragi(tempInit) = tempSVT * KeffI(tempInit) * (1 - ay)

                If TH < tempFR Then
                    ValidEQ1 = True
                Else
                    ValidEQ1 = False
                End If
                ' On this side the abort shows the message box but does not append the message to
                ' tempECHO.
                If ValidEQ1 = False And tempSVT > 0.0# Then
                    msg = "Accelerations are outside permissible limits for" & vbCrLf
                    msg = msg & "Richards-Shi 1994 Method (same criteria as Mononobe-Okabe)" & vbCrLf
                    msg = msg & "Seismic calculation will be aborted."
                    MsgBox(msg, MsgBoxStyle.OkOnly, "DEEP: SEISMIC PRESSURES ERROR")
                    GoTo mySkipOut
                End If

                tempC = MyW.SpRJ(tempInit).c(MyN) * tempScaleFactor
                tempFR = MyW.SpRJ(tempInit).Fr(MyN) * tempWallFriction

                If tempSVT > 0 Then
                    KeffJ(tempInit) = KEFF_R_SHI(tempFR, tempC, ax, ay, tempSVT, ValidEQ1)
                    If MyW.SpRJ(tempInit).SoilIndex <> counter Then
                        tempECHO = tempECHO & MySpaceS & "* Sample calculation at EL: " & Math.Round(MyW.EL(tempInit), 3) & vbCrLf
                        KeffJ(tempInit) = KEFF_R_SHI(tempFR, tempC, ax, ay, tempSVT, ValidEQ1, tempECHO, MySpaceS)
                        Dragj(tempInit) = tempSVT * KeffJ(tempInit) * (1 - ay)
                        tempECHO = tempECHO & MySpaceS & "*    Seismic pressure: EQ= SVtotal x Keffective * (1-Az) = " & Math.Round(Dragj(tempInit), 3) & " " & GeneralInfo.UnitS & vbCrLf
                        counter = MyW.SpRJ(tempInit).SoilIndex
                    End If
                End If
                Dragj(tempInit) = tempSVT * KeffJ(tempInit) * (1 - ay)
                If TH < tempFR Then
                    ValidEQ1 = True
                Else
                    ValidEQ1 = False
                End If
                If ValidEQ1 = False And tempSVT > 0.0# Then
                    msg = "Accelerations are outside permissible limits for" & vbCrLf
                    msg = msg & "Richards-Shi 1994 Method (same criteria as Mononobe-Okabe)" & vbCrLf
                    msg = msg & "Seismic calculation will be aborted."
                    MsgBox(msg, MsgBoxStyle.OkOnly, "DEEP: SEISMIC PRESSURES ERROR")
                    GoTo mySkipOut
                End If
                CpressA(tempInit) = ax
            Next

            For tempInit = 0 To tempNd

                CpressP(tempInit) = Math.Abs(MyW.WpresR(tempInit, MyN)) * CpressA(tempInit)

            Next

        End If


        For tempInit = 0 To tempNd - 1
            MyL = MyW.EL(tempInit) - MyW.EL(tempInit + 1)
            tempBuoyancy = tempBuoyancy + MyL * Math.Max(Dragi(tempInit + 1) + Dragj(tempInit), 0.0#) / 2.0#
        Next

        ' The redistribution keeps the thrust. Be = 2F/L and the slope is 0.6·Be/L, so values fall
        ' from 0.8·Be at the top node to 0.2·Be at depth L, and the area (0.8 + 0.2)/2 · Be · L
        ' equals F. Example: F=100 and L=10 give Be=20, top 16, bottom 4.
        If ST.EQ_Hexc = False Then
            ' seismic forces redistributed as a trapezoid with center at 0.6 H
            tempInit = tempiBOTTOM

            MyL = MyW.EL(tempiBOTTOM) - MyW.EL(MyW.Nd)
            tempBe = 2 * tempBuoyancy / MyL '  tempBuoyancy is the total thrust
            tempAfac = 0.6 * tempBe / MyL
            For tempInit = tempiBOTTOM To MyW.Nd
                Dragi(tempInit) = 0.8 * tempBe - tempAfac * (MyW.EL(tempiBOTTOM) - MyW.EL(tempInit))
                Dragj(tempInit) = 0.8 * tempBe - tempAfac * (MyW.EL(tempiBOTTOM) - MyW.EL(tempInit))
            Next
            Dragi(tempiBOTTOM) = 0.0#

            Dragj(MyW.Nd) = 0.0#
        Else
            ' With excavation limiting, the same trapezoid spans tempiBOTTOM to tempNd. If iBot1
            ' lies above tempNd, which is possible after tempNd was reset to the full wall, the
            ' nodes below iBot1 are cleared.
            tempInit = tempiBOTTOM

            MyL = MyW.EL(tempInit) - MyW.EL(tempNd)
            tempBe = 2 * tempBuoyancy / MyL
            tempAfac = 0.6 * tempBe / MyL
            For tempInit = tempiBOTTOM To tempNd
                Dragi(tempInit) = 0.8 * tempBe - tempAfac * (MyW.EL(tempiBOTTOM) - MyW.EL(tempInit))
                Dragj(tempInit) = 0.8 * tempBe - tempAfac * (MyW.EL(tempiBOTTOM) - MyW.EL(tempInit))
            Next
            If iBot1 < tempNd Then
                Dragj(tempiBOTTOM) = 0.0#
                For tempInit = iBot1 + 1 To tempNd
                    Dragi(tempInit) = 0.0#
                    Dragj(tempInit) = 0.0#
                Next
                Dragi(MyW.Nd) = 0.0#
                Dragj(MyW.Nd) = 0.0#
            End If
        End If

        iTop = Math.Max(iTop, 0)
        EQi(iTop) = 0.0#

        ' EQi/EQj start at zero, so this is max(Drag, 0). Entries above tempiBOTTOM keep the
        ' values from the coefficient loops rather than trapezoid values.
        For tempInit = 0 To tempNd
            EQi(tempInit) = Math.Max(Dragi(tempInit) + EQi(tempInit), 0.0#)
            EQj(tempInit) = Math.Max(Dragj(tempInit) + EQj(tempInit), 0.0#)
        Next
' Reached normally and from an abort. After an abort EQi/EQj are still all zero, so zero pressure
' is written over nodes 0 to tempNd.
mySkipOut:
        ' DEFINE THE SIGN (DIRECTION) OF SEISMIC EARTH PRESSURE

        Select Case DR_SIDE
            ' DR_SIDE -1 stores the values as they are and 1 stores them negated; for any other
            ' DR_SIDE the wall arrays are not written here.
            Case -1
                For tempInit = 0 To tempNd
                    MyW.EQI(tempInit, MyN) = EQi(tempInit)
                    MyW.EQJ(tempInit, MyN) = EQj(tempInit)
                Next

            Case 1
                For tempInit = 0 To tempNd
                    MyW.EQI(tempInit, MyN) = -EQi(tempInit)
                    MyW.EQJ(tempInit, MyN) = -EQj(tempInit)
                Next

        End Select

        ' When pressures stop at the excavation, the J value at tempNd and both values of every
        ' node below are cleared, so nothing remains beneath that node.
        If ST.EQ_Hexc = True Then
            MyW.EQJ(tempNd, MyN) = 0.0#
            For tempInit = tempNd + 1 To MyW.Nd
                If tempInit > MyW.Nd Then GoTo myZERO
                MyW.EQI(tempInit, MyN) = 0.0#
                MyW.EQJ(tempInit, MyN) = 0.0#
myZERO:
            Next

        End If
    End Sub


    ''' <summary>
    ''' Semirigid method: a uniform pressure SVT × (1 - ay) × ax × ST.EQ_B applied from the top node
    ''' tempiBOTTOM down to tempNd and signed by -DR_SIDE. SVT is the loaded side's total vertical
    ''' stress at tempNd. Example: SVT=200, ay=0, ax=0.2 and EQ_B=0.5 give 20 at each node in range.
    ''' An exception ends the routine silently, keeping whatever was already written.
    ''' </summary>
    Public Sub Seismic_SEMIRIGID(ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef MyW As Wall, ByRef ST As Stage, ByRef GWT As GroundWater, ByRef MyI As ProjectInformation, ByRef tempECHO As String, ByRef MySpaceS As String)


        Dim tempNd As Integer = MyW.Nd, i As Integer

        ' With ST.EQ_Hexc, tempNd comes from Find_iExc and sets both the stress level and the
        ' lower end; otherwise the full wall depth is used.
        If ST.EQ_Hexc = True Then
            tempNd = Find_iExc(MyW, ST)
            tempECHO = tempECHO & MySpaceS & "* Seismic pressures are added only from top to excavation elevation" & vbCrLf
        Else
            tempECHO = tempECHO & MySpaceS & "* Seismic pressures are added from top to bottom of wall." & vbCrLf
        End If

        Dim tempDS(tempNd) As Double
        Dim tempiGRADE As Double = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
        Dim tempiGR01 As Double = ST.SurfaceR(0).Y
        Dim tempH As Double, tempSV1 As Double, tempSVT As Double, tempTOTAL As Double, tempSHappl As Double
        Dim tempBe1 As Double, tempBe2 As Double, tempAfac1 As Double, tempAfac2 As Double, tempALPHA As Double, tempiBOTTOM As Integer
        Dim WL1 As Double, WR1 As Double, wallC As Double
        Dim HallowDrag As Double
        Dim tempDSfactor As Double
        Dim tempA As Double
        Try

            tempiBOTTOM = MyW.iSur(MyN)
            ' SVT is read before the override below, so it stays at the original tempNd even when
            ' the rectangle is extended to MyW.Nd.
            Select Case DR_SIDE
                Case -1
                    tempSVT = MyW.SvTL(tempNd, MyN)
                    If tempiGR01 > tempiGRADE Then
                        tempiBOTTOM = Find_iAtEL(MyW, tempiGRADE)
                        tempNd = MyW.Nd
                    End If
                    tempECHO = tempECHO & MySpaceS & "* Surface elevation (left) ELtop = " & tempiGRADE & ", bottom (right) Elbot= " & tempiGR01 & vbCrLf
                Case 1
                    tempSVT = MyW.SvTR(tempNd, MyN)
                    If tempiGR01 < tempiGRADE Then
                        tempiBOTTOM = Find_iAtEL(MyW, tempiGR01)
                        tempNd = MyW.Nd
                    End If
                    tempECHO = tempECHO & MySpaceS & "* Surface elevation (left) ELtop = " & tempiGR01 & ", bottom (right) Elbot= " & tempiGRADE & vbCrLf
            End Select
            tempECHO = tempECHO & MySpaceS & "* Total vertical stress on retained side at ELexc SVT= " & Math.Round(tempSVT, 3) & MyI.UnitS & vbCrLf

            ' Height of the loaded zone, clamped at zero. At zero height SVT is dropped, so the
            ' pressure is 0 and the loop below does not run.
            tempH = MyW.EL(tempiBOTTOM) - MyW.EL(tempNd)
            tempH = Math.Max(tempH, 0.0#)
            If tempH = 0.0# Then tempSVT = 0.0#

            tempA = ST.EQ_R
            tempA = Math.Max(1.0#, tempA)

            tempSHappl = tempSVT * (1 - ST.EQ_ay) * ST.EQ_ax * ST.EQ_B
            tempECHO = tempECHO & MySpaceS & "* Seismic pressure (rectangular diagram) EQ =  SVFT x (1-Az) x Ax x Bfactor = " & vbCrLf
            tempECHO = tempECHO & MySpaceS & "*     EQ= " & Math.Round(tempSVT, 3) & " x (1 - " & Math.Round(ST.EQ_ay, 3) & ") x " & Math.Round(ST.EQ_ax, 3) & " x " & ST.EQ_B & " = " & Math.Round(tempSHappl, 3) & MyI.UnitS & vbCrLf & vbCrLf

            For i = tempiBOTTOM To tempNd
                MyW.EQI(i, MyN) = -DR_SIDE * tempSHappl
                MyW.EQJ(i, MyN) = -DR_SIDE * tempSHappl
            Next

            If ST.EQ_Hexc = True Then
                If tempNd < MyW.Nd Then
                    MyW.EQJ(tempNd, MyN) = 0.0#

                    For i = tempNd + 1 To MyW.Nd
                        MyW.EQI(i, MyN) = 0.0#
                        MyW.EQJ(i, MyN) = 0.0#
                    Next
                End If
            End If
            MyW.EQI(tempiBOTTOM, MyN) = 0.0#
            MyW.EQJ(tempNd, MyN) = 0.0#

            Dim tempPhi As Double = ST.EQ_ax
            Dim VSEQi(MyW.Nd) As Double, VSEQj(MyW.Nd) As Double

            Dim DeltaEQ As Double
            Dim nSoil As Integer = 0
            Dim tempZ As Double
            Dim FDelta As Double
            Dim sol_05 As Double


            Dim pA, GL, TGL As Double
            Dim iL As Integer, iR As Integer
            Dim j1 As Integer
            Dim HL As Double, HR As Double
            Dim WL As Double, WR As Double
            Dim rW As Double
            Dim Esurf As Double
            Dim pSurf As Double
            Dim tempFR As Double

            tempSVT = ST.EQ_ay
            rW = GWT.g * MyI.ConvG

            FDelta = 1.0#
            sol_05 = 1.0# - tempSVT

            Esurf = 1.0#

            pSurf = tempPhi * Esurf

            If DR_SIDE = -1 Then
                j1 = ST.SurfaceL.GetUpperBound(0)
                WL1 = ST.SurfaceL(j1).Y
                iL = Find_iAtEL(MyW, ST.SurfaceL(j1).Y)
                WL = GWT.Z(MyN)

            ElseIf DR_SIDE = 1 Then
                j1 = 0
                iL = Find_iAtEL(MyW, ST.SurfaceR(j1).Y)
                WL1 = ST.SurfaceR(j1).Y
                WL = GWT.Zexc(MyN)

            End If
            If DR_SIDE = -1 Then
                tempiGRADE = ST.SurfaceR(0).Y
                tempiGR01 = GWT.Zexc(MyN)

                iR = Find_iAtEL(MyW, ST.SurfaceR(0).Y)
            Else
                j1 = ST.SurfaceL.GetUpperBound(0)
                iR = Find_iAtEL(MyW, ST.SurfaceL(j1).Y)
                tempiGRADE = ST.SurfaceL(j1).Y
                tempiGR01 = GWT.Z(MyN)

            End If
            HL = Math.Max(WL - WL1, 0.0#)
            HR = Math.Max(tempiGR01 - tempiGRADE, 0.0#)

            For i = 0 To tempNd

                ' load on faces
                VSEQi(i) = Math.Max(VSEQi(i), 0.0)
                VSEQj(i) = Math.Max(VSEQj(i), 0.0)
            Next

            ' add to wall and not to buoyancy
            Select Case DR_SIDE
                Case -1
                    For i = 0 To MyW.Nd
                        MyW.EQI(i, MyN) += VSEQi(i)
                        MyW.EQJ(i, MyN) += VSEQj(i)

                    Next
                Case 1
                    For i = 0 To MyW.Nd
                        MyW.EQI(i, MyN) += -VSEQi(i)
                        MyW.EQJ(i, MyN) += -VSEQj(i)
                    Next

            End Select


        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Linear user diagram between (ST.EQ_Ztop, ST.EQ_Utop) and (ST.EQ_Zbot, ST.EQ_Ubot), written
    ''' signed by -DR_SIDE to nodes whose elevation lies in that band. Nodes outside the band keep
    ''' their existing values. The Wood routines write these same four stage fields.
    ''' </summary>
    Public Sub CALC_EQ_USER(ByRef MyN As Integer, ByVal DR_SIDE As Integer, ByRef MyW As Wall, ByRef ST As Stage)
        'CALCULATE SEISMIC PRESSURES ADDITION BASED ON USER DEFINE PARAMETERS
        Dim tempNd As Integer = MyW.Nd, i As Integer

        ' Caps tempNd at the last elevation index so the loops stay inside MyW.EL.
        tempNd = Math.Min(tempNd, MyW.EL.GetUpperBound(0))


        Try
            Dim myPressureZtop As Double, myPressureZbot As Double, tempFTHRUST As Double
            ' Slope of pressure against elevation. Example: Ztop=10, Zbot=0, Utop=0, Ubot=30 give
            ' m = 30 / (-10) = -3, so EL 4 gets 0 + (-3)(4 - 10) = 18. Equal elevations with equal
            ' pressures give 0/0 = NaN, and the routine leaves without writing.
            Dim m As Double = (-ST.EQ_Utop + ST.EQ_Ubot) / (ST.EQ_Zbot - ST.EQ_Ztop)
            If Double.IsNaN(m) Then GoTo myLEAVE
            For i = 0 To tempNd
                If MyW.EL(i) <= ST.EQ_Ztop And MyW.EL(i) >= ST.EQ_Zbot Then
                    myPressureZtop = ST.EQ_Utop + m * (MyW.EL(i) - ST.EQ_Ztop)
                    MyW.EQI(i, MyN) = -DR_SIDE * myPressureZtop
                    MyW.EQJ(i, MyN) = -DR_SIDE * myPressureZtop
                End If
            Next

            For i = 0 To tempNd
                If MyW.EL(i) <= ST.EQ_Ztop Then
                    MyW.EQI(i, MyN) = 0.0#
                    Exit For
                End If
            Next i
            For i = 0 To tempNd
                If MyW.EL(i) <= ST.EQ_Zbot Then
                    MyW.EQJ(i, MyN) = 0.0#
                    Exit For
                End If
            Next i
            MyW.EQI(0, MyN) = 0.0#
            MyW.EQJ(tempNd, MyN) = 0.0#
myLEAVE:
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Prints a table of each stage's seismic settings: seven columns, two header rows (titles and
    ''' units), then one row per stage. A method number outside 0–6 leaves tempComment holding the
    ''' previous row's text. The building-code column names a code only for method 2. MyYo is
    ''' advanced by the value DrawTableP returns.
    ''' </summary>
    Public Sub Draw_SeismicP(ByRef target As Printing.PrintPageEventArgs, ByRef MyFontSize As Integer, ByVal MyWidth As Integer, _
                    ByVal MyHeight As Integer, ByRef ST() As Stage, ByVal MyXo As Integer, ByRef MyYo As Integer, ByRef MyI As ProjectInformation)

        Dim mystr(,) As String
        Dim tempStr As String
        Dim tempI As Integer
        Dim tempN As Integer = ST.GetUpperBound(0)
        ' mystr is indexed (column, row). Rows 0 and 1 are headers, so stage k fills row k + 2.
        ReDim mystr(6, tempN + 2)


        Dim tempTitle As String = "Seismic Assuptions for Stages "
        Dim i As Integer
        Dim tempComment As String
        mystr(0, 0) = "Stage"
        mystr(1, 0) = "Seismic g"
        mystr(2, 0) = "Method"
        mystr(3, 0) = "aX"
        mystr(4, 0) = "aY"
        mystr(5, 0) = "beta"
        mystr(6, 0) = "Building Code Used"

        i = 1

        mystr(0, i) = "Number"
        mystr(1, i) = "Used"
        mystr(2, i) = "Used"
        mystr(3, i) = "(g)"
        mystr(4, i) = "(g)"
        mystr(5, i) = "(-)"
        mystr(6, i) = "(Name)"

        For tempI = 0 To tempN
            i = tempI + 2

            mystr(0, i) = tempI
            If ST(tempI).EQ_Use = True Then
                mystr(1, i) = "YES"
            Else
                mystr(1, i) = "NO"
            End If
            Select Case ST(tempI).EQ_Method
                Case 0
                    tempComment = "Semi-rigid wall with B"
                Case 1
                    tempComment = "Richards-Shi 1994"
                Case 2
                    tempComment = "Building Code"
                Case 3
                    tempComment = "User Specified"
                Case 4
                    tempComment = "Wood"
                Case 5
                    tempComment = "Mononobe-Okabe"
                Case 6
                    tempComment = "Wood, Manual"

            End Select
            mystr(2, i) = tempComment

            ' Values are rounded to 4 decimals and converted to text by the assignment.
            mystr(3, i) = Math.Round(ST(tempI).EQ_ax, 4)
            mystr(4, i) = Math.Round(ST(tempI).EQ_ay, 4)
            mystr(5, i) = Math.Round(ST(tempI).EQ_B, 4)

            If ST(tempI).EQ_Method = 2 Then
                Select Case ST(tempI).EQ_CodeIndex
                    Case 0
                        tempComment = "California"
                    Case 1
                        tempComment = "Massachussetts"
                    Case 2
                        tempComment = "New York City"
                    Case 3
                        tempComment = "IBC 2004"
                    Case 4
                        tempComment = "AASHTO 2004"
                End Select
            Else
                tempComment = "N/A"
            End If
            mystr(6, i) = tempComment
        Next

        MyYo = MyYo + DrawTableP(target, True, 0, mystr.GetUpperBound(1), 1, MyXo, MyYo, mystr, True, tempTitle, MyFontSize)

    End Sub

    ''' <summary>
    ''' Factor from an allowable displacement. Dallow is rescaled by the UnitConvert Dx ratio and by
    ''' 10, divided by 100 × MyIMP × S × St × aBase, reduced by 1, and clamped to 1..2. A quotient
    ''' of 2.5 gives 1.5, 1.5 gives 1, and 4 gives 2. An exception gives 1. Declared As Object, it
    ''' returns the Double boxed.
    ''' </summary>
    Public Function R_SeismicFromDallow(ByRef Dallow As Double, ByRef S As Double, ByRef aBase As Double, ByRef MyU As Integer, ByRef St As Double, ByRef MyIMP As Double) As Object
        Dim tempDx As Double
        Dim tempR As Double = 1.0#
        Try
            tempDx = Dallow
            tempDx *= UnitConvert(MyU - 1).Dx / UnitConvert(1).Dx
            tempDx *= 10.0#
            tempR = tempDx / (MyIMP * S * St * aBase * 100.0#) - 1.0#
        Catch ex As Exception
            tempR = 1.0#
        End Try
        tempR = Math.Max(tempR, 1.0#)
        tempR = Math.Min(tempR, 2.0#)
        Return tempR
    End Function

    ''' <summary>
    ''' Acceleration from an allowable displacement. DXallow is rescaled by the UnitConvert Dx ratio
    ''' and by 0.01. Amax = St × S × I × tempG × Abase and Vmax = Amax × VmaxByAmax. The result is
    ''' the fourth root of 0.087 × Vmax² × Amax³ / Dx, divided by tempG. Amax and Vmax go back
    ''' through their ByRef arguments after scaling by UnitConvert(1).L / UnitConvert(MyU - 1).L. An
    ''' exception gives 0.
    ''' </summary>
    Public Function Ax_FromEC8_DxAllow(ByRef DXallow As Double, ByRef S As Double, ByRef R As Double, ByRef I As Double, ByRef Abase As Double, _
                                       ByRef VmaxByAmax As Double, ByRef Amax As Double, ByRef Vmax As Double, ByRef MyU As Integer, ByRef St As Double) As Double
        Dim tempDx As Double, tempAx As Double, tempAmax As Double, tempVmax As Double
        Try
            tempDx = DXallow
            tempDx *= UnitConvert(MyU - 1).Dx / UnitConvert(1).Dx
            tempDx *= 0.01
            Dim tempG As Double = 9.807
            tempAmax = St * S * I * tempG * Abase
            tempVmax = tempAmax * VmaxByAmax
            tempAx = (0.087 * tempVmax ^ 2 * tempAmax ^ 3 / tempDx) ^ 0.25
            tempAx *= 1.0# / tempG
            tempAmax *= UnitConvert(1).L / UnitConvert(MyU - 1).L
            tempVmax *= UnitConvert(1).L / UnitConvert(MyU - 1).L
        Catch ex As Exception
            tempAx = 0.0#
        End Try
        Amax = tempAmax
        Vmax = tempVmax
        Return tempAx
    End Function

    ''' <summary>
    ''' Same inputs and outputs as Ax_FromEC8_DxAllow, but the result is -A × ln(Dx × Amax / (37 ×
    ''' Vmax²)) / 9.4 with A = St × S × I × Abase, which has no tempG factor, so no final division
    ''' is needed. For positive A the result is positive only while Dx × Amax is below 37 × Vmax².
    ''' </summary>
    Public Function Ax_FromLiaoWhitman_DxAllow(ByRef DXallow As Double, ByRef S As Double, ByRef R As Double, ByRef I As Double, ByRef Abase As Double, _
                                               ByRef VmaxByAmax As Double, ByRef Amax As Double, ByRef Vmax As Double, ByRef MyU As Integer, ByRef St As Double) As Double
        Dim tempDx As Double, tempAx As Double, tempAmax As Double, tempVmax As Double
        Try
            tempDx = DXallow
            tempDx *= UnitConvert(MyU - 1).Dx / UnitConvert(1).Dx
            tempDx *= 0.01
            Dim tempA As Double
            Dim tempG As Double = 9.807
            tempA = St * S * I * Abase
            tempAmax = St * S * I * tempG * Abase
            tempVmax = tempAmax * VmaxByAmax
            tempAx = -tempA * Math.Log(tempDx * tempAmax / (37.0# * tempVmax ^ 2)) / 9.4
            tempAmax *= UnitConvert(1).L / UnitConvert(MyU - 1).L
            tempVmax *= UnitConvert(1).L / UnitConvert(MyU - 1).L
        Catch ex As Exception
            tempAx = 0.0#
        End Try
        Amax = tempAmax
        Vmax = tempVmax
        Return tempAx
    End Function

    ''' <summary>
    ''' Chooses the Wood variant by ST.EQ_kFlag: 0 uses total stress, 1 effective stress, -1 decides
    ''' per node from permeability. Any other value writes nothing, and exceptions from the variants
    ''' are swallowed.
    ''' </summary>
    Public Sub CALC_EQ_Wood(ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef MyW As Wall, ByRef ST As Stage, _
                            ByRef GWT As GroundWater, ByRef MyI As ProjectInformation, ByRef MyB As Boring, _
                            ByRef tempUserCode As General_SoilCode, ByVal UseAverageEQB As Boolean, ByRef tempECHO As String, _
                            ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean, ByRef MySpaceS As String)
        Try
            Select Case ST.EQ_kFlag
                Case 0
                    CALC_EQ_Wood_Impervious(MyN, DR_SIDE, MyW, ST, GWT, MyI)
                Case 1
                    CALC_EQ_Wood_Pervious(MyN, DR_SIDE, MyW, ST, GWT, MyI)
                Case -1
                    CALC_EQ_Wood_Automatic(MyN, DR_SIDE, MyW, ST, GWT, MyI, MyB, tempUserCode, UseAverageEQB, tempECHO, DS, UseCustomLineMode, MySpaceS)
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Wood pressure from total stress: one uniform value, (SvT at iBottom - SvT at iTop) × ax × (1
    ''' - ay), from the loaded side's ground node down to iBottom. Example: a difference of 180,
    ''' ax=0.3 and ay=0.1 give 48.6. Nodes below iBottom are cleared locally, results are signed by
    ''' DR_SIDE, and the diagram's end elevations and values are written back to the stage.
    ''' </summary>
    Public Sub CALC_EQ_Wood_Impervious(ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef MyW As Wall, ByRef ST As Stage, _
                                       ByRef GWT As GroundWater, ByRef MyI As ProjectInformation)
        Dim i As Integer
        Dim iBottom As Integer = Find_iAtEL(MyW, ST.WallBottomActive)
        Dim j1 As Integer, iTop As Integer = 0, iExc As Integer
        Dim tempEL2 As Double, tempWater2 As Double
        If DR_SIDE = -1 Then
            tempEL2 = ST.SurfaceR(0).Y
            tempWater2 = GWT.Zexc(MyN)
            iExc = Find_iAtEL(MyW, ST.SurfaceR(0).Y)
        Else
            j1 = ST.SurfaceL.GetUpperBound(0)
            iExc = Find_iAtEL(MyW, ST.SurfaceL(j1).Y)
            tempEL2 = ST.SurfaceL(j1).Y
            tempWater2 = GWT.Z(MyN)
        End If
        ' iBottom is switched before the stresses are read, so with ST.EQ_Hexc the stress
        ' difference only reaches down to the opposite ground.
        If ST.EQ_Hexc = True Then iBottom = iExc

        Dim ax As Double, ay As Double
        Dim EQi(MyW.Nd) As Double
        Dim EQj(MyW.Nd) As Double
        ax = Math.Abs(ST.EQ_ax)
        ay = ST.EQ_ay
        Dim tempSurface As Double = 0.0#, tempWater As Double = 0.0#
        Dim tempKh As Double
        Dim TH As Double = ax / (1 - ay)
        Dim tempHw1 As Double, tempHw2 As Double
        Dim tempFactorZ As Double = 1.0#
        tempFactorZ = 1.0# - ay
        Dim tempSV As Double, tempPressure As Double = 0.0#
        If DR_SIDE = -1 Then
            j1 = ST.SurfaceL.GetUpperBound(0)
            tempSurface = ST.SurfaceL(j1).Y
            iTop = Find_iAtEL(MyW, ST.SurfaceL(j1).Y)
            iTop = Math.Max(iTop, 0)
            ' Subtracting the value at the ground node leaves only the stress gained between iTop
            ' and iBottom.
            tempSV = MyW.SvTL(iBottom, MyN) - MyW.SvTL(iTop, MyN)
            tempPressure = tempSV * ax * tempFactorZ
            tempWater = GWT.Z(MyN)
        ElseIf DR_SIDE = 1 Then
            j1 = 0
            iTop = Find_iAtEL(MyW, ST.SurfaceR(j1).Y)
            tempSurface = ST.SurfaceR(j1).Y
            tempSV = MyW.SvTR(iBottom, MyN) - MyW.SvTR(iTop, MyN)
            tempPressure = tempSV * ax * tempFactorZ
            tempWater = GWT.Zexc(MyN)
        End If
        tempHw1 = Math.Max(tempWater - tempSurface, 0.0#)
        tempHw2 = Math.Max(tempWater2 - tempEL2, 0.0#)

        Dim tempGW As Double
        Dim tempFactor As Double = 1.0#
        tempGW = GWT.g * MyI.ConvG
        tempKh = ax * tempFactor

        ' impervious soils: uniform pressure from total vertical stress
        EQj(iTop) += tempPressure
        ' The top node gets only a J value and lower nodes get both; the J value at iBottom is
        ' then cleared, so the block spans exactly iTop to iBottom.
        For i = iTop + 1 To iBottom
            EQi(i) += tempPressure
            EQj(i) += tempPressure
        Next
        EQj(iBottom) = 0.0#
        EQi(0) = 0.0#
        If iBottom < MyW.Nd Then
            Try
                For i = iBottom + 1 To MyW.Nd
                    EQi(i) = 0.0#
                    EQj(i) = 0.0#
                Next
            Catch ex As Exception
            End Try
        End If

        For i = 0 To iBottom
            EQi(i) = Math.Max(EQi(i), 0.0#)
            EQj(i) = Math.Max(EQj(i), 0.0#)
        Next

        ' DR_SIDE 1 stores negated values and any other value positive ones. Only nodes 0 to
        ' iBottom are copied, so nodes below keep earlier wall values unless the ST.EQ_Hexc block
        ' clears them.
        If DR_SIDE = 1 Then
            For i = 0 To iBottom
                MyW.EQI(i, MyN) = -EQi(i)
                MyW.EQJ(i, MyN) = -EQj(i)
            Next
        Else
            For i = 0 To iBottom
                MyW.EQI(i, MyN) = EQi(i)
                MyW.EQJ(i, MyN) = EQj(i)
            Next
        End If

        If ST.EQ_Hexc = True Then
            MyW.EQJ(iBottom, MyN) = 0.0#
            For i = iBottom + 1 To MyW.Nd
                If i <= MyW.Nd Then
                    MyW.EQI(i, MyN) = 0.0#
                    MyW.EQJ(i, MyN) = 0.0#
                End If
            Next
        End If

        Try
            ST.EQ_Ztop = Math.Round(tempSurface, 3)
            ST.EQ_Zbot = Math.Round(MyW.EL(iBottom), 3)
            ST.EQ_Utop = Math.Round(tempPressure, 3)
            ST.EQ_Ubot = Math.Round(MyW.EQI(iBottom, MyN), 3)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same layout and write-back as CALC_EQ_Wood_Impervious, but the uniform value uses the
    ''' effective stresses SvL/SvR instead of SvTL/SvTR.
    ''' </summary>
    Public Sub CALC_EQ_Wood_Pervious(ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef MyW As Wall, ByRef ST As Stage, _
                                     ByRef GWT As GroundWater, ByRef MyI As ProjectInformation)
        Dim i As Integer
        Dim iBottom As Integer = Find_iAtEL(MyW, ST.WallBottomActive)
        Dim j1 As Integer, iTop As Integer = 0, iExc As Integer
        Dim tempEL2 As Double, tempWater2 As Double
        If DR_SIDE = -1 Then
            tempEL2 = ST.SurfaceR(0).Y
            tempWater2 = GWT.Zexc(MyN)
            iExc = Find_iAtEL(MyW, ST.SurfaceR(0).Y)
        Else
            j1 = ST.SurfaceL.GetUpperBound(0)
            iExc = Find_iAtEL(MyW, ST.SurfaceL(j1).Y)
            tempEL2 = ST.SurfaceL(j1).Y
            tempWater2 = GWT.Z(MyN)
        End If
        If ST.EQ_Hexc = True Then iBottom = iExc

        Dim ax As Double, ay As Double
        Dim EQi(MyW.Nd) As Double
        Dim EQj(MyW.Nd) As Double
        Dim tempSurface As Double = 0.0#, tempWater As Double = 0.0#
        Dim tempDS(MyW.Nd) As Double
        ax = Math.Abs(ST.EQ_ax)
        ay = ST.EQ_ay
        Dim tempKh As Double
        Dim TH As Double = ax / (1 - ay)
        Dim tempFactorZ As Double = 1.0#
        tempFactorZ = 1.0# - ay
        Dim tempSV As Double, tempPressure As Double = 0.0#
        If DR_SIDE = -1 Then
            j1 = ST.SurfaceL.GetUpperBound(0)
            tempSurface = ST.SurfaceL(j1).Y
            iTop = Find_iAtEL(MyW, ST.SurfaceL(j1).Y)
            tempSV = MyW.SvL(iBottom, MyN) - MyW.SvL(iTop, MyN)
            tempPressure = tempSV * ax * tempFactorZ
            tempWater = GWT.Z(MyN)
        ElseIf DR_SIDE = 1 Then
            j1 = 0
            iTop = Find_iAtEL(MyW, ST.SurfaceR(j1).Y)
            tempSurface = ST.SurfaceR(j1).Y
            tempSV = MyW.SvR(iBottom, MyN) - MyW.SvR(iTop, MyN)
            tempPressure = tempSV * ax * tempFactorZ
            tempWater = GWT.Zexc(MyN)
        End If
        Dim tempHw1 As Double = Math.Max(tempWater - MyW.EL(iBottom), 0.0#)
        Dim tempHw2 As Double = Math.Max(tempWater2 - tempEL2, 0.0#)

        Dim tempGW As Double
        Dim tempFactor As Double = 1.0#
        tempGW = GWT.g * MyI.ConvG
        tempKh = ax * tempFactor

        ' pervious soils: uniform pressure from effective vertical stress
        EQj(iTop) = tempPressure
        For i = iTop + 1 To iBottom
            EQi(i) += tempPressure
            EQj(i) += tempPressure
        Next
        EQj(iBottom) = 0.0#
        EQi(0) = 0.0#

        For i = 0 To iBottom
            EQi(i) = Math.Max(EQi(i), 0.0#)
            EQj(i) = Math.Max(EQj(i), 0.0#)
        Next

        If iBottom < MyW.Nd Then
            For i = iBottom + 1 To MyW.Nd
                EQi(i) = 0.0#
                EQj(i) = 0.0#
            Next
        End If

        If DR_SIDE = 1 Then
            For i = 0 To iBottom
                MyW.EQI(i, MyN) = -EQi(i)
                MyW.EQJ(i, MyN) = -EQj(i)
            Next
        Else
            For i = 0 To iBottom
                MyW.EQI(i, MyN) = EQi(i)
                MyW.EQJ(i, MyN) = EQj(i)
            Next
        End If

        If ST.EQ_Hexc = True Then
            MyW.EQJ(iBottom, MyN) = 0.0#
            For i = iBottom + 1 To MyW.Nd
                If i <= MyW.Nd Then
                    MyW.EQI(i, MyN) = 0.0#
                    MyW.EQJ(i, MyN) = 0.0#
                End If
            Next
        End If

        Try
            ST.EQ_Ztop = Math.Round(tempSurface, 3)
            ST.EQ_Zbot = Math.Round(MyW.EL(iBottom), 3)
            ST.EQ_Utop = Math.Round(tempPressure, 3)
            ST.EQ_Ubot = Math.Round(MyW.EQI(iBottom, MyN), 3)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Wood pressure with a per-node choice of two uniform values. DEQ1, from effective stress,
    ''' applies where the soil's Kx is at or above the limit; DEQ2, from total stress, applies where
    ''' Kx is below it. Soils are looked up with SoilAt_XYZ on the loaded face: MyW.X on the left,
    ''' MyW.X + MyW.W on the right. With UseAverageEQB the stepped result becomes one uniform value
    ''' of equal thrust, then is signed by DR_SIDE and its ends are stored on the stage.
    ''' </summary>
    Public Sub CALC_EQ_Wood_Automatic(ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef MyW As Wall, ByRef ST As Stage, _
                                      ByRef GWT As GroundWater, ByRef MyI As ProjectInformation, ByVal MyB As Boring, _
                                      ByRef tempUserCode As General_SoilCode, ByVal UseAverageEQB As Boolean, ByRef tempECHO As String, _
                                      ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean, ByRef MySpaceS As String)
        Dim j1 As Integer = 0, iSurf As Integer = 0
        Dim tempSurf As Double = 0.0#, tempWater As Double = 0.0#, tempSv As Double = 0.0#, tempSvT As Double = 0.0#
        Dim tempEQ As Double = 0.0#, tempTotal As Double = 0.0#
        Dim msgBottom As String, msgSurface As String

        ' EC8 permeability limit
        Dim tempKlimit As Double = 0.0005
        ' Scaled by the same UnitConvert ratio that SoilIsDynamicallyPerviousEC8 applies, so the
        ' two permeability tests agree.
        tempKlimit *= UnitConvert(1).L / UnitConvert(MyI.UnitSystem - 1).L
        ' In custom line mode, DS.LayerLines(0) is asked to generate an equivalent boring at the
        ' loaded face's X before the soil lookups below.
        If UseCustomLineMode = True Then
            If DR_SIDE <= 0 Then
                DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, MyW.X, DS, MyB, Soils)
            Else
                DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, ST.SurfaceR(0).X, DS, MyB, Soils)
            End If
        End If

        Dim i As Integer
        Dim iBottom As Integer = Find_iAtEL(MyW, ST.WallBottomActive)
        msgBottom = "Seismic pressures are applied to the wall bottom at EL= " & Math.Round(MyW.EL(iBottom), 3) & GeneralInfo.UnitL
        Dim iExc As Integer
        Dim tempSurf2 As Double, tempWater2 As Double, tempHw2 As Double
        Dim tempWB As Double = ST.WallBottomActive
        If DR_SIDE <= 0 Then
            tempSurf2 = ST.SurfaceR(0).Y
            tempWater2 = GWT.Zexc(MyN)
            If GWT.UseCustomSurface(MyN) = True Then tempWater2 = GWT.CustomSurface(MyN).Y_Surface(ST.SurfaceR(0).X)
            iExc = Find_iAtEL(MyW, ST.SurfaceR(0).Y)
        Else
            j1 = ST.SurfaceL.GetUpperBound(0)
            iExc = Find_iAtEL(MyW, ST.SurfaceL(j1).Y)
            tempSurf2 = ST.SurfaceL(j1).Y
            tempWater2 = GWT.Z(MyN)
            If GWT.UseCustomSurface(MyN) = True Then tempWater2 = GWT.CustomSurface(MyN).Y_Surface(MyW.X)
        End If
        ' The logged surface is the loaded side's ground: the left surface's last point for
        ' DR_SIDE ≤ 0, the right surface's first point otherwise.
        msgSurface = "Ground surface at EL= " & Math.Round(If(DR_SIDE <= 0, ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y, ST.SurfaceR(0).Y), 3) & GeneralInfo.UnitL
        If ST.EQ_Hexc = True Then
            iBottom = iExc
            msgBottom = "Seismic pressures are applied to the excavation at EL= " & Math.Round(MyW.EL(iBottom), 3) & GeneralInfo.UnitL
        End If
        tempECHO = tempECHO & MySpaceS & "* " & msgSurface & vbCrLf
        tempECHO = tempECHO & MySpaceS & "* " & msgBottom & vbCrLf

        Dim tempGRADE As Double = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
        Dim tempGR01 As Double = ST.SurfaceR(0).Y
        Dim tempAx As Double, tempAz As Double
        Dim EQi() As Double, EQj() As Double
        Dim tempKh As Double, tempTH As Double, tempDEQ1 As Double, tempDEQ2 As Double, tempHw1 As Double
        Dim tempFactorZ As Double, tempGW As Double, tempFactor As Double
        Dim tempSoil As Soil
        Dim tempKx As Double
        Dim counter As Integer

        ' This runs after the ST.EQ_Hexc switch. When the opposite ground is on the higher side,
        ' iBottom returns to the active wall bottom even with excavation limiting on.
        Select Case DR_SIDE
            Case -1
                If tempGR01 > tempGRADE Then iBottom = Find_iAtEL(MyW, ST.WallBottomActive)
            Case 1
                If tempGR01 < tempGRADE Then iBottom = Find_iAtEL(MyW, ST.WallBottomActive)
        End Select

        ReDim EQi(MyW.Nd)
        ReDim EQj(MyW.Nd)
        tempAx = Math.Abs(ST.EQ_ax)
        tempAz = ST.EQ_ay
        tempTH = tempAx / (1 - tempAz)
        tempFactorZ = 1.0#
        tempFactorZ = 1.0# - tempAz
        tempECHO = tempECHO & MySpaceS & "* Automatic calculation of Wood seismic pressures for wall: " & MyW.Name & " , with Ax= " & tempAx & "g, Az= " & tempAz & "g" & vbCrLf

        If DR_SIDE <= 0 Then
            j1 = ST.SurfaceL.GetUpperBound(0)
            tempSurf = ST.SurfaceL(j1).Y
            iSurf = Find_iAtEL(MyW, ST.SurfaceL(j1).Y)
            tempSv = MyW.SvL(iBottom, MyN) - MyW.SvL(iSurf, MyN)
            tempSvT = MyW.SvTL(iBottom, MyN) - MyW.SvTL(iSurf, MyN)
            tempEQ = tempSv * tempAx
            tempWater = GWT.Z(MyN)
            If GWT.UseCustomSurface(MyN) = True Then tempWater = GWT.CustomSurface(MyN).Y_Surface(MyW.X)
            tempECHO = tempECHO & MySpaceS & "* Vertical net effective stress SV1 = sv'.bottom - sv'surface = " & Math.Round(MyW.SvL(iBottom, MyN), 3) & " - " & Math.Round(MyW.SvL(iSurf, MyN), 3) & " = " & Math.Round(tempSv, 3) & vbCrLf
            tempECHO = tempECHO & MySpaceS & "* Vertical net total stress SVT1 = svt.bottom - svt.surface = " & Math.Round(MyW.SvTL(iBottom, MyN), 3) & " - " & Math.Round(MyW.SvTL(iSurf, MyN), 3) & " = " & Math.Round(tempSvT, 3) & vbCrLf
        ElseIf DR_SIDE = 1 Then
            j1 = 0
            iSurf = Find_iAtEL(MyW, ST.SurfaceR(j1).Y)
            tempSurf = ST.SurfaceR(j1).Y
            tempSv = MyW.SvR(iBottom, MyN) - MyW.SvR(iSurf, MyN)
            tempSvT = MyW.SvTR(iBottom, MyN) - MyW.SvTR(iSurf, MyN)
            tempEQ = tempSv * tempAx
            tempWater = GWT.Zexc(MyN)
            If GWT.UseCustomSurface(MyN) = True Then tempWater = GWT.CustomSurface(MyN).Y_Surface(ST.SurfaceR(0).X)
            tempECHO = tempECHO & MySpaceS & "* Vertical net effective stress SV1 = sv'.bottom - sv'surface = " & Math.Round(MyW.SvR(iBottom, MyN), 3) & " - " & Math.Round(MyW.SvR(iSurf, MyN), 3) & " = " & Math.Round(tempSv, 3) & vbCrLf
            tempECHO = tempECHO & MySpaceS & "* Vertical net total stress SV2 = svt.bottom - svt.surface = " & Math.Round(MyW.SvTR(iBottom, MyN), 3) & " - " & Math.Round(MyW.SvTR(iSurf, MyN), 3) & " = " & Math.Round(tempSvT, 3) & vbCrLf
        End If

        ' Example: SV1=120, SVT1=200, Ax=0.25 and Az=0 give DEQ1=30 and DEQ2=50. A pervious layer
        ' then takes 30 and an impervious one 50.
        tempDEQ1 = tempSv * tempAx * tempFactorZ
        tempDEQ2 = tempSvT * tempAx * tempFactorZ
        tempECHO = tempECHO & MySpaceS & "* For pervious soils seismic load =>   DEQ1 = sv1 x Ax x (1-Az) = " & Math.Round(tempSv, 3) & " x " & Math.Round(tempAx, 3) & " x (1 - " & Math.Round(tempAz, 3) & ")= " & tempDEQ1 & vbCrLf
        tempECHO = tempECHO & MySpaceS & "* For impervious soils seismic load => DEQ2 = sv2 x Ax x (1-Az) = " & Math.Round(tempSvT, 3) & " x " & Math.Round(tempAx, 3) & " x (1 - " & Math.Round(tempAz, 3) & ")= " & tempDEQ2 & vbCrLf

        tempHw1 = Math.Max(tempWater - MyW.EL(iBottom), 0.0#)
        tempHw2 = Math.Max(tempWater2 - tempSurf2, 0.0#)
        tempFactor = 1.0#
        tempGW = GWT.g * MyI.ConvG
        tempKh = tempAx * tempFactor
        tempSv *= tempKh
        tempSvT *= tempKh

        counter = -1
        If DR_SIDE <= 0 Then
            For i = 0 To iBottom
                ' Nodes above the loaded side's ground get zero. At or below it the soil's Kx
                ' picks the value, and one log block is written each time the soil index along the
                ' face changes.
                If MyW.EL(i) <= tempSurf Then
                    tempSoil = SoilAt_XYZ(MyN, MyW.X, MyW.EL(i), ST, MyB, MyW, Soils, tempUserCode, False, DS, False, False, False)
                    tempKx = tempSoil.Kx
                    ' Kx equal to the limit counts as pervious, as in
                    ' SoilIsDynamicallyPerviousEC8.
                    If tempKx < tempKlimit Then
                        tempEQ = tempDEQ2
                    Else
                        tempEQ = tempDEQ1
                    End If
                    If MyW.SpLI(i).SoilIndex <> counter Then
                        counter = MyW.SpLI(i).SoilIndex
                        tempECHO = tempECHO & vbCrLf & MySpaceS & "* Soils type " & counter & " at EL= " & Math.Round(MyW.EL(i), 3) & MyI.UnitL & ", name: " & Soils(counter).Name & vbCrLf
                        If tempKx < tempKlimit Then
                            tempECHO = tempECHO & MySpaceS & "* Permeability check Kx < Klimit (" & tempKx & " " & DS.ProjectInfo.UnitL & "/sec <" & tempKlimit & " " & DS.ProjectInfo.UnitL & "/sec) . Soil is treated as impervious use DEQ2 = " & Math.Round(tempDEQ2, 3) & MyI.UnitS & vbCrLf
                        Else
                            tempECHO = tempECHO & MySpaceS & "* Permeability check Kx >= Klimit (" & tempKx & " " & DS.ProjectInfo.UnitL & "/sec <" & tempKlimit & " " & DS.ProjectInfo.UnitL & "/sec) . Soil is treated as pervious use DEQ1 = " & Math.Round(tempDEQ1, 3) & MyI.UnitS & vbCrLf
                        End If
                    End If
                Else
                    tempEQ = 0.0#
                End If
                EQi(i) = tempEQ
                EQj(i) = tempEQ
            Next
        Else
            For i = 0 To iBottom
                If MyW.EL(i) <= tempSurf Then
                    tempSoil = SoilAt_XYZ(MyN, MyW.X + MyW.W, MyW.EL(i), ST, MyB, MyW, Soils, tempUserCode, False, DS, False, False, False)
                    tempKx = tempSoil.Kx
                    If tempKx < tempKlimit Then
                        tempEQ = tempDEQ2
                    Else
                        tempEQ = tempDEQ1
                    End If
                    If MyW.SpRI(i).SoilIndex <> counter Then
                        counter = MyW.SpRI(i).SoilIndex
                        tempECHO = tempECHO & vbCrLf & MySpaceS & "* Soils type " & counter & " at EL= " & Math.Round(MyW.EL(i), 3) & MyI.UnitL & ", name: " & Soils(counter).Name & vbCrLf
                        If tempKx < tempKlimit Then
                            tempECHO = tempECHO & MySpaceS & "* Permeability check Kx < Klimit (" & tempKx & " " & DS.ProjectInfo.UnitL & "/sec <" & tempKlimit & " " & DS.ProjectInfo.UnitL & "/sec) . Soil is treated as impervious use DEQ2 = " & Math.Round(tempDEQ2, 3) & MyI.UnitS & vbCrLf
                        Else
                            tempECHO = tempECHO & MySpaceS & "* Permeability check Kx >= Klimit (" & tempKx & " " & DS.ProjectInfo.UnitL & "/sec <" & tempKlimit & " " & DS.ProjectInfo.UnitL & "/sec) . Soil is treated as pervious use DEQ1 = " & Math.Round(tempDEQ1, 3) & MyI.UnitS & vbCrLf
                        End If
                    End If
                Else
                    tempEQ = 0.0#
                End If
                EQi(i) = tempEQ
                EQj(i) = tempEQ
            Next
        End If

        If iBottom < MyW.Nd Then
            For i = iBottom + 1 To MyW.Nd
                EQi(i) = 0.0#
                EQj(i) = 0.0#
            Next
        End If
        If tempSurf > tempWater Then EQi(iSurf) = 0.0#

        If UseAverageEQB = True Then
            For i = 1 To iBottom
                tempTotal += (EQj(i - 1) + EQi(i)) * (MyW.EL(i - 1) - MyW.EL(i)) / 2.0#
            Next
            tempECHO = tempECHO & MySpaceS & "* Seismic force is averaged, total soil horizontal thrust = " & Math.Round(tempTotal, 3) & " " & MyI.UnitWL & vbCrLf
            Try
                tempEQ = tempTotal / (MyW.EL(iSurf) - MyW.EL(iBottom))
                tempECHO = tempECHO & MySpaceS & "* Averaged seismic pressure EQK.ave = " & Math.Round(tempTotal, 3) & "/H = " & Math.Round(tempEQ, 3) & MyI.UnitS & vbCrLf
            Catch ex As Exception
                tempEQ = 0.0#
            End Try
            EQi(iSurf) = 0.0#
            EQj(iSurf) = tempEQ
            For i = iSurf + 1 To iBottom
                EQi(i) = tempEQ
                EQj(i) = tempEQ
            Next
        End If
        EQi(0) = 0.0#
        EQj(iBottom) = 0.0#

        For i = 0 To iBottom
            EQi(i) = Math.Max(EQi(i), 0.0#)
            EQj(i) = Math.Max(EQj(i), 0.0#)
        Next

        If DR_SIDE = 1 Then
            For i = 0 To iBottom
                MyW.EQI(i, MyN) = -EQi(i)
                MyW.EQJ(i, MyN) = -EQj(i)
            Next
        Else
            For i = 0 To iBottom
                MyW.EQI(i, MyN) = EQi(i)
                MyW.EQJ(i, MyN) = EQj(i)
            Next
        End If

        If ST.EQ_Hexc = True Then
            MyW.EQJ(iBottom, MyN) = 0.0#
            For i = iBottom + 1 To MyW.Nd
                If i <= MyW.Nd Then
                    MyW.EQI(i, MyN) = 0.0#
                    MyW.EQJ(i, MyN) = 0.0#
                End If
            Next
        End If

        ' ST.EQ_Ztop takes the higher of the ground and water levels. ST.EQ_Utop takes the last
        ' tempEQ: the averaged value with UseAverageEQB, otherwise the value of the last node
        ' visited.
        Try
            ST.EQ_Ztop = Math.Round(Math.Max(tempSurf, tempWater), 3)
            ST.EQ_Zbot = Math.Round(MyW.EL(iBottom), 3)
            ST.EQ_Utop = Math.Round(tempEQ, 3)
            ST.EQ_Ubot = Math.Round(MyW.EQI(iBottom, MyN), 3)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Mononobe-Okabe active coefficient. Angles are converted from degrees when IsRad is False.
    ''' The seismic tangent is Kh / (1 - Kv), scaled for submerged soil by gammaTotal / (gammaTotal
    ''' - gammaW) if impervious or gammaDry / (gammaTotal - gammaW) if pervious, as in
    ''' ReturnThetaEQ. An exception returns 1 with IsValid False; the other paths set IsValid True.
    ''' </summary>
    Public Function Mononobe_Kae(ByRef Kh As Double, ByRef Kv As Double, ByRef IsPervious As Boolean, ByRef IsBelowWaterB As Boolean, _
                                 ByRef gammaTotal As Double, ByRef gammaDry As Double, ByRef gammaW As Double, _
                                 ByVal BetaWall As Double, ByVal FR As Double, ByVal DFR As Double, ByVal B As Double, _
                                 ByVal IsRad As Boolean, ByRef ToHorizontalB As Boolean, ByRef IsValid As Boolean) As Double
        Dim tempBeta As Double = BetaWall
        If IsRad = False Then
            tempBeta *= Math.PI / 180.0#
            FR *= Math.PI / 180.0#
            DFR *= Math.PI / 180.0#
            B *= Math.PI / 180.0#
        End If
        Dim tempKae As Double
        Try
            Dim tempNum As Double, tempDen As Double, tempRoot As Double, tempTheta As Double, tempTan As Double
            If IsBelowWaterB = False Then
                ' Example: Kh=0.2 and Kv=0 give a tangent of 0.2, about 11.3°. Submerged
                ' impervious soil with gammaTotal=20 and gammaW=10 doubles it to 0.4.
                tempTan = Kh / (1 - Kv)
            Else
                If IsPervious = False Then
                    tempTan = gammaTotal / (gammaTotal - gammaW) * (Kh / (1 - Kv))
                Else
                    tempTan = gammaDry / (gammaTotal - gammaW) * (Kh / (1 - Kv))
                End If
            End If
            tempTheta = Math.Atan(tempTan)
            ' When the surface angle B exceeds FR minus the seismic angle, Sin(FR - B - θ) in the
            ' root would be negative. The root term is then left out, and the value returns
            ' without the horizontal projection.
            If B > FR - tempTheta Then
                tempKae = Math.Sin(tempBeta + FR - tempTheta) ^ 2 / (Math.Cos(tempTheta) * Math.Sin(tempBeta) ^ 2 * Math.Sin(tempBeta - tempTheta - DFR))
                IsValid = True
                GoTo myLEAVE
            End If
            tempNum = Math.Sin(tempBeta + FR - tempTheta) ^ 2
            tempDen = Math.Cos(tempTheta) * Math.Sin(tempBeta) ^ 2 * Math.Sin(tempBeta - tempTheta - DFR)
            tempRoot = (1 + Math.Sqrt(Math.Sin(FR + DFR) * Math.Sin(FR - B - tempTheta) / (Math.Sin(tempBeta - tempTheta - DFR) * Math.Sin(tempBeta + B)))) ^ 2
            tempKae = tempNum / (tempDen * tempRoot)
            ' The multiplier is Cos(π/2 - BetaWall + DFR). For BetaWall = π/2, as
            ' CALC_EQ_R_MononobeEC8 passes, it reduces to Cos(DFR).
            If ToHorizontalB = True Then tempKae *= Math.Cos(Math.PI / 2.0# - tempBeta + DFR)
            IsValid = True
        Catch ex As Exception
            tempKae = 1.0#
            IsValid = False
        End Try
myLEAVE:
        Return tempKae
    End Function

    Public Sub CALC_EQ_R_MononobeEC8(ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef MyW As Wall, ByRef ST As Stage, _
                                     ByRef GWT As GroundWater, ByRef MyI As ProjectInformation, ByRef MyPermeabilityCheck As Integer, _
                                     ByRef AlphaSurface As Double, ByRef tempECHO As String, ByRef MySpaceS As String)
        Dim BetaWall As Double = 0.0#
        Dim ValidEQ As Boolean
        Dim tempFTHRUST As Double = 0.0#
        Dim tempSurf1 As Double = 0.0#, tempWater1 As Double = 0.0#, tempSurf2 As Double = 0.0#, tempWater2 As Double = 0.0#
        Dim msg As String, msgSurface As String
        Dim tempInit As Integer
        Dim iBottom As Integer = Find_iAtEL(MyW, ST.WallBottomActive)
        msg = "Seismic pressures are applied to the wall bottom at EL= " & Math.Round(MyW.EL(iBottom), 3) & GeneralInfo.UnitL
        Dim iTop As Integer, j1 As Integer, iExc As Integer
        If DR_SIDE <= 0 Then
            iExc = Find_iAtEL(MyW, ST.SurfaceR(0).Y)
        Else
            j1 = ST.SurfaceL.GetUpperBound(0)
            iExc = Find_iAtEL(MyW, ST.SurfaceL(j1).Y)
        End If
        ' The bottom becomes the node at the opposite ground. The Select below can still restore
        ' the active wall bottom when the opposite ground is on the higher side.
        If ST.EQ_Hexc = True Then
            iBottom = iExc
            msg = "Seismic pressures are applied to the excavation at EL= " & Math.Round(MyW.EL(iBottom), 3) & GeneralInfo.UnitL
        End If
        Dim iSurf As Integer = MyW.iSur(MyN)
        Dim tempGRADE As Double = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
        Dim tempGR01 As Double = ST.SurfaceR(0).Y

        Dim KaeI() As Double, KaeJ() As Double, KaI() As Double, KaJ() As Double
        Dim IsPerviousB() As Boolean
        Dim EQi() As Double, EQj() As Double
        Dim EQKi() As Double, EQKj() As Double
        Dim tempDFR As Double, tempFR As Double, tempAx As Double, tempAz As Double
        Dim UseKaE1 As Boolean
        Dim tempBe As Double, tempAfac As Double, tempWT As Double, MyL As Double, tempH As Double
        Dim tempTH As Double, tempGW As Double, tempSv As Double, tempLiq As Double
        Dim myWATER As Double, myWATEREXC As Double
        Dim counter As Integer, iSurf2 As Integer
        Dim tempHw1 As Double, tempHw2 As Double, tempFactorZ As Double, tempFactor As Double

        Select Case DR_SIDE
            Case -1
                If tempGR01 > tempGRADE Then
                    iSurf = Find_iAtEL(MyW, tempGRADE)
                    iBottom = Find_iAtEL(MyW, ST.WallBottomActive)
                End If
            Case 1
                If tempGR01 < tempGRADE Then
                    iSurf = Find_iAtEL(MyW, tempGR01)
                    iBottom = Find_iAtEL(MyW, ST.WallBottomActive)
                End If
        End Select

        msgSurface = "Ground surface at EL= " & Math.Round(MyW.EL(iSurf), 3) & GeneralInfo.UnitL
        ' The coefficient and output arrays stop at iBottom, but EQKi/EQKj span the full wall
        ' because the trapezoid and the clearing below iBottom index down to MyW.Nd.
        ReDim KaeI(iBottom)
        ReDim KaeJ(iBottom)
        ReDim KaI(iBottom)
        ReDim KaJ(iBottom)
        ReDim IsPerviousB(iBottom)
        ReDim EQi(iBottom)
        ReDim EQj(iBottom)
        ReDim EQKi(MyW.Nd)
        ReDim EQKj(MyW.Nd)
        UseKaE1 = False
        tempGW = GWT.g * MyI.ConvG
        myWATER = GWT.Z(MyN)
        myWATEREXC = GWT.Zexc(MyN)
        If GWT.UseCustomSurface(MyN) = True Then
            myWATER = GWT.CustomSurface(MyN).Y_Surface(MyW.X)
            myWATEREXC = GWT.CustomSurface(MyN).Y_Surface(ST.SurfaceR(0).X)
        End If
        tempAx = Math.Abs(ST.EQ_ax)
        tempAz = ST.EQ_ay
        tempTH = tempAx / (1 - tempAz)
        ' BetaWall = π/2 gives Mononobe_Kae and Coulomb_Ka a vertical back face.
        BetaWall = Math.PI / 2.0#
        tempECHO = tempECHO & vbCrLf & MySpaceS & "* " & msgSurface & vbCrLf
        tempECHO = tempECHO & MySpaceS & "* " & msg & vbCrLf
        tempECHO = tempECHO & MySpaceS & "* Ax= " & Math.Round(tempAx, 3) & "g, Az= " & Math.Round(tempAz, 3) & "g, BetaWall= " & Math.Round(BetaWall * 180 / Math.PI, 1) & "deg, AlphaSurface= " & Math.Round(AlphaSurface * 180 / Math.PI) & "deg" & vbCrLf
        counter = -1

        If DR_SIDE <= 0 Then
            tempWT = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y
            tempLiq = 0.0#
            If myWATER > tempWT Then tempLiq = (myWATER - tempWT) * GWT.g * MyI.ConvG
            For tempInit = 0 To iBottom
                ' Nodes with negative effective stress get zero increments on both sides.
                If MyW.SvL(tempInit, MyN) >= 0.0# Then
                    tempSv = MyW.SvL(tempInit, MyN)
                    Select Case MyPermeabilityCheck
                        Case -1
                            IsPerviousB(tempInit) = SoilIsDynamicallyPerviousEC8(MyW.SpLI(tempInit).Kx, MyI)
                        Case 1
                            IsPerviousB(tempInit) = True
                        Case 0
                            IsPerviousB(tempInit) = False
                    End Select
                    If IsPerviousB(tempInit) = True Then tempSv = MyW.SvL(tempInit, MyN)
                    tempFR = MyW.SpLI(tempInit).Fr(MyN)
                    tempDFR = 0.0#
                    ' Wall friction: type 0 none, type 1 MyW.DFRP percent of the soil friction,
                    ' type 2 MyW.DFR converted from degrees. Without ST.UseWallFRA it stays zero.
                    If ST.UseWallFRA = True Then
                        Select Case MyW.DFrictionType
                            Case 0
                                tempDFR = 0.0#
                            Case 1
                                tempDFR = MyW.DFRP * tempFR / 100
                            Case 2
                                tempDFR = MyW.DFR * Math.PI / 180
                        End Select
                    End If
                    ' Both calls pass True for IsRad, so the friction and wall friction must
                    ' already be in radians. The log prints them × 180/π.
                    KaeI(tempInit) = Mononobe_Kae(tempAx, tempAz, IsPerviousB(tempInit), MyW.SpLI(tempInit).IsSubmerged(MyN), MyW.SpLI(tempInit).gT, MyW.SpLI(tempInit).gD, tempGW, BetaWall, tempFR, tempDFR, AlphaSurface, True, True, ValidEQ)
                    KaI(tempInit) = Coulomb_Ka(tempFR, BetaWall, AlphaSurface, tempDFR, True, True)
                    ' The first invalid case asks the user. No jumps to mySkipOut, where EQi/EQj
                    ' are still zero, so zeros are written over 0 to iBottom. Yes sets UseKaE1,
                    ' which stops further prompts and adds a note to the sample log; the
                    ' coefficient Mononobe_Kae returned is used as it is.
                    If ValidEQ = False And UseKaE1 = False Then
                        msg = "Mononobe equation is not applicable, in stage " & MyN
                        msg &= " Would you like to continue and use KaE= 1?"
                        If MsgBox(msg, MsgBoxStyle.YesNo, "Warning: Mononobe-Okabe Equation is not applicable") = MsgBoxResult.No Then GoTo mySkipOut
                        UseKaE1 = True
                    End If
                    ' Example: Sv=100, Kae=0.45, az=0 and Ka=0.30 give 100 × 0.45 - 100 × 0.30 =
                    ' 15.
                    EQKi(tempInit) = tempSv * KaeI(tempInit) * (1 - tempAz) - MyW.SvL(tempInit, MyN) * KaI(tempInit)
                    ' A sample block is logged each time the I-side soil index changes; the J side
                    ' writes no sample.
                    If MyW.SpLI(tempInit).SoilIndex <> counter Then
                        counter = MyW.SpLI(tempInit).SoilIndex
                        tempECHO = tempECHO & MySpaceS & "* Soil type " & counter & ", sample calculation for Mononobe Okabe, Soil type: " & Soils(counter).Name & ", at EL= " & MyW.EL(tempInit) & MyI.UnitL & vbCrLf
                        If IsPerviousB(tempInit) = True Then
                            tempECHO = tempECHO & MySpaceS & "*     Soil is treated as pervious" & vbCrLf
                        Else
                            tempECHO = tempECHO & MySpaceS & "*     Soil is treated as impervious" & vbCrLf
                        End If
                        tempECHO = tempECHO & MySpaceS & "*      FR= " & Math.Round(tempFR * 180 / Math.PI, 3) & "deg, Wall DFR= " & Math.Round(tempDFR * 180 / Math.PI, 3) & "deg, gT= " & Math.Round(MyW.SpLI(tempInit).gT, 3) & ", gd= " & Math.Round(MyW.SpLI(tempInit).gD, 3) & vbCrLf
                        tempECHO = tempECHO & MySpaceS & "*      Mononobe-Okabe Ka.MO= " & Math.Round(KaeI(tempInit), 3) & ", Coulomb Ka.coul= " & Math.Round(KaI(tempInit), 3) & vbCrLf
                        If UseKaE1 = True Then tempECHO = tempECHO & MySpaceS & "      Mononobe-Okabe equation not truly applicable (high Ax relative to friction), user though forces value Ka.MO=1 (approximate)." & vbCrLf
                    End If

                    tempSv = MyW.SvL(tempInit, MyN)
                    Select Case MyPermeabilityCheck
                        Case -1
                            IsPerviousB(tempInit) = SoilIsDynamicallyPerviousEC8(MyW.SpLJ(tempInit).Kx, MyI)
                        Case 1
                            IsPerviousB(tempInit) = True
                        Case 0
                            IsPerviousB(tempInit) = False
                    End Select
                    If IsPerviousB(tempInit) = True Then tempSv = MyW.SvL(tempInit, MyN)
                    tempFR = MyW.SpLJ(tempInit).Fr(MyN)
                    tempDFR = 0.0#
                    If ST.UseWallFRA = True Then
                        Select Case MyW.DFrictionType
                            Case 0
                                tempDFR = 0.0#
                            Case 1
                                tempDFR = MyW.DFRP * tempFR / 100
                            Case 2
                                tempDFR = MyW.DFR * Math.PI / 180
                        End Select
                    End If
                    KaeJ(tempInit) = Mononobe_Kae(tempAx, tempAz, IsPerviousB(tempInit), MyW.SpLJ(tempInit).IsSubmerged(MyN), MyW.SpLJ(tempInit).gT, MyW.SpLJ(tempInit).gD, tempGW, BetaWall, tempFR, tempDFR, AlphaSurface, True, True, ValidEQ)
                    KaJ(tempInit) = Coulomb_Ka(tempFR, BetaWall, AlphaSurface, tempDFR, True, True)
                    If ValidEQ = False And UseKaE1 = False Then
                        msg = "Mononobe equation is not applicable, in stage " & MyN
                        msg &= " Would you like to continue and use KaE= 1 for all cases from now on?"
                        If MsgBox(msg, MsgBoxStyle.YesNo, "Warning: Mononobe-Okabe Equation is not applicable") = MsgBoxResult.No Then GoTo mySkipOut
                        UseKaE1 = True
                    End If
                    EQKj(tempInit) = tempSv * KaeJ(tempInit) * (1 - tempAz) - MyW.SvL(tempInit, MyN) * KaJ(tempInit)
                Else
                    EQKi(tempInit) = 0.0#
                    EQKj(tempInit) = 0.0#
                End If
            Next
        Else
            ' The right side mirrors the left, using SvR and the SpRI/SpRJ soils.
            tempWT = ST.SurfaceR(0).Y
            tempLiq = 0.0#
            If myWATEREXC > tempWT Then tempLiq = (myWATEREXC - tempWT) * GWT.g * MyI.ConvG
            For tempInit = 0 To iBottom
                If MyW.SvR(tempInit, MyN) >= 0.0# Then
                    tempSv = MyW.SvR(tempInit, MyN)
                    Select Case MyPermeabilityCheck
                        Case -1
                            IsPerviousB(tempInit) = SoilIsDynamicallyPerviousEC8(MyW.SpRI(tempInit).Kx, MyI)
                        Case 1
                            IsPerviousB(tempInit) = True
                        Case 0
                            IsPerviousB(tempInit) = False
                    End Select
                    If IsPerviousB(tempInit) = True Then tempSv = MyW.SvR(tempInit, MyN)
                    tempFR = MyW.SpRI(tempInit).Fr(MyN)
                    tempDFR = 0.0#
                    If ST.UseWallFRA = True Then
                        Select Case MyW.DFrictionType
                            Case 0
                                tempDFR = 0.0#
                            Case 1
                                tempDFR = MyW.DFRP * tempFR / 100
                            Case 2
                                tempDFR = MyW.DFR * Math.PI / 180
                        End Select
                    End If
                    KaeI(tempInit) = Mononobe_Kae(tempAx, tempAz, IsPerviousB(tempInit), MyW.SpRI(tempInit).IsSubmerged(MyN), MyW.SpRI(tempInit).gT, MyW.SpRI(tempInit).gD, tempGW, BetaWall, tempFR, tempDFR, AlphaSurface, True, True, ValidEQ)
                    KaI(tempInit) = Coulomb_Ka(tempFR, BetaWall, AlphaSurface, tempDFR, True, True)
                    If ValidEQ = False And UseKaE1 = False Then
                        msg = "Mononobe equation is not applicable, in stage " & MyN
                        msg &= " Would you like to continue and use KaE= 1?"
                        If MsgBox(msg, MsgBoxStyle.YesNo, "Warning: Mononobe-Okabe Equation is not applicable") = MsgBoxResult.No Then GoTo mySkipOut
                        UseKaE1 = True
                    End If
                    EQKi(tempInit) = tempSv * KaeI(tempInit) * (1 - tempAz) - MyW.SvR(tempInit, MyN) * KaI(tempInit)
                    If MyW.SpRI(tempInit).SoilIndex <> counter Then
                        counter = MyW.SpRI(tempInit).SoilIndex
                        tempECHO = tempECHO & MySpaceS & "* Soil " & counter & ", sample calculation for Mononobe Okabe, Soil type: " & Soils(counter).Name & ", at EL= " & MyW.EL(tempInit) & MyI.UnitL & vbCrLf
                        If IsPerviousB(tempInit) = True Then
                            tempECHO = tempECHO & MySpaceS & "*     Soil is treated as pervious" & vbCrLf
                        Else
                            tempECHO = tempECHO & MySpaceS & "*     Soil is treated as impervious" & vbCrLf
                        End If
                        tempECHO = tempECHO & MySpaceS & "*      FR= " & Math.Round(tempFR * 180 / Math.PI, 3) & "deg, Wall DFR= " & Math.Round(tempDFR * 180 / Math.PI, 3) & "deg,  gT= " & Math.Round(MyW.SpRI(tempInit).gT, 3) & ", gd= " & Math.Round(MyW.SpRI(tempInit).gD, 3) & vbCrLf
                        tempECHO = tempECHO & MySpaceS & "*      Mononobe-Okabe Ka.MO= " & Math.Round(KaeI(tempInit), 3) & ", Coulomb Ka.coul= " & Math.Round(KaI(tempInit), 3) & vbCrLf
                        If UseKaE1 = True Then tempECHO = tempECHO & MySpaceS & "      Mononobe-Okabe equation not truly applicable (high Ax relative to friction), user though forces value Ka.MO=1 (approximate)." & vbCrLf
                    End If

                    tempSv = MyW.SvR(tempInit, MyN)
                    Select Case MyPermeabilityCheck
                        Case -1
                            IsPerviousB(tempInit) = SoilIsDynamicallyPerviousEC8(MyW.SpRJ(tempInit).Kx, MyI)
                        Case 1
                            IsPerviousB(tempInit) = True
                        Case 0
                            IsPerviousB(tempInit) = False
                    End Select
                    If IsPerviousB(tempInit) = True Then tempSv = MyW.SvR(tempInit, MyN)
                    tempFR = MyW.SpRJ(tempInit).Fr(MyN)
                    tempDFR = 0.0#
                    If ST.UseWallFRA = True Then
                        Select Case MyW.DFrictionType
                            Case 0
                                tempDFR = 0.0#
                            Case 1
                                tempDFR = MyW.DFRP * tempFR / 100
                            Case 2
                                tempDFR = MyW.DFR * Math.PI / 180
                        End Select
                    End If
                    KaeJ(tempInit) = Mononobe_Kae(tempAx, tempAz, IsPerviousB(tempInit), MyW.SpRJ(tempInit).IsSubmerged(MyN), MyW.SpRJ(tempInit).gT, MyW.SpRJ(tempInit).gD, tempGW, BetaWall, tempFR, tempDFR, AlphaSurface, True, True, ValidEQ)
                    KaJ(tempInit) = Coulomb_Ka(tempFR, BetaWall, AlphaSurface, tempDFR, True, True)
                    If ValidEQ = False And UseKaE1 = False Then
                        msg = "Mononobe equation is not applicable, in stage " & MyN
                        msg &= " Would you like to continue and use KaE= 1 for all cases from now on?"
                        If MsgBox(msg, MsgBoxStyle.YesNo, "Warning: Mononobe-Okabe Equation is not applicable") = MsgBoxResult.No Then GoTo mySkipOut
                        UseKaE1 = True
                    End If
                    EQKj(tempInit) = tempSv * KaeJ(tempInit) * (1 - tempAz) - MyW.SvR(tempInit, MyN) * KaJ(tempInit)
                Else
                    EQKi(tempInit) = 0.0#
                    EQKj(tempInit) = 0.0#
                End If
            Next
        End If

        ' Feqk uses the same segment integration as CALC_EQ_R_SHI, with negative segment sums
        ' clipped to zero.
        For tempInit = 0 To iBottom - 1
            MyL = MyW.EL(tempInit) - MyW.EL(tempInit + 1)
            tempFTHRUST += MyL * Math.Max(EQKj(tempInit) + EQKi(tempInit + 1), 0.0#) / 2.0#
        Next
        tempECHO = tempECHO & MySpaceS & "*     TOTAL HORIZONTAL SEISMIC THRUST DUE TO SOIL Feqk= " & Math.Round(tempFTHRUST, 3) & MyI.UnitWL & vbCrLf

        ' Without excavation limiting the height runs from iSurf to MyW.Nd. Values fall from
        ' 0.8·Be to 0.2·Be, so the area over that height returns Feqk. Example: Feqk=60 and H=12
        ' give Be=10, top 8, bottom 2, and (8 + 2)/2 × 12 = 60. Values are written from iSurf to
        ' iBottom.
        If ST.EQ_Hexc = False Then
            ' seismic thrust redistributed as a trapezoid with center at 0.6 H
            iTop = iSurf
            tempH = MyW.EL(iSurf) - MyW.EL(MyW.Nd)
            tempBe = 2.0# * tempFTHRUST / tempH
            tempAfac = 0.6 * tempBe / tempH
            tempECHO = tempECHO & MySpaceS & "*     Soil seismic surcharge at surface EQK.top= 2 x Feqk x / H = 2 x " & Math.Round(tempFTHRUST, 3) & "/" & Math.Round(tempH, 3) & " = " & Math.Round(tempBe, 3) & MyI.UnitS & vbCrLf
            tempECHO = tempECHO & MySpaceS & "*     Soil seismic surcharge at bottom EQK.bot= 0.6 x Feqk x / H = 2 x " & Math.Round(tempFTHRUST, 3) & "/" & Math.Round(tempH, 3) & " = " & Math.Round(tempAfac, 3) & MyI.UnitS & vbCrLf
            For tempInit = iSurf To iBottom
                EQKi(tempInit) = 0.8 * tempBe - tempAfac * (MyW.EL(iSurf) - MyW.EL(tempInit))
                EQKj(tempInit) = 0.8 * tempBe - tempAfac * (MyW.EL(iSurf) - MyW.EL(tempInit))
            Next
            EQKi(iSurf) = 0.0#
            EQKj(MyW.Nd) = 0.0#
        Else
            ' With excavation limiting the height runs from iTop to iBottom. If iExc lies above
            ' iBottom, values below iExc are cleared as well.
            iTop = iSurf
            tempH = MyW.EL(iTop) - MyW.EL(iBottom)
            tempBe = 2.0# * tempFTHRUST / tempH
            tempAfac = 0.6 * tempBe / tempH
            tempECHO = tempECHO & MySpaceS & "*     Soil seismic surcharge at surface EQK.top= 2 x Feqk x / H = 2 x " & Math.Round(tempFTHRUST, 3) & "/" & Math.Round(tempH, 3) & " = " & Math.Round(tempBe, 3) & MyI.UnitS & vbCrLf
            tempECHO = tempECHO & MySpaceS & "*     Soil seismic surcharge at bottom EQK.bot= 0.6 x Feqk x / H = 2 x " & Math.Round(tempFTHRUST, 3) & "/" & Math.Round(tempH, 3) & " = " & Math.Round(tempAfac, 3) & MyI.UnitS & vbCrLf
            tempECHO = tempECHO & MySpaceS & "*     Seismic pressures below bottom set to zero. " & vbCrLf
            For tempInit = iTop To iBottom
                EQKi(tempInit) = 0.8 * tempBe - tempAfac * (MyW.EL(iTop) - MyW.EL(tempInit))
                EQKj(tempInit) = 0.8 * tempBe - tempAfac * (MyW.EL(iTop) - MyW.EL(tempInit))
            Next
            EQKi(iTop) = 0.0#
            If iExc < iBottom Then
                EQKj(iExc) = 0.0#
                For tempInit = iExc + 1 To iBottom
                    EQKi(tempInit) = 0.0#
                    EQKj(tempInit) = 0.0#
                Next
                EQKi(MyW.Nd) = 0.0#
                EQKj(MyW.Nd) = 0.0#
            End If
        End If

        ' Entries below iBottom are cleared in the local arrays; only nodes 0 to iBottom are
        ' copied to the wall afterwards.
        If iBottom < MyW.Nd Then
            For tempInit = iBottom + 1 To MyW.Nd
                EQKi(tempInit) = 0.0#
                EQKj(tempInit) = 0.0#
            Next
        End If

        tempGW = GWT.g * MyI.ConvG
        tempFactorZ = 1.0#
        tempFactorZ = 1.0# - tempAz
        tempFactor = 1.0#
        tempBe = tempAx * tempFactor
        If DR_SIDE <= 0 Then
            j1 = ST.SurfaceL.GetUpperBound(0)
            tempSurf1 = ST.SurfaceL(j1).Y
            iSurf2 = Find_iAtEL(MyW, ST.SurfaceL(j1).Y)
            tempWater1 = myWATER
            tempWater2 = myWATEREXC
            tempSurf2 = ST.SurfaceR(0).Y
        ElseIf DR_SIDE = 1 Then
            j1 = 0
            iSurf2 = Find_iAtEL(MyW, ST.SurfaceR(j1).Y)
            tempSurf1 = ST.SurfaceR(j1).Y
            j1 = ST.SurfaceL.GetUpperBound(0)
            tempSurf2 = ST.SurfaceL(j1).Y
            tempWater1 = myWATEREXC
            tempWater2 = myWATER
        End If
        iExc = Find_iAtEL(MyW, tempSurf2)
        tempHw1 = Math.Max(tempWater1 - tempSurf1, 0.0#)
        tempHw2 = Math.Max(tempWater2 - tempSurf2, 0.0#)

        ' EQi/EQj start at zero, so this copies the redistributed values with negatives clipped.
        For tempInit = 0 To iBottom
            EQi(tempInit) = Math.Max(EQKi(tempInit) + EQi(tempInit), 0.0#)
            EQj(tempInit) = Math.Max(EQKj(tempInit) + EQj(tempInit), 0.0#)
        Next
' Reached normally and when the user answers No after an invalid coefficient.
mySkipOut:
        ' DEFINE THE SIGN (DIRECTION) OF SEISMIC EARTH PRESSURE
        Select Case DR_SIDE
            ' DR_SIDE 0 and -1 store the values as they are, 1 stores them negated.
            Case 0
                For tempInit = 0 To iBottom
                    MyW.EQI(tempInit, MyN) = EQi(tempInit)
                    MyW.EQJ(tempInit, MyN) = EQj(tempInit)
                Next
            Case -1
                For tempInit = 0 To iBottom
                    MyW.EQI(tempInit, MyN) = EQi(tempInit)
                    MyW.EQJ(tempInit, MyN) = EQj(tempInit)
                Next
            Case 1
                For tempInit = 0 To iBottom
                    MyW.EQI(tempInit, MyN) = -EQi(tempInit)
                    MyW.EQJ(tempInit, MyN) = -EQj(tempInit)
                Next
        End Select

        If ST.EQ_Hexc = True Then
            MyW.EQJ(iBottom, MyN) = 0.0#
            For tempInit = iBottom + 1 To MyW.Nd
                MyW.EQI(tempInit, MyN) = 0.0#
                MyW.EQJ(tempInit, MyN) = 0.0#
            Next
        End If
    End Sub

    ''' <summary>
    ''' Hydrodynamic water pressure on both faces, from DynamicWaterPressure, summed into EQIw/EQJw,
    ''' which are re-dimensioned to iBottom. The sum is negated when DR_SIDE is 1 or more. Above a
    ''' face's soil surface the water value is kept; below it kFlag 1 keeps it, 0 drops it, and -1
    ''' drops it where the soil's Kx is under the limit. A node at or above a side's water level
    ''' gets zero from that side.
    ''' </summary>
    Public Sub CALC_EQ_Hydrodynamic(ByRef MyN As Integer, ByRef kFlag As Integer, ByRef DR_SIDE As Integer, ByRef MyW As Wall, _
                                    ByRef ST As Stage, ByRef GWT As GroundWater, ByRef MyI As ProjectInformation, ByVal MyB As Boring, _
                                    ByRef tempUserCode As General_SoilCode, ByRef EQIw() As Double, ByRef EQJw() As Double, _
                                    ByRef ModelFromWaterPressureB As Boolean, ByRef tempECHO As String, ByRef MySoils() As Soil, _
                                    ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean)
        Dim tempP As Double = 0.0#, tempSurfL As Double = 0.0#, tempSurfR As Double = 0.0#
        If UseCustomLineMode = True Then
            If DR_SIDE <= 0 Then
                DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, MyW.X, DS, MyB, MySoils)
            Else
                DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, ST.SurfaceR(0).X, DS, MyB, MySoils)
            End If
        End If
        ' EC8 permeability limit
        Dim tempKlimit As Double = 0.0005
        tempKlimit *= UnitConvert(1).L / UnitConvert(MyI.UnitSystem - 1).L

        Dim tempInit As Integer
        Dim iBottom As Integer = Find_iAtEL(MyW, ST.WallBottomActive)
        ' iBottom is first the active wall bottom, then MyW.iExc(MyN) with ST.EQ_Hexc, then the
        ' node at the opposite ground. With ST.EQ_Hexc the last of these wins.
        If ST.EQ_Hexc = True Then iBottom = MyW.iExc(MyN)
        Dim j1 As Integer, iExc As Integer
        If DR_SIDE <= 0 Then
            iExc = Find_iAtEL(MyW, ST.SurfaceR(0).Y)
        Else
            j1 = ST.SurfaceL.GetUpperBound(0)
            iExc = Find_iAtEL(MyW, ST.SurfaceL(j1).Y)
        End If
        If ST.EQ_Hexc = True Then iBottom = iExc
        ' The caller's arrays are replaced here, so this routine sets their upper bound, which the
        ' caller then uses as the last node.
        ReDim EQIw(iBottom)
        ReDim EQJw(iBottom)

        Dim iOther As Integer
        Dim tempAx As Double, tempAz As Double, tempSurf2 As Double, tempWater2 As Double
        Dim tempDrag(iBottom) As Double
        tempAx = Math.Abs(ST.EQ_ax)
        tempAz = ST.EQ_ay
        Dim tempKh As Double
        Dim tempTH As Double = tempAx / (1 - tempAz)
        Dim tempHwL As Double
        Dim tempFactorZ As Double = 1.0#
        tempFactorZ = 1.0# - tempAz
        Dim tempSurf1 As Double, tempWater1 As Double
        ' tempSurfL and tempSurfR end as the left and right ground elevations whichever way
        ' DR_SIDE points. tempSurf1/tempWater1 describe the opposite side and tempSurf2/tempWater2
        ' the loaded side. iOther is the loaded side's ground node.
        If DR_SIDE <= 0 Then
            tempSurf1 = ST.SurfaceR(0).Y
            tempSurfR = tempSurf1
            tempWater1 = GWT.Zexc(MyN)
            iExc = Find_iAtEL(MyW, ST.SurfaceR(0).Y)
            If GWT.UseCustomSurface(MyN) = True Then tempWater1 = GWT.CustomSurface(MyN).Y_Surface(ST.SurfaceR(0).X)
        Else
            j1 = ST.SurfaceL.GetUpperBound(0)
            iExc = Find_iAtEL(MyW, ST.SurfaceL(j1).Y)
            tempSurf1 = ST.SurfaceL(j1).Y
            tempSurfL = tempSurf1
            tempWater1 = GWT.Z(MyN)
            If GWT.UseCustomSurface(MyN) = True Then tempWater1 = GWT.CustomSurface(MyN).Y_Surface(MyW.X)
        End If
        If DR_SIDE <= 0 Then
            j1 = ST.SurfaceL.GetUpperBound(0)
            tempSurf2 = ST.SurfaceL(j1).Y
            iOther = Find_iAtEL(MyW, ST.SurfaceL(j1).Y)
            tempWater2 = GWT.Z(MyN)
            tempSurfL = tempSurf2
            If GWT.UseCustomSurface(MyN) = True Then tempWater2 = GWT.CustomSurface(MyN).Y_Surface(MyW.X)
        Else
            j1 = 0
            iOther = Find_iAtEL(MyW, ST.SurfaceR(j1).Y)
            tempSurf2 = ST.SurfaceR(j1).Y
            tempWater2 = GWT.Zexc(MyN)
            tempSurfR = tempSurf2
            If GWT.UseCustomSurface(MyN) = True Then tempWater2 = GWT.CustomSurface(MyN).Y_Surface(ST.SurfaceR(0).X)
        End If
        iOther = Math.Max(iOther, 0)

        Dim tempHwR As Double
        Dim tempWaterL As Double = GWT.Z(MyN)
        Dim tempWaterR As Double = GWT.Zexc(MyN)
        If GWT.UseCustomSurface(MyN) = True Then
            tempWaterL = GWT.CustomSurface(MyN).Y_Surface(MyW.X)
            tempWaterR = GWT.CustomSurface(MyN).Y_Surface(ST.SurfaceR(0).X)
        End If
        ' Each side's water height runs from its water level down to the iBottom node and sets the
        ' size of that side's parabola.
        tempHwL = Math.Max(tempWaterL - MyW.EL(iBottom), 0.0#)
        tempHwR = Math.Max(tempWaterR - MyW.EL(iBottom), 0.0#)

        Dim tempGW As Double
        Dim tempFactor As Double = 1.0#
        tempGW = GWT.g * MyI.ConvG
        tempKh = tempAx * tempFactor
        Dim tempSoil As Soil
        Dim tempKx As Double

        ' LEFT SIDE WATER
        For tempInit = 0 To iBottom
            If MyW.EL(tempInit) < tempWaterL Then
                ' With plugged water on the left above the soil, tempP keeps the value from the
                ' previous node (zero if none was set yet), so the node repeats the last computed
                ' pressure.
                If ST.WaterIsPluggedLeft = True And MyW.EL(tempInit) >= tempSurfL Then
                    ' plugged water above the soil: previous pressure is kept
                Else
                    ' ModelFromWaterPressureB picks between the depth below the water level and
                    ' the stored MyW.WpresL value at this node as the input of the parabola.
                    tempP = DynamicWaterPressure(tempGW, tempKh, tempHwL, tempWaterL, MyW.EL(tempInit), ModelFromWaterPressureB, MyW.WpresL(tempInit, MyN))
                    If MyW.EL(tempInit) >= tempSurfL Then
                        tempP = tempP
                    Else
                        Select Case kFlag
                            Case -1
                                If MyW.EL(tempInit) <= tempSurfL Then
                                    ' For automatic mode the soil is looked up at MyW.X; the right
                                    ' face below uses MyW.X + MyW.W.
                                    tempSoil = SoilAt_XYZ(MyN, MyW.X, MyW.EL(tempInit), ST, MyB, MyW, Soils, tempUserCode, False, DS, False, False, False)
                                    tempKx = tempSoil.Kx
                                    If tempKx < tempKlimit Then tempP = 0.0#
                                End If
                            Case 1
                            Case 0
                                tempP = 0.0#
                        End Select
                    End If
                End If
            Else
                tempP = 0.0#
            End If
            EQIw(tempInit) = tempP
            EQJw(tempInit) = tempP
        Next

        If tempSurf2 > tempWater2 Then
            Try
                EQIw(iOther) = 0.0#
            Catch ex As Exception
            End Try
        End If

        ' RIGHT SIDE WATER
        tempP = 0.0#
        ' tempP was reset just before this loop, so plugged water on the right does not inherit
        ' the left face's last value.
        For tempInit = 0 To iBottom
            If MyW.EL(tempInit) < tempWaterR Then
                If ST.WaterIsPluggedRight = True And MyW.EL(tempInit) >= tempSurfR Then
                    ' plugged water above the soil: previous pressure is kept
                Else
                    tempP = DynamicWaterPressure(tempGW, tempKh, tempHwR, tempWaterR, MyW.EL(tempInit), ModelFromWaterPressureB, MyW.WpresR(tempInit, MyN))
                    If MyW.EL(tempInit) >= tempSurfR Then
                        tempP = tempP
                    Else
                        Select Case kFlag
                            Case -1
                                If MyW.EL(tempInit) <= tempSurfR Then
                                    tempSoil = SoilAt_XYZ(MyN, MyW.X + MyW.W, MyW.EL(tempInit), ST, MyB, MyW, Soils, tempUserCode, False, DS, False, False, False)
                                    tempKx = tempSoil.Kx
                                    If tempKx < tempKlimit Then tempP = 0.0#
                                End If
                            Case 1
                            Case 0
                                tempP = 0.0#
                        End Select
                    End If
                End If
            Else
                tempP = 0.0#
            End If
            ' Right-face values are added to the left-face ones, so EQIw/EQJw hold the sum of both
            ' faces.
            EQIw(tempInit) += tempP
            EQJw(tempInit) += tempP
        Next

        ' DR_SIDE below 1 keeps the sum as it is; otherwise every entry is negated.
        If DR_SIDE < 1 Then Exit Sub
        Try
            For tempInit = 0 To iBottom
                EQIw(tempInit) *= -1.0#
                EQJw(tempInit) *= -1.0#
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Parabolic pressure 7/8 × kH × gw × √(Hw × depth), where depth is the distance below ELwater
    ''' (zero above it). Example: kH=0.2, gw=10, Hw=9 and depth=4 give 0.875 × 0.2 × 10 × 6 = 10.5.
    ''' With UseWaterPressureB the formula is 7/8 × kH × √(gw × u × Hw); when u equals gw × depth
    ''' the two forms give the same value.
    ''' </summary>
    Public Function DynamicWaterPressure(ByRef gw As Double, ByRef kH As Double, ByRef Hw As Double, ByRef ELwater As Double, _
                                         ByRef Zcur As Double, ByRef UseWaterPressureB As Boolean, ByRef u As Double) As Double
        ' Westergaard parabolic distribution
        Dim tempDepth As Double, tempP As Double
        Try
            tempDepth = Math.Max(0.0#, ELwater - Zcur)
            If UseWaterPressureB = False Then
                tempP = 7.0# * kH * gw * Math.Sqrt(Hw * tempDepth) / 8.0#
            Else
                tempP = 7.0# * kH * Math.Sqrt(gw * u * Hw) / 8.0#
            End If
        Catch ex As Exception
            tempP = 0.0#
        End Try
        Return tempP
    End Function

    ''' <summary>
    ''' Kx below the limit means impervious, so Kx equal to the limit counts as pervious. The limit
    ''' is scaled by UnitConvert(1).L / UnitConvert(MyI.UnitSystem - 1).L before the test.
    ''' </summary>
    Public Function SoilIsDynamicallyPerviousEC8(ByRef Kx As Double, ByRef MyI As ProjectInformation) As Boolean
        Dim tempKlimit As Double = 0.0005
        tempKlimit *= UnitConvert(1).L / UnitConvert(MyI.UnitSystem - 1).L
        Dim tempPervious As Boolean = True
        If Kx < tempKlimit Then tempPervious = False
        Return tempPervious
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    ''''''''''''''''''' EUROCODE EC-7 / ITALIAN DM08

    ' ax = ag*Gamma*S*St*max(beta*alpha,0.2)

    Public Sub Seismic_BuildingCodeAx(ByRef MyW As Wall, ByRef ST As Stage, ByRef MyU As Integer, ByRef nCode As Integer)
        Dim i As Integer
        Try
            ' Only nCode 1 with ST.EQ_Rmethod = 1 changes anything, through DM08_EQ_Italian. Other
            ' codes leave ST.EQ_ax and ST.EQ_ay as entered, and exceptions are ignored.
            Select Case nCode
                Case 0

                Case 1
                    If ST.EQ_Rmethod = 1 Then
                        '       ax = agx.Gamma.ss.TT.alfa
                        '       ay = ay/Gamma.ss.TT.alfa
                        Call DM08_EQ_Italian(MyW, ST, MyU)
                    End If

                Case 2
            End Select

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Recomputes ST.EQ_ax from the stage's base value and factors. Alpha comes from DM08_EQ_a and
    ''' beta from DM08_EQ_b; each falls back to 1 on an exception, and both are forced to 1 for
    ''' EQ_Method 4. The factors are stored on the stage and EQ_B is reset to 1.
    ''' </summary>
    Public Sub DM08_EQ_Italian(ByRef MyW As Wall, ByRef MyST As Stage, ByRef MyU As Integer)
        ' INPUT   MyW is needed to calculate WallHeight..
        '         EQ_UseCustomH is specified as CUSTOMHwall and Hwall needs to be specified by user
        Dim XS As Double, BETA1 As Double, YS As Double
        Try
            XS = DM08_EQ_a(MyW, MyST, MyU, MyST.EQ_SoilType)
        Catch ex As Exception
            XS = 1.0#
        End Try


        Try
            BETA1 = DM08_EQ_b(MyST.EQ_ITA_Us, MyU)
        Catch ex As Exception
            BETA1 = 1.0#
        End Try
        If MyST.EQ_Method = 4 Then ' only for Wood method
            BETA1 = 1.0#
            XS = 1.0#
        End If

        MyST.EQ_ITA_alpha = XS
        MyST.EQ_ITA_beta = BETA1
        MyST.EQ_B = 1.0#

        ' The ratio ay/ax is taken before ax changes so ay can follow it. When ax was zero there
        ' is no ratio and ay is only rounded.
        Dim KeepAyB As Boolean = (MyST.EQ_ax = 0.0#)
        If KeepAyB = False Then YS = MyST.EQ_ay / MyST.EQ_ax
        ' Example: EQ_aHbase=0.25, EQ_S=1.2, EQ_St=1, beta×alpha=0.3 and EQ_Gamma=1 give 0.09;
        ' with beta×alpha=0.15 the 0.2 floor gives 0.06. With a ratio of 0.5, ay then becomes
        ' 0.045 or 0.03.
        MyST.EQ_ax = Math.Round(MyST.EQ_aHbase * MyST.EQ_S * MyST.EQ_St * Math.Max(BETA1 * XS, 0.2) * MyST.EQ_Gamma, 3)

        'So AY is Y*AX
        If KeepAyB = False Then MyST.EQ_ay = YS * MyST.EQ_ax

        MyST.EQ_ay = Math.Round(MyST.EQ_ay, 3)
    End Sub

    ''' <summary>
    ''' Wall height for alpha: the higher of the two ground elevations minus MyW.Top - MyW.L, at
    ''' least 1, unless ST.EQ_UseCustomHwall supplies ST.EQ_Hwall. myHW is a Double, so the call
    ''' resolves to the height overload below. Any exception returns 1.
    ''' </summary>
    Public Function DM08_EQ_a(ByRef MyW As Wall, ByRef ST As Stage, ByRef MyU As Integer, ByVal SoilType As String) As Double
        DM08_EQ_a = 1.0#
        Try
            Dim myHW As Double
            Dim i As Integer = ST.SurfaceL.GetUpperBound(0)
            myHW = Math.Max(ST.SurfaceL(i).Y, ST.SurfaceR(0).Y) - (MyW.Top - MyW.L)
            myHW = Math.Max(myHW, 1.0#)
            If ST.EQ_UseCustomHwall = True Then
                myHW = ST.EQ_Hwall
            End If
            DM08_EQ_a = DM08_EQ_a(myHW, MyU, SoilType)
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Alpha by soil letter after scaling Hwall by UnitConvert(MyU - 1).L / UnitConvert(1).L. A
    ''' gives 1. B falls linearly from 1 at H=16 to 0.63 at 50; C from 1 at 8 to 0.3 at 40; D from 1
    ''' at 4 to 0.3 at 20. Each is held between its lower bound and 1, and other letters give 1.
    ''' Example: C with H=24 gives 1 - 16/32 × 0.7 = 0.65.
    ''' </summary>
    Public Function DM08_EQ_a(ByRef Hwall As Double, ByRef MyU As Integer, ByVal SoilType As String) As Double
        ' reduction factor alpha of seismic acceleration with wall height, by soil type
        Dim myFACTORZ As Double = 1.0#
        Dim H As Double
        Try
            H = Hwall

            H *= UnitConvert(MyU - 1).L / UnitConvert(1).L
            Select Case SoilType.ToUpper
                Case "A"
                    myFACTORZ = 1.0#
                Case "B"
                    myFACTORZ = 1.0# - (H - 16) / (50 - 16) * 0.37
                    myFACTORZ = Math.Min(myFACTORZ, 1.0#)
                    myFACTORZ = Math.Max(myFACTORZ, 0.63)
                Case "C"
                    myFACTORZ = 1.0# - (H - 8) / (40 - 8) * 0.7
                    myFACTORZ = Math.Min(myFACTORZ, 1.0#)
                    myFACTORZ = Math.Max(myFACTORZ, 0.3)
                Case "D"
                    myFACTORZ = 1.0# - (H - 4) / (20 - 4) * 0.7
                    myFACTORZ = Math.Min(myFACTORZ, 1.0#)
                    myFACTORZ = Math.Max(myFACTORZ, 0.3)
            End Select


        Catch ex As Exception

        End Try
        DM08_EQ_a = myFACTORZ
    End Function

    ''' <summary>
    ''' Beta from a displacement. DX is converted unless MyU is 2, multiplied by 0.01, and fed to
    ''' -0.133436 × ln(DX0) + 0.076554, clamped to 0.2..1. A non-positive DX0 gives 1. Example:
    ''' DX0=0.05 gives about 0.476.
    ''' </summary>
    Public Function DM08_EQ_b(ByRef DX As Double, ByRef MyU As Integer) As Double
        ' factor beta from allowable displacement

        Dim myFACTORX As Double = 1.0#
        Dim DX0 As Double = DX

        Try

            If MyU <> 2 Then
                DX0 *= UnitConvert(MyU - 1).Dx / UnitConvert(1).L
            End If
            DX0 *= 0.01
            If DX0 > 0.0# Then
                myFACTORX = -0.133436 * Math.Log(DX0) + 0.076554
            Else
                myFACTORX = 1.0
            End If
        Catch ex As Exception
            myFACTORX = 1.0#
        End Try
        myFACTORX = Math.Min(myFACTORX, 1.0#)
        myFACTORX = Math.Max(myFACTORX, 0.2) ' minimum is 0.2
        DM08_EQ_b = myFACTORX
    End Function
    ''' <summary>
    ''' Sets Tb, Tc and a linear Ss in Fo × Abase for classes A–E, then clamps Ss between Tb and Tc.
    ''' Example: class B with Fo × Abase = 0.5 gives 1.4 - 0.2 = 1.2, exactly at Tc; with 1.2 it
    ''' gives 0.92, raised to Tb = 1.0. Class A and unmatched classes give 1.
    ''' </summary>
    Public Function DM08_EQ_SsFactor(ByVal SoilDes As String, ByVal Fo As Double, ByVal Abase As Double) As Double
        Dim Ss As Double = 1.0#, Tb As Double = 1.0#, Tc As Double = 1.0#
        Select Case SoilDes
            Case "A"
                Ss = 1.0#
                Tb = 1.0#
                Tc = 1.0#
            Case "B"
                Tb = 1.0#
                Tc = 1.2#
                Ss = 1.4 - 0.4 * Fo * Abase
            Case "C"
                Tb = 1.0#
                Tc = 1.5#
                Ss = 1.7 - 0.6 * Fo * Abase
            Case "D"
                Tb = 0.9#
                Tc = 1.8#
                Ss = 2.4 - 1.5 * Fo * Abase
            Case "E"
                Tb = 1.0#
                Tc = 1.6#
                Ss = 2.0 - 1.1 * Fo * Abase
        End Select
        Ss = Math.Max(Ss, Tb)
        Ss = Math.Min(Ss, Tc)
        DM08_EQ_SsFactor = Ss
    End Function


    Public Sub Seismic_AddWallInertiaEffects(ByRef MyN As Integer, ByRef aX As Double, ByRef DR_SIDE As Integer, ByRef MyW As Wall, ByRef MyI As ProjectInformation, ByRef ST As Stage, ByRef ECHOstring As String, ByRef AddToHydrodynamicB As Boolean)


        Dim WallWeight As Double, WallH As Double
        Dim myPhi As Double = 1.0#
        Dim Nd As Integer = MyW.Nd
        Dim tempBottom As Double, WallTop As Integer


        Try
            WallWeight = Calculate_WallLinearWeight(MyW, MyI, Steel, Concrete, RebarSteel)   ' in force per unit length
            WallH = WallWeight * aX   ' in force
            ECHOstring = ECHOstring & "* Wall seismic inertia effects included, wall weight WL=" & Math.Round(WallWeight, 5) & " " & MyI.UnitWL & vbCrLf
            ECHOstring = ECHOstring & "*      seismic inertia  EQwl= WL x ax " & Math.Round(WallH, 5) & " " & MyI.UnitWL & vbCrLf
            If DR_SIDE > 0 Then myPhi = -1.0#
            WallH *= myPhi
            ' add seismic effects to wall nodes
            Nd = MyW.Nd
            If ST.EQ_Hexc = True Then
                Dim GSL As Double = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y  'focus on left side (works for right side too if reversed
                Dim GSR As Double = ST.SurfaceR(0).Y

                Dim GS As Double = Math.Min(GSL, GSR)

                If GS <= MyW.Top And GS >= (MyW.Top - MyW.L) Then
                    Nd = Find_iAtEL(MyW, GS)
                Else
                    Nd = Nd
                End If
                Nd = Math.Max(Nd, 0)
            End If

            ' WallTop stays 0 unless the first elevation differs from MyW.Top at 4 decimals; then
            ' the node found for MyW.Top is used.
            If Math.Round(MyW.EL(0), 4) <> Math.Round(MyW.Top, 4) Then
                WallTop = Find_iAtEL(MyW, MyW.Top)
                WallTop = Math.Max(WallTop, 0)
            End If
            If AddToHydrodynamicB = False Then

                For i As Integer = WallTop To Nd

                    If i > WallTop Then
                        MyW.EQI(i, MyN) += WallH
                    End If

                    If i < Nd Then
                        MyW.EQJ(i, MyN) += WallH
                    End If

                Next
            Else
                ' ADD ONLY TO HYDRODYNAMIC LOAD
                For i As Integer = WallTop To Nd

                    If i > WallTop Then
                        MyW.EQIw(i, MyN) += WallH
                    End If

                    If i < Nd Then
                        MyW.EQJw(i, MyN) += WallH
                    End If

                Next
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same distribution as Seismic_AddWallInertiaEffects for one wall element. The weight comes
    ''' from the section WSEC(WEL.WallProperty(MyN)), and the range runs from the node found for
    ''' WEL.Top to the one for WEL.Bottom, capped at the last elevation index. With ST.EQ_Hexc the
    ''' lower end moves to the lower ground, raised to WEL.Bottom if below it, when that elevation
    ''' lies within the wall.
    ''' </summary>
    Public Sub Seismic_AddWallElementInertiaEffects(ByRef WEL As WallElement, ByRef MyN As Integer, ByRef aX As Double, _
                                                    ByRef DR_SIDE As Integer, ByRef MyW As Wall, ByRef MyI As ProjectInformation, _
                                                    ByRef ST As Stage, ByRef ECHOstring As String, ByRef AddToHydrodynamicB As Boolean, _
                                                    ByRef Windex As Integer, ByRef WSEC() As Wall)


        Dim WallWeight As Double, WallH As Double, myPhi As Double = 1.0#, WallBottom As Integer


        Try
            WallWeight = Calculate_WallLinearWeight(WSEC(WEL.WallProperty(MyN)), MyI, Steel, Concrete, RebarSteel)   ' in force per unit length
            WallH = WallWeight * aX   ' in force
            ECHOstring = ECHOstring & "* Wall seismic inertia effects included, for wall element " & WEL.Name & " weight WL=" & _
                            Math.Round(WallWeight, 5) & " " & MyI.UnitWL & vbCrLf
            ECHOstring = ECHOstring & "*      seismic inertia  EQwl= WL x ax " & Math.Round(WallH, 5) & " " & MyI.UnitWL & vbCrLf
            If DR_SIDE > 0 Then myPhi = -1.0#
            WallH *= myPhi
            ' add seismic effects to wall nodes

            WallBottom = Find_iAtEL(MyW, WEL.Bottom)
            WallBottom = Math.Min(WallBottom, MyW.EL.GetUpperBound(0))


            If ST.EQ_Hexc = True Then
                Dim GSL As Double = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y  'focus on left side (works for right side too if reversed
                Dim GSR As Double = ST.SurfaceR(0).Y
                Dim GS As Double = Math.Min(GSL, GSR)
                '  Exc elevation identifies 4 cases: use wall, use wall bottom, use excavation, use 0
                '      case 1: if GS > WallTop--> use wall top
                '      case 2: if GS < WallTop and GS > wallbottom: use GS
                '      case 3: if gs < wall bottom and gs > 0 then use wall bottom
                '      case 4: if gs < 0 then use index 0
                GS = Math.Max(GS, WEL.Bottom)
                If GS <= MyW.EL(0) And GS >= (MyW.Top - MyW.L) Then
                    WallBottom = Find_iAtEL(MyW, GS)
                Else
                    WallBottom = WallBottom
                End If
                WallBottom = Math.Max(WallBottom, 0)
            End If

            Dim WallTop As Integer = Find_iAtEL(MyW, WEL.Top)
            WallTop = Math.Max(WallTop, 0)
            If AddToHydrodynamicB = False Then
                For i As Integer = WallTop To WallBottom

                    If i > WallTop Then
                        MyW.EQI(i, MyN) += WallH
                    End If

                    If i < WallBottom Then ' index of EL
                        MyW.EQJ(i, MyN) += WallH
                    End If

                Next
            Else
                ' ADDING ONLY TO HYDRODYNAMIC LOAD
                For i As Integer = WallTop To WallBottom

                    If i > WallTop Then
                        MyW.EQIw(i, MyN) += WallH
                    End If

                    If i < WallBottom Then ' index of EL
                        MyW.EQJw(i, MyN) += WallH
                    End If

                Next
            End If


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Sums area × g over the wall's materials, chosen by its concrete, rebar and steel indices. It
    ''' divides by UF = MyI.ConvLD² and finally by MyW.S. Reinforced sections split the area into
    ''' concrete and NRtop(0) × RTop(0).Ast of rebar. Sheet piles multiply by MyW.S first, so S
    ''' cancels for them. A WallType outside 0–5 gives 0.
    ''' </summary>
    Public Function Calculate_WallLinearWeight(ByRef MyW As Wall, ByRef MyI As ProjectInformation, _
                                        ByRef MSTL() As StructuralMaterial, ByRef MCONC() As StructuralMaterial, ByRef MREB() As StructuralMaterial) As Double
        Dim gC, gR, gS As Double
        gC = MCONC(MyW.ConcMatIndex).g
        gR = MREB(MyW.ConcSteelIndex).g
        gS = MSTL(MyW.SteelMatIndex).g
        Dim UF As Double = MyI.ConvLD ^ 2
        Dim tempG As Double
        Select Case MyW.WallType
            Case 0  ' EPILES
                If MyW.UseReinforcement = False Then
                    tempG = MyW.Beam.A * gS / UF
                Else
                    If MyW.UsePlainConcrete = True Then
                        tempG = MyW.Diaphragm(0).A * gC / UF
                    Else
                        tempG = ((MyW.Diaphragm(0).A - MyW.Diaphragm(0).NRtop(0) * MyW.Diaphragm(0).RTop(0).Ast) * gC + MyW.Diaphragm(0).NRtop(0) * MyW.Diaphragm(0).RTop(0).Ast * gR) / UF
                    End If

                End If

            Case 1  ' SHEETPILE
                tempG = MyW.Sheet.A * gS * MyW.S / UF
            Case 2  ' SOLDIER PILES
                ' TempA is twice the Area_InteresectingCircles value for MyW.Diaphragm(0).D and
                ' 0.5 × MyW.S × MyI.ConvLD. It is the concrete area before the steel beam or rebar
                ' area is taken out.
                Dim TempA As Double = Mod_Math.Area_InteresectingCircles(MyW.Diaphragm(0).D, (0.5 * MyW.S * MyI.ConvLD)) * 2.0#
                If MyW.UseReinforcement = False Then
                    tempG = ((TempA - MyW.Beam.A) * gC + MyW.Beam.A * gS) / UF
                Else
                    If MyW.UsePlainConcrete = True Then
                        tempG = (TempA * gC) / UF
                    Else
                        tempG = ((TempA - MyW.Diaphragm(0).NRtop(0) * MyW.Diaphragm(0).RTop(0).Ast) * gC + MyW.Diaphragm(0).NRtop(0) * MyW.Diaphragm(0).RTop(0).Ast * gR) / UF
                    End If

                End If
            Case 3  ' diaphragm
                If MyW.UseReinforcement = False Then
                    tempG = MyW.Beam.A * gS / UF
                Else
                    If MyW.UsePlainConcrete = True Then
                        tempG = MyW.Diaphragm(0).A * gC / UF
                    Else
                        tempG = ((MyW.Diaphragm(0).A - MyW.Diaphragm(0).NRtop(0) * MyW.Diaphragm(0).RTop(0).Ast) * gC + MyW.Diaphragm(0).NRtop(0) * MyW.Diaphragm(0).RTop(0).Ast * gR) / UF
                    End If
                End If

            Case 4  ' tangent pile
                ' Tangent piles remove both the top and bottom rebar areas from the concrete and
                ' count them at the rebar's g.
                tempG = ((MyW.Diaphragm(0).A - MyW.Diaphragm(0).NRtop(0) * MyW.Diaphragm(0).RTop(0).Ast - _
                          MyW.Diaphragm(0).NRbot(0) * MyW.Diaphragm(0).RBot(0).Ast) * gC + _
                         (MyW.Diaphragm(0).NRtop(0) * MyW.Diaphragm(0).RTop(0).Ast + MyW.Diaphragm(0).NRbot(0) * MyW.Diaphragm(0).RBot(0).Ast) * gR) / UF

            Case 5  ' secant pile
                ' Secant piles count the steel beam area NRtop(0) times at the steel's g and
                ' remove one beam area from the concrete.
                tempG = ((MyW.Diaphragm(0).A - MyW.Beam.A) * gC + MyW.Diaphragm(0).NRtop(0) * MyW.Beam.A * gS) / UF


        End Select

        Return tempG / MyW.S

    End Function
    ''' <summary>
    ''' True when stage 0 uses springs, a boring layer from index 1 upward is clay, and at least one
    ''' stage has seismic on, a non-rigid wall and method 4 or 6. Without clay the stage scan is
    ''' skipped and False is returned.
    ''' </summary>
    Public Function SeismicParatieDoNotUse(ByRef DS As DesignSection, ByRef MyB As Boring, ByRef SL() As Soil) As Boolean


        SeismicParatieDoNotUse = False

        Dim myclay As Boolean = False, i As Integer
        Dim mystr As String

        If DS.Stages(0).UseSprings = True Then

            For i = 1 To MyB.Layers.GetUpperBound(0)
                If SL(MyB.Layers(i)).IsClay = True Then
                    myclay = True
                    Exit For
                End If
            Next i

            If myclay = False Then GoTo myLEAVE
            For i = 0 To DS.Stages.GetUpperBound(0)
                If DS.Stages(i).EQ_Use = True Then
                    If DS.Stages(i).EQ_WallIsRigid = False Then
                        If DS.Stages(i).EQ_Method = 4 Or DS.Stages(i).EQ_Method = 6 Then
                            SeismicParatieDoNotUse = True
                        End If
                    End If
                End If

            Next i

        End If

myLEAVE:
    End Function

    ''' <summary>
    ''' Wraps Mononobe_Kae for one layer. FR is converted to radians when needed. Pervious treatment
    ''' follows MyPermeabilityCheck (-1 from Kx; another value leaves False), and wall friction
    ''' follows MyW.DFrictionType when UseWallFrictionB is set. One log line with inputs and result
    ''' is appended to echo. BetaWall and AlphaSurface must already be radians, since IsRad is
    ''' passed as True; the result is projected to horizontal.
    ''' </summary>
    Public Function Return_KaEQ(ByVal FR As Double, ByRef FRisRAD As Boolean, ByRef KxPerm As Double, ByRef GT As Double, ByRef GD As Double, ByRef GW As Double, _
                                ByRef MyW As Wall, ByVal UseWallFrictionB As Boolean, ByRef ax As Double, ByRef ay As Double, _
                                ByRef MyI As ProjectInformation, ByRef IsSubmerged As Boolean, ByRef MyPermeabilityCheck As Integer, _
                                ByVal BetaWall As Double, ByRef AlphaSurface As Double, ByRef EQisVALID As Boolean, ByRef echo As String, ByRef tempSpace As String) As Double

        Dim tempWallFriction As Double, tempKaEQ As Double, isPervious As Boolean
        If FRisRAD = False Then
            FR = FR * Math.PI / 180.0#
        End If

        Select Case MyPermeabilityCheck
            Case -1 ' automatic check
                isPervious = SoilIsDynamicallyPerviousEC8(KxPerm, MyI)
            Case 1
                isPervious = True
            Case 0
                isPervious = False

        End Select

        tempWallFriction = 0.0#
        If UseWallFrictionB = True Then
            Select Case MyW.DFrictionType
                Case 0  ' automatic calculation 
                    tempWallFriction = 0.0#
                Case 1  ' FROM Fr
                    tempWallFriction = MyW.DFRP * FR / 100
                Case 2  ' from dfriction
                    tempWallFriction = MyW.DFR * (Math.PI / 180)

            End Select
        End If
        ' print text
        echo = echo & tempSpace
        If isPervious = True Then
            echo = echo & "*Layer treated as pervious. "
        Else
            echo = echo & "*Layer treated as impervious. "
        End If
        echo = echo & "Ka Mononobe-Okabe: Friction = " & Math.Round(FR * 180 / Math.PI, 5) & "deg, "
        echo = echo & " Alpha surface: " & Math.Round(AlphaSurface * 180 / Math.PI, 5) & "deg, "
        echo = echo & " Ax= " & Math.Round(ax, 5) & "g, Az= " & Math.Round(ay, 5) & " g. "

        If IsSubmerged = True Then
            echo = echo & ", assumed submerged (below water)"
        Else
            echo = echo & ", assumed dry (above water)"

        End If
        Try

            tempKaEQ = Mononobe_Kae(ax, ay, isPervious, IsSubmerged, GT, GD, GW, BetaWall, FR, tempWallFriction, AlphaSurface, True, True, EQisVALID)
        Catch ex As Exception
            EQisVALID = False
            tempKaEQ = 1.0#
        End Try

        If EQisVALID = False Then
            echo = echo & " KaEQ= 1, WARNING: EQUATION IS NOT VALID" & vbCrLf
        Else
            echo = echo & " KaEQ = " & Math.Round(tempKaEQ, 4) & vbCrLf

        End If

        Return tempKaEQ

    End Function

    ''' <summary>
    ''' Passive counterpart of Return_KaEQ. It calls Coulomb_KpEQ, or Lancellota_KpEQ when
    ''' UseLancellotaB is set, with the same radian, permeability and wall-friction handling, then
    ''' logs one line. EQisVALID is True unless the call throws, which gives 0. tempC receives the
    ''' warning a Kp function sets when its formula yields NaN, and it is appended after the value.
    ''' </summary>
    Public Function Return_KpEQ(ByVal FR As Double, ByRef FRisRAD As Boolean, ByRef KxPerm As Double, ByRef GT As Double, ByRef GD As Double, ByRef GW As Double, _
                                 ByRef MyW As Wall, ByVal UseWallFrictionB As Boolean, ByRef ax As Double, ByRef ay As Double, _
                                 ByRef MyI As ProjectInformation, ByRef IsSubmerged As Boolean, ByRef MyPermeabilityCheck As Integer, _
                                 ByVal BetaWall As Double, ByRef AlphaSurface As Double, ByRef EQisVALID As Boolean, ByRef UseLancellotaB As Boolean, _
                                  ByRef echo As String, ByRef tempSpace As String) As Double

        Dim tempWallFriction As Double, tempKp As Double, isPervious As Boolean
        Dim tempC As String
        If FRisRAD = False Then
            FR = FR * Math.PI / 180.0#
        End If
        Select Case MyPermeabilityCheck
            Case -1 ' automatic check
                isPervious = SoilIsDynamicallyPerviousEC8(KxPerm, MyI)
            Case 1
                isPervious = True
            Case 0
                isPervious = False

        End Select

        tempWallFriction = 0.0#
        If UseWallFrictionB = True Then
            Select Case MyW.DFrictionType
                Case 0  ' automatic calculation 
                    tempWallFriction = 0.0#
                Case 1  ' FROM Fr
                    tempWallFriction = MyW.DFRP * FR / 100
                Case 2  ' from dfriction
                    tempWallFriction = MyW.DFR * (Math.PI / 180)
            End Select
        End If

        Try
            If UseLancellotaB = False Then
                tempKp = Coulomb_KpEQ(FR, AlphaSurface, BetaWall, tempWallFriction, True, True, ax, ay, IsSubmerged, MyPermeabilityCheck, _
                                 KxPerm, GT, GD, GW, MyI, tempC)
            Else
                tempKp = Lancellota_KpEQ(FR, AlphaSurface, tempWallFriction, True, True, ax, ay, IsSubmerged, MyPermeabilityCheck, _
                                 KxPerm, GT, GD, GW, MyI, isPervious, tempC)
            End If
            EQisVALID = True
        Catch ex As Exception
            EQisVALID = False
            tempKp = 0.0#
        End Try

        ' print text
        echo = echo & tempSpace
        If isPervious = True Then
            echo = echo & "*Layer treated as pervious. "
        Else
            echo = echo & "*Layer treated as impervious. "
        End If
        If UseLancellotaB = False Then
            echo = echo & "Kp Mononobe-Okabe: Friction = " & Math.Round(FR * 180 / Math.PI, 5) & "deg, "
        Else
            echo = echo & "Kp Lancellotta: Friction = " & Math.Round(FR * 180 / Math.PI, 5) & "deg, "
        End If
        echo = echo & " Alpha surface: " & Math.Round(AlphaSurface * 180 / Math.PI, 5) & "deg, "
        echo = echo & " Ax= " & Math.Round(ax, 5) & "g, Az= " & Math.Round(ay, 5) & " g. "

        If IsSubmerged = True Then
            echo = echo & ", assumed submerged (below water)"
        Else
            echo = echo & ", assumed dry (above water)"

        End If

        If EQisVALID = False Then
            echo = echo & " KpEQ= 1, WARNING: EQUATION IS NOT VALID" & vbCrLf
        Else
            If tempC <> "" Then tempC = " " & tempC
            echo = echo & " KpEQ = " & Math.Round(tempKp, 4) & tempC & vbCrLf

        End If

        Return tempKp
    End Function

    ''' <summary>
    ''' Seismic passive coefficient with θ from ReturnThetaEQ. Awall enters as tempBetaR = π/2 -
    ''' Awall. The surface angle is held within ±friction and the wall friction at or below the soil
    ''' friction. A NaN result becomes 0.01, and tempECHO is set (not appended) to a warning. The
    ''' result is multiplied by (1 - Ay) and, with GetToHorizontal, by Cos(DFR1 - tempBetaR).
    ''' </summary>
    Public Function Coulomb_KpEQ(ByRef MyFR As Double, ByRef Asur As Double, ByRef Awall As Double, ByRef DFR As Double, _
                                   ByRef IsRad As Boolean, ByRef GetToHorizontal As Boolean, ByRef Ax As Double, ByRef Ay As Double, _
                                   ByRef IsSubmerged As Boolean, ByRef MyPermeabilityCheck As Integer, ByRef KxPerm As Double, _
                                   ByRef GT As Double, ByRef GD As Double, ByRef GW As Double, _
                                   MyI As ProjectInformation, ByRef tempECHO As String) As Double

        Dim tempKp As Double, tempBetaR As Double, tempThetaEQ As Double, tempD As Double

        Dim EQisValid As Boolean


        Dim MyFR1 As Double = MyFR
        Dim Asur1 As Double = Asur
        Dim DFR1 As Double = DFR
        Dim tempPermeability As Double = 0.0#

        EQisValid = True

        ' EQisValid here carries the pervious decision and is passed to ReturnThetaEQ as
        ' IsPervious.
        Select Case MyPermeabilityCheck
            Case -1  ' Automatic
                EQisValid = SoilIsDynamicallyPerviousEC8(KxPerm, MyI)
            Case 1
                EQisValid = True
            Case 0
                EQisValid = False
        End Select


        Try
            tempThetaEQ = ReturnThetaEQ(IsSubmerged, EQisValid, Ax, Ay, GT, GD, GW)

        Catch ex As Exception
            tempThetaEQ = 0.0#
        End Try

        tempBetaR = Math.PI / 2.0# - Awall

        If IsRad = False Then
            tempBetaR = Math.PI / 2.0# - Awall * Math.PI / 180.0#
            MyFR1 *= Math.PI / 180.0#
            Asur1 *= Math.PI / 180.0#
            DFR1 *= Math.PI / 180.0#
        End If

        If Asur1 < 0 Then
            Asur1 = Math.Max(Asur1, -MyFR1)
        Else
            Asur1 = Math.Min(Asur1, MyFR1)
        End If

        DFR1 = Math.Min(DFR1, MyFR1)       ' ASSUME WALL FRICTION CANNOT BE MORE THAN SOIL FRICTION

        ' Example: tempBetaR=0 (Awall=π/2 in radian mode) with no surface angle, wall friction or
        ' θ gives tempD = 1 - sin φ and Kp = cos²φ / (1 - sin φ)² = (1 + sin φ)/(1 - sin φ), which
        ' is 3 for φ=30°.
        tempD = 1.0# - Math.Sqrt(Math.Sin(MyFR1 + DFR1) * Math.Sin(MyFR1 + Asur1 - tempThetaEQ) / _
                                        (Math.Cos(DFR1 - tempBetaR + tempThetaEQ) * Math.Cos(Asur1 - tempBetaR)))

        tempKp = (Math.Cos(tempBetaR + MyFR1 - tempThetaEQ)) ^ 2 / _
            ((Math.Cos(tempBetaR)) ^ 2 * (Math.Cos(tempThetaEQ)) ^ 2 * Math.Cos(DFR1 - tempBetaR + tempThetaEQ) * tempD ^ 2)

        If Double.IsNaN(tempKp) = True Then
            tempKp = 0.01
            tempECHO = "* Seismic acceleration or other parameters result in a non-numeric value. Coulomb Kp equation may not be applicable"
        End If
        If Ay <> 0.0# Then tempKp *= (1.0# - Ay)
        If GetToHorizontal = True Then
            tempKp = tempKp * Math.Cos(-tempBetaR + DFR1)
        End If

        Coulomb_KpEQ = tempKp
    End Function

    ''' <summary>
    ''' Seismic passive coefficient of the Lancellotta form. θ comes from ReturnThetaEQ with the
    ''' IsPervious argument, and surface angle and wall friction are clamped as in Coulomb_KpEQ. An
    ''' exponential factor exp(myTemp1 × tan φ) is replaced by 1 if NaN, and the result is scaled by
    ''' √((1 - Ay)² + Ax²) × Cos(Asur1 - θ). A NaN coefficient becomes 0.01 with a warning set in
    ''' tempECHO.
    ''' </summary>
    Public Function Lancellota_KpEQ(ByRef MyFR As Double, ByRef Asur As Double, ByRef DFR As Double, _
                             ByRef IsRad As Boolean, ByRef GetToHorizontal As Boolean, ByRef Ax As Double, ByRef Ay As Double, _
                             ByRef IsSubmerged As Boolean, ByRef MyPermeabilityCheck As Integer, ByRef KxPerm As Double, ByRef GT As Double, ByRef GD As Double, ByRef GW As Double, _
                             MyI As ProjectInformation, ByRef IsPervious As Boolean, ByRef tempECHO As String) As Double

        Dim tempKp As Double, tempBetaR As Double
        Dim MyFR1 As Double = MyFR
        Dim Asur1 As Double = Asur
        Dim DFR1 As Double = DFR
        Dim tempThetaEQ As Double
        Dim myTemp1 As Double, myTemp2 As Double

        Try
            tempThetaEQ = ReturnThetaEQ(IsSubmerged, IsPervious, Ax, Ay, GT, GD, GW)


        Catch ex As Exception
            tempThetaEQ = 0.0#
        End Try


        If IsRad = False Then
            MyFR1 *= Math.PI / 180.0#
            Asur1 *= Math.PI / 180.0#
            DFR1 *= Math.PI / 180.0#
        End If

        If Asur1 < 0 Then
            Asur1 = Math.Max(Asur1, -MyFR1)
        Else
            Asur1 = Math.Min(Asur1, MyFR1)
        End If

        DFR1 = Math.Min(DFR1, MyFR1)      'ASSUME WALL FRICTION CANNOT BE MORE THAN SOIL FRICTION


        ' With no wall friction, surface angle or θ, myTemp1 is 0 and the coefficient reduces to
        ' (1 + sin φ)/(1 - sin φ), 3 for φ=30°, the same as Coulomb_KpEQ in that case.
        myTemp1 = Math.Asin(Math.Sin(DFR1) / Math.Sin(MyFR1)) + _
                                    Math.Asin(Math.Sin(Asur1 - tempThetaEQ) / Math.Sin(MyFR1)) + _
                                        (DFR1 + (Asur1 - tempThetaEQ) + (2.0# * tempThetaEQ))
        myTemp2 = Math.Exp(myTemp1 * Math.Tan(MyFR1))
        If Double.IsNaN(myTemp2) = True Then myTemp2 = 1.0#

        tempKp = (Math.Cos(DFR1) * _
                       (Math.Cos(DFR1) + Math.Sqrt(Math.Sin(MyFR1) ^ 2 - Math.Sin(DFR1) ^ 2)) / _
                      (Math.Cos(Asur1 - tempThetaEQ) - Math.Sqrt(Math.Sin(MyFR1) ^ 2 - Math.Sin(Asur1 - tempThetaEQ) ^ 2)) * myTemp2)

        If Double.IsNaN(tempKp) = True Then
            tempKp = 0.01
            tempECHO = "* Seismic acceleration or other parameters result in a non-numeric value. Lancellota Kp equation may not be applicable"
        End If
        tempKp *= Math.Sqrt((1.0# - Ay) ^ 2 + Ax ^ 2)
        tempKp *= Math.Cos(Asur1 - tempThetaEQ)


        ' tempBetaR is not assigned in this function and stays 0, so this divides by Cos(DFR1).
        If GetToHorizontal = False Then
            tempKp *= (1.0# / Math.Cos(-tempBetaR + DFR1))
        End If

        Lancellota_KpEQ = tempKp
    End Function
    ''' <summary>
    ''' Returns the seismic angle in radians: atan of Kh / (1 - Kv), scaled for submerged soil by
    ''' gammaTotal / (gammaTotal - gammaW) if impervious or gammaDry / (gammaTotal - gammaW) if
    ''' pervious. Example: Kh=0.15, Kv=0, submerged pervious with gammaDry=16, gammaTotal=20 and
    ''' gammaW=10 gives a tangent of 1.6 × 0.15 = 0.24.
    ''' </summary>
    Public Function ReturnThetaEQ(ByVal IsBelowWaterB As Boolean, ByRef IsPervious As Boolean, ByRef Kh As Double, ByRef Kv As Double, _
                           ByRef gammaTotal As Double, ByRef gammaDry As Double, ByRef gammaW As Double) As Double
        ' seismic inclination angle, Mononobe-Okabe formulation
        Dim tempTanVarPhi As Double
        If IsBelowWaterB = False Then
            tempTanVarPhi = Kh / (1 - Kv)
        Else
            If IsPervious = False Then
                ' impervious soils: bulk unit weight
                tempTanVarPhi = (gammaTotal) / (gammaTotal - gammaW) * (Kh / (1 - Kv))
            Else
                ' pervious soils: dry unit weight
                tempTanVarPhi = (gammaDry) / (gammaTotal - gammaW) * (Kh / (1 - Kv))

            End If
        End If

        ReturnThetaEQ = Math.Atan(tempTanVarPhi)

    End Function

End Module
