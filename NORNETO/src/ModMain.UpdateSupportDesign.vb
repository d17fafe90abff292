' Computes, for stage MyN, the ultimate and design capacities and the stress ratio of every
' support in MySP, and writes them into each support's per-stage arrays. Load and anchor factors
' are taken first from the concrete code, then overridden by the user or soil code when the stage
' uses one. Each active support is then handled by its Type: tiebacks and helical anchors
' (structural and geotechnical capacity, the smaller governs), struts and rakers (steel check),
' slabs (concrete axial-moment interaction plus shear) and plugs (zeros). Tieback and helical
' steps are written to tempECHO, and every per-stage array must already hold index MyN.
Imports System.Collections.Concurrent
Imports System.Math
Imports DEEPEX
Imports DevExpress.Utils.Serializing

Partial Module ModMain

    ''' <summary>
    ''' MySP is changed in place and tempECHO grows with the narrative text. MyN is the stage index
    ''' used for every per-stage array, and DSindex and i only name the Caver files for slab
    ''' supports.
    ''' </summary>
    Public Sub Update_SupportDesign(ByVal MyN As Integer, ByRef MySP() As Support, ByRef MyW As Wall, ByRef MyB As ModBorings.Boring, ByRef MyU As Integer, ByRef MySoils() As MODsoils.Soil, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef DS As DesignSection, ByRef DSindex As Integer, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean, ByRef tempECHO As String, ByRef MySpaceS As String)
        'This calculates the capacities of the support and the design forces
        Dim Caver As New MOD_Caver.CaverConcrete
        Dim MyUgen, MyUsubscript As String  'units for printing
        Dim i As Integer, j As Integer
        ' For an empty support array GetUpperBound gives -1, so the loop below does not run.
        Dim UB As Integer = MySP.GetUpperBound(0)
        Dim MyB1 As Integer 'fixed part boring
        Dim tempCap As Double, tempCap1 As Double  'tieback capacity & anchor safety factor used
        Dim UltG, UltS As Double  'fixed part geotech and structural capacity
        Dim mpp, mpp2, mpp3 As Double
        ' FS_GammaUser is set back to 1 for each support, and all geotechnical capacities are
        ' divided by it. It takes a code value only when a soil or user code is in force.
        Dim FS_GammaUser As Double = 1.0R
        Dim FS_GammaSoilCodeT As Double = 1.0R
        Dim FS_GammaSoilCode As Double = 1.0R
        Dim Fs_Gamma As Double

        ' UseFGammaSDOS is set only when a multiple-code or soil-code stage loads factors from
        ' tempUserCode. UseWallFS then lets tempF replace the strut, raker and slab structural
        ' factors.
        Dim UseFGammaSDOS As Boolean = False
        Dim UseWallFS As Boolean = False
        Dim FS_Live As Double = 1.6
        Dim FS_Dead As Double = 1.2

        ' FS_GEN_tie divides the ultimate geotechnical tieback capacity together with FS_SAND.
        ' Each tieback sets it again from its section, the stage override or the codes.
        Dim FS_GEN_tie As Double = 1.0  'FS geo for tiebacks , fixed part
        Dim FS_SAND As Double = 1.0R

        ' FS_STR and FS_GEO are declared at method level. Values set for one helical anchor in its
        ' branch therefore stay in force for the supports after it in the same call.
        Dim FS_STR As Double = 1.0R

        Dim FS_GEO As Double = 1.0R

        'Factors used from design codes

        FS_Live = MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex).FS_Live  '1.6 in french code, 1.5 for Eurocode - MOST UNFAVORABLE CASE
        ' These concrete-code load factors are used unless the stage block below replaces them
        ' with the user code's live and dead factors.
        FS_Dead = MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex).FS_Dead  '1.2 in french code, 1.35 for Eurocode

        Dim tempF As Double = 1.0
        Dim tempStr As String = ""
        Dim tempStrGEO As String = ""

        ' The first case S(0) of tempUserCode supplies the anchor factors for temporary (T) and
        ' permanent (P) supports. It also supplies the load factors, the wall factor and the skin
        ' factor.
        If DS.Stages(MyN).UseMultipleCodes Or DS.Stages(MyN).SoilCode_Use Then
            FS_GammaSoilCodeT = tempUserCode.S(0).F_ANCH_T
            FS_GammaSoilCode = tempUserCode.S(0).F_ANCH_P

            FS_Live = tempUserCode.S(0).F_LV
            FS_Dead = tempUserCode.S(0).F_LP

            UseFGammaSDOS = True
            UseWallFS = tempUserCode.S(0).UseWallFS
            tempF = tempUserCode.S(0).F_Wall
            FS_SAND = tempUserCode.S(0).F_Qskin
            ' A zero or negative wall factor is replaced by 1, because tempF later multiplies
            ' forces and divides capacities.
            If tempF <= 0 Then tempF = 1.0
        End If
        '---------------- Extra ultimate factors -------------------
        Try
            If DS.Stages(MyN).SoilCode_Use Then
                ' The structural factor comes from the pile resistance set, indexed by the pile
                ' combination of the stage's selected soil-code case.
                FS_STR = MOD_SoilCodes.SoilCodes(DS.Stages(MyN).SoilCode_Index).PileR(2).GammaB(MOD_SoilCodes.SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).RcombPiles) 'Assuming pile bearing structural ok for Gammab - PILE BEARING
                FS_GEO = MOD_SoilCodes.SoilCodes(DS.Stages(MyN).SoilCode_Index).PileR(2).GammaST(MOD_SoilCodes.SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).RcombPiles) 'Assuming pile bearing structural ok for Gammab - PILE BEARING
            End If
            ' This runs after the soil-code assignment, so when both flags are set the user code's
            ' factors win.
            If DS.Stages(MyN).UseMultipleCodes Then
                FS_STR = tempUserCode.PileR(2).GammaB(0) 'for multiple factored source code select most unfavorable
                FS_GEO = tempUserCode.PileR(2).GammaST(0) 'for multiple factored source code select most unfavorable
            End If
        Catch ex As Exception

        End Try
        '---------------- Extra ultimate factors -------------------

        For i = 0 To UB

            ' ReDim Preserve on a Nothing array just allocates it, sized like IsActive, so index
            ' MyN is valid. The same applies to CapGEOcalc and CapSTRcalc below.
            If MySP(i).uBottom Is Nothing Then ReDim Preserve MySP(i).uBottom(MySP(i).IsActive.GetUpperBound(0))
            MySP(i).uBottom(MyN) = 0.0
            ' A value of -1 marks a GEO or STR ratio that this stage has not computed. The
            ' combined StressCheck starts at 0.
            MySP(i).StressCheckGEO(MyN) = -1.0
            MySP(i).StressCheckSTR(MyN) = -1.0
            MySP(i).StressCheck(MyN) = 0.0

            If MySP(i).CapGEOcalc Is Nothing Then ReDim Preserve MySP(i).CapGEOcalc(MySP(i).IsActive.GetUpperBound(0))
            If MySP(i).CapSTRcalc Is Nothing Then ReDim Preserve MySP(i).CapSTRcalc(MySP(i).IsActive.GetUpperBound(0))
            ' A single space serves as the empty capacity text until a branch writes a formula.
            MySP(i).CapGEOcalc(MyN) = " "
            MySP(i).CapSTRcalc(MyN) = " "

            If MySP(i).IsActive(MyN) Then

                FS_GammaUser = 1.0
                tempStr = ""
                If UseFGammaSDOS Then

                    ' Temporary supports take the temporary anchor factor and permanent ones the
                    ' permanent factor. tempStr keeps the matching line for the echo.
                    If Not (MySP(i).IsPermanent) Then
                        FS_GammaUser = FS_GammaSoilCodeT
                        tempStr = "* Support is temporary, code specified factor M_Anch = " & Round(FS_GammaUser, 3)
                    Else
                        FS_GammaUser = FS_GammaSoilCode
                        tempStr = "* Support is permanent, code specified factor M_Anch = " & Round(FS_GammaUser, 3)
                    End If


                End If


                Select Case MySP(i).Type
                Case 0 'tieback

                    tempECHO = tempECHO & MySpaceS & "* Tieback capacity calculations for support " & i & " at El: " & Round(MySP(i).Z, 3) & MODprojectInfo.GeneralInfo.UnitL & ", Stage" & MyN & vbCrLf
                    ' Any exception in the tieback branch clears ResultsExist at the catch. Values
                    ' already written for this stage stay in the arrays.
                    Try
                        j = MySP(i).Index
                        MySP(i).ResultsExist(MyN) = True

                        UltS = Tiebacks(j).Afree * Tiebacks(j).Fy  'structural
                        ' Precedence of the geotechnical factor, with later steps winning: tieback
                        ' section, then the stage override, then the soil code (which may force
                        ' 1), then the user code (which may force 1).
                        FS_GEN_tie = Tiebacks(j).FSgeo
                        tempStrGEO = "* Geotechnical safety factor (tieback section form, tab B) FS_GeoTB = " & Round(FS_GEN_tie, 3)

                        If DS.Stages(MyN).Use_UserTiebackGEOFS Then
                            FS_GEN_tie = DS.Stages(MyN).FS_TiebackGEO
                            tempStrGEO = "* Geotechnical safety factor defined for each stage, from Design tab (tieback safety) FS_GeoTB = " & Round(FS_GEN_tie, 3)
                        End If
                        If DS.Stages(MyN).SoilCode_Use Then
                            ' FS_SAND is overwritten from the soil-code case. Because it is
                            ' method-level, the new value carries on to later supports.
                            FS_SAND = MOD_SoilCodes.SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).F_Qskin
                            tempStrGEO = "* Geotechnical safety factor from standard design approach set FS_GeoBond = " & Round(FS_SAND, 3)
                            If Not MOD_SoilCodes.SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).AllowFSgeoUSER Then
                                FS_GEN_tie = 1
                                tempStrGEO = "* Geotechnical safety factor from standard design approach set FS_GeoTB= " & Round(FS_GEN_tie, 3) & ", FS_GeoBond = " & Round(FS_SAND, 3)
                            End If
                        End If
                        If DS.Stages(MyN).UseMultipleCodes Then
                            If Not tempUserCode.S(0).AllowFSgeoUSER Then
                                FS_GEN_tie = 1
                            End If
                            tempStrGEO = "* Geotechnical safety factor defined from user design approach (or load combination) FS_GeoTB = " & Round(FS_GEN_tie, 3)
                        End If

                        ' The design and ultimate structural capacities come straight from the
                        ' tieback section. The stage override below may replace the design value.
                        MySP(i).PallSTR(MyN) = Tiebacks(j).Fall

                        MySP(i).PultSTR(MyN) = Tiebacks(j).Fmax

                        Try
                            ' The text shows Fall as a multiple of As x Fy. For example, Fall 600
                            ' and TiebackFmax at factor 1 of 1000 give "0.6x As x Fy = 600". The
                            ' inner Try stops a failure here from aborting the capacity
                            ' calculation.
                            MySP(i).CapSTRcalc(MyN) = "Pdes.str (tieback dialog) = " & Round(Tiebacks(MySP(i).Index).Fall / TiebackFmax(Tiebacks(MySP(i).Index), DS.ProjectInfo, 1.0), 3) & "x As x Fy = " & Round(MySP(i).PallSTR(MyN), 3) & " " & MODprojectInfo.GeneralInfo.UnitF
                        Catch ex As Exception

                        End Try


                        ' With a stage structural factor, PallSTR is recomputed by TiebackFmax
                        ' using that factor instead of the section's Fall.
                        If DS.Stages(MyN).Use_UserTiebackSTRFS Then
                            MySP(i).PallSTR(MyN) = TiebackFmax(Tiebacks(j), DS.ProjectInfo, DS.Stages(MyN).FS_TiebackSTR)
                            MySP(i).CapSTRcalc(MyN) = "Pdes.str = STR.des x As x Fy = " & Round(DS.Stages(MyN).FS_TiebackSTR, 3) & " x " & Round(Tiebacks(j).Afree, MODprojectInfo.GeneralInfo.RoundA + 2) & " x " & Round(Tiebacks(j).Fy, 3) & " = " & Round(MySP(i).PallSTR(MyN), 3) & " " & MODprojectInfo.GeneralInfo.UnitF
                        End If

                        ' The first branch handles a support anchored in ground from one wall
                        ' (WallIndexEnd = -1). The second handles one linking two different walls,
                        ' whose capacity is purely structural. Any other combination computes no
                        ' GEO values.
                        If MySP(i).WallIndex >= 0 And MySP(i).WallIndexEnd = -1 Then
                            tempECHO = tempECHO & MySpaceS & tempStr & vbCrLf
                            If Not MySP(i).IsHelicalAnchor Then 'Tieback
                                If Not Tiebacks(j).UserGeoCap Then
                                    tempECHO = tempECHO & MySpaceS & tempStrGEO & vbCrLf

                                    If MySP(i).WallIndex = 0 Then
                                        ' WallIndex 0 uses the left stage, water and wall.
                                        ' WallIndex 1 uses the right ones, and only when the right
                                        ' wall is in use; otherwise PultGEO keeps its earlier
                                        ' value.
                                        MySP(i).PultGEO(MyN) = Tieback_CAPG(MyN, MySP(i), DS.Stages(MyN), DS.Water(0), MyW, MyB, 25, MyU, MySoils, tempUserCode, DS, DS.UseSoilBonds, Tiebacks(MySP(i).Index), UseCustomLineMode, UseSlopeCodeB, MySP(i).CapGEOcalc(MyN)) / FS_GammaUser
                                    ElseIf MySP(i).WallIndex = 1 And DS.UseRightWall Then
                                        MySP(i).PultGEO(MyN) = Tieback_CAPG(MyN, MySP(i), DS.StagesR(MyN), DS.Water(1), DS.MyWall(1), MyB, 25, MyU, MySoils, tempUserCode, DS, DS.UseSoilBonds, Tiebacks(MySP(i).Index), UseCustomLineMode, UseSlopeCodeB, MySP(i).CapGEOcalc(MyN)) / FS_GammaUser
                                    End If
                                    tempECHO = tempECHO & MySpaceS & "*     Fixed part ultimate geotechnical capacity Pult.GEO = Pult/gamma anchor = Pult / " & Round(FS_GammaUser, 3) & " = " & Round(MySP(i).PultGEO(MyN), 3) & MODprojectInfo.GeneralInfo.UnitF & vbCrLf
                                    If FS_GammaUser <> 1 Then
                                        tempStr = "PultGeo = ULT / gamma_anchor = ULT / " & Round(FS_GammaUser, 3) & " = " & Round(MySP(i).PultGEO(MyN), 3)
                                        MySP(i).CapGEOcalc(MyN) = MySP(i).CapGEOcalc(MyN) & ", " & tempStr
                                    End If


                                    ' For example, PultGEO 900 with FS_GEN_tie 1.5 and FS_SAND 1.2
                                    ' gives PallGEO 900/1.8 = 500. With M_Anch 1.1, FS_GEO = 1.1 x
                                    ' 1.5 x 1.2 = 1.98.
                                    MySP(i).PallGEO(MyN) = MySP(i).PultGEO(MyN) / (FS_GEN_tie * FS_SAND)
                                    tempECHO = tempECHO & MySpaceS & "*     Fixed part design geotechnical capacity Pall.GEO = Pult.GEO/(FS_GeoUser x FS_GeoBond.Code)= " & Round(MySP(i).PultGEO(MyN), 3) & " / (" & Round(FS_GEN_tie, 3) & " x " & Round(FS_SAND, 3) & ") = " & Round(MySP(i).PallGEO(MyN)) & MODprojectInfo.GeneralInfo.UnitF & vbCrLf

                                    MySP(i).FS_GEO(MyN) = FS_GEN_tie * FS_GammaUser * FS_SAND
                                    tempECHO = tempECHO & MySpaceS & "*     Overall geotechnical safety factor FS_Geo = gamma_Anchor x FS_GeoUser x FS_GeoBond.Code = " & Round(FS_GammaUser, 3) & " x " & Round(FS_GEN_tie, 3) & " x " & Round(FS_SAND, 3) & ") = " & Round(MySP(i).FS_GEO(MyN), 3) & vbCrLf


                                    tempStr = "Pall.geo = Pult_GEO / FS_GeoUser x FS_GeoBond.Code = " & Round(MySP(i).PultGEO(MyN), 2) & "/(" & Round(FS_GEN_tie, 3) & " x " & Round(FS_SAND, 3) & ") = " & Round(MySP(i).PallGEO(MyN), 3) & " " & MODprojectInfo.GeneralInfo.UnitF
                                    MySP(i).CapGEOcalc(MyN) = MySP(i).CapGEOcalc(MyN) & ", " & tempStr
                                Else
                                    tempECHO = tempECHO & MySpaceS & "*     For this tieback the  geotechnical capacity is calculated from USER specified values (Tieback section form, Tab C. Advanced)." & vbCrLf
                                    ' User-given section capacities are only divided by the anchor
                                    ' factor, so the overall geotechnical factor equals that
                                    ' factor.
                                    MySP(i).PultGEO(MyN) = Tiebacks(j).FmaxGEO / FS_GammaUser
                                    MySP(i).PallGEO(MyN) = Tiebacks(j).FallGEO / FS_GammaUser
                                    MySP(i).CapGEOcalc(MyN) = " User defined Pall.geo = Tieback.Fall_geo / gamma_anchor = " & Round(Tiebacks(j).FallGEO, 3) & " / " & Round(FS_GammaUser, 3) & " = " & Round(MySP(i).PallGEO(MyN), 3) & " " & MODprojectInfo.GeneralInfo.UnitF
                                    MySP(i).FS_GEO(MyN) = FS_GammaUser

                                    tempECHO = tempECHO & MySpaceS & "*     Fixed part ultimate geotechnical capacity Pult.GEO = TiebackSection.Fult.Geo/ M_Anch = " & Round(Tiebacks(j).FmaxGEO, 3) & "/" & Round(FS_GammaUser, 3) & "= " & Round(MySP(i).PultGEO(MyN)) & MODprojectInfo.GeneralInfo.UnitF & vbCrLf
                                    tempECHO = tempECHO & MySpaceS & "*     Fixed part design geotechnical capacity Pall.GEO = TiebackSection.Fall.Geo/ M_Anch = " & Round(Tiebacks(j).FallGEO, 3) & "/" & Round(FS_GammaUser, 3) & "= " & Round(MySP(i).PallGEO(MyN)) & MODprojectInfo.GeneralInfo.UnitF & vbCrLf

                                    tempECHO = tempECHO & MySpaceS & "*     Overall geotechnical safety factor FS_Geo = M_Anch = " & Round(FS_GammaUser, 3) & vbCrLf

                                End If
                            Else 'helical anchor

                                tempECHO = tempECHO & MySpaceS & "*     This support is a helical anchor" & vbCrLf
                                ' The helical anchor's own FSgeo is used for both factors only
                                ' when the stage uses neither a soil code nor multiple codes.
                                ' Otherwise the pile-resistance factors set before the loop, or
                                ' left by an earlier helical anchor, apply.
                                If Not DS.Stages(MyN).SoilCode_Use And Not DS.Stages(MyN).UseMultipleCodes Then
                                    FS_GEO = HelicalAnchors(j).MyTB.FSgeo
                                    FS_STR = HelicalAnchors(j).MyTB.FSgeo  'for helical anchors - FSgeotb is used
                                    tempECHO = tempECHO & MySpaceS & "*     Safety factors for helical anchor: FS_Shaft = " & Round(FS_GEO, 3) & ", FS_bearing= " & Round(FS_STR, 3) & vbCrLf
                                    If DS.Stages(MyN).Use_UserTiebackGEOFS Then
                                        FS_GEN_tie = DS.Stages(MyN).FS_TiebackGEO
                                    End If
                                Else
                                    tempECHO = tempECHO & MySpaceS & "*     Safety factors for helical anchor from Design approach: FS_Shaft = " & Round(FS_GEO, 3) & ", FS_bearing= " & Round(FS_STR, 3) & vbCrLf

                                End If

                                'structural safety
                                MySP(i).PultSTR(MyN) = HelicalAnchors(j).Qshaft
                                ' The design structural value is the smaller of the two products.
                                ' For example, Qshaft 100, QuT 150 and AllSTR 0.6 give Min(60, 150
                                ' x 0.6 x 0.5 / 0.6 = 75) = 60.
                                MySP(i).PallSTR(MyN) = Min(HelicalAnchors(j).Qshaft * HelicalAnchors(j).MyTB.AllSTR, HelicalAnchors(j).QuT * HelicalAnchors(j).MyTB.AllSTR * 0.5 / 0.6)

                                If Not HelicalAnchors(j).MyTB.UserGeoCap Then
                                    If MySP(i).WallIndex = 0 Then
                                        ' The call receives PallGEO(MyN) together with FS_STR and
                                        ' FS_GEO and returns the ultimate geotechnical capacity.
                                        ' The right-wall call passes the right stage first and the
                                        ' left stage second.
                                        MySP(i).PultGEO(MyN) = HelicalAnchors(0).Helical_GEOCAP(MyN, DS.Stages(MyN), DS.Stages(MyN), HelicalAnchors(MySP(i).Index), MyW, HelicalAnchors(MySP(i).Index).MyTB, MySP(i), MyB, DS.Water(0), MyU, MySoils, tempUserCode, DS, FS_STR, FS_GEO, MySP(i).PallGEO(MyN), UseCustomLineMode, UseSlopeCodeB)
                                    ElseIf MySP(i).WallIndex = 1 And DS.UseRightWall Then
                                        MySP(i).PultGEO(MyN) = HelicalAnchors(0).Helical_GEOCAP(MyN, DS.StagesR(MyN), DS.Stages(MyN), HelicalAnchors(MySP(i).Index), DS.MyWall(1), HelicalAnchors(MySP(i).Index).MyTB, MySP(i), MyB, DS.Water(1), MyU, MySoils, tempUserCode, DS, FS_STR, FS_GEO, MySP(i).PallGEO(MyN), UseCustomLineMode, UseSlopeCodeB)
                                    End If
                                    ' FS_GEO is the ratio of ultimate to design capacity, for
                                    ' example 800/400 = 2. A non-positive design value falls back
                                    ' to FS_STR, which avoids dividing by zero.
                                    If MySP(i).PallGEO(MyN) > 0 Then
                                        MySP(i).FS_GEO(MyN) = MySP(i).PultGEO(MyN) / MySP(i).PallGEO(MyN)
                                    Else
                                        MySP(i).FS_GEO(MyN) = FS_STR
                                    End If
                                Else
                                    MySP(i).PultGEO(MyN) = HelicalAnchors(j).MyTB.FmaxGEO / FS_GammaUser
                                    MySP(i).PallGEO(MyN) = HelicalAnchors(j).MyTB.FallGEO / FS_GammaUser
                                    MySP(i).FS_GEO(MyN) = FS_GammaUser

                                End If
                            End If
                            ' The weaker mode governs. For example, PallSTR 600 and PallGEO 500
                            ' give Pall 500, and Pult is taken the same way.
                            MySP(i).Pall(MyN) = Min(MySP(i).PallSTR(MyN), MySP(i).PallGEO(MyN))
                            MySP(i).Pult(MyN) = Min(MySP(i).PultSTR(MyN), MySP(i).PultGEO(MyN))

                            ' This is called only after Pall and Pult are final, so the checks see
                            ' the governing capacities.
                            Perform_SupportStressChecks(MySP(i), MyN, True, True)
                        ElseIf MySP(i).WallIndex >= 0 And MySP(i).WallIndexEnd >= 0 And MySP(i).WallIndexEnd <> MySP(i).WallIndex Then
                            MySP(i).PallGEO(MyN) = MySP(i).PallSTR(MyN)
                            MySP(i).PultGEO(MyN) = MySP(i).PultSTR(MyN)
                            MySP(i).Pall(MyN) = Min(MySP(i).PallSTR(MyN), MySP(i).PallGEO(MyN))
                            MySP(i).Pult(MyN) = Min(MySP(i).PultSTR(MyN), MySP(i).PultGEO(MyN))
                            ' Double division does not throw, so a zero Pall gives an infinite
                            ' ratio here rather than reaching the catch.
                            MySP(i).StressCheck(MyN) = Abs(Round(MySP(i).Fx(MyN) / MySP(i).Pall(MyN), 3))
                            Perform_SupportStressChecks(MySP(i), MyN, True, True)
                        End If
                        ' Tiebacks and helical anchors carry no bending moment.
                        MySP(i).M(MyN) = 0.0
                    Catch ex As Exception
                        MySP(i).ResultsExist(MyN) = False
                    End Try
                Case 1 'strut

                    ' Structural factor precedence for struts: 1, then the stage wall factor, then
                    ' the user-code wall factor when UseWallFS is set.
                    Dim FS_STRstrut As Double = 1.0
                    If DS.Stages(MyN).UseWallFS Then FS_STRstrut = DS.Stages(MyN).FS_STR_Wall
                    If UseWallFS Then FS_STRstrut = tempF
                    Dim MyBeamCheck As MOD_SteelBeams.Beam_Check
                    Dim MyAxis As BeamLoad
                    Dim strEcho As String
                    MyBeamCheck.IncludeWeight = True
                    Try
                        ' The first check uses the ultimate steel code, and its Pa, MaX and MaY
                        ' are kept as the ultimate capacities.
                        Check_Steel_Strut(MyN, MyBeamCheck, MyAxis, MySP(i), Struts, SteelCodes(DS.MySupportSteelCodeULT), True, True, strEcho, MyU, i, DS.ProjectInfo, False)
                        MySP(i).ResultsExist(MyN) = True
                        MySP(i).Pult(MyN) = MyBeamCheck.Pa
                        MySP(i).PultSTR(MyN) = MyBeamCheck.Pa
                        MySP(i).MxULT(MyN) = MyBeamCheck.MaX
                        MySP(i).MyULT(MyN) = MyBeamCheck.MaY
                        ' With a separate allowable code, a second check overwrites MyBeamCheck
                        ' with allowable values and FS_ULT is 1. Otherwise the ultimate results
                        ' are divided by the factor, and the ratio is scaled up by it. For
                        ' example, Pa 1000 with factor 1.5 gives 666.7, and a ratio of 0.4 becomes
                        ' 0.6.
                        If DS.MySupportSteelCodeULT <> DS.MySupportSteelCodeALL Then  'ultimate capacity for code 1 and Max Strut Moment ult / FSmax

                            Check_Steel_Strut(MyN, MyBeamCheck, MyAxis, MySP(i), Struts, SteelCodes(DS.MySupportSteelCodeALL), True, True, strEcho, MyU, i, DS.ProjectInfo, True)
                            MySP(i).ResultsExist(MyN) = True
                            MySP(i).FS_ULT(MyN) = 1.0
                        Else
                            MySP(i).FS_ULT(MyN) = FS_STRstrut
                            MyBeamCheck.MaX = MyBeamCheck.MaX / FS_STRstrut
                            MyBeamCheck.MaY = MyBeamCheck.MaY / FS_STRstrut
                            MyBeamCheck.Pa = MyBeamCheck.Pa / FS_STRstrut  'compare with specified moments
                            MyBeamCheck.StressCheck *= FS_STRstrut
                            MySP(i).ResultsExist(MyN) = True
                        End If

                        ' The stored moment is the larger total (live plus dead part) about either
                        ' axis.
                        MySP(i).M(MyN) = Max(MyAxis.Mx + MyAxis.MxDL, MyAxis.My + MyAxis.MyDL)  'axial moment
                        MySP(i).MxALL(MyN) = MyBeamCheck.MaX  'Allowable moments
                        MySP(i).MyALL(MyN) = MyBeamCheck.MaY  'Allowable moments
                        MySP(i).Pall(MyN) = MyBeamCheck.Pa  'Allowable Force
                        MySP(i).PallSTR(MyN) = MyBeamCheck.Pa  'Allowable Force
                        MySP(i).StressCheck(MyN) = Round(MyBeamCheck.StressCheck, 3)  'stress check
                        MySP(i).StressCheckSTR(MyN) = MySP(i).StressCheck(MyN)  'stress check
                        ' Struts have no pullout, so their GEO capacities are zero.
                        MySP(i).PallGEO(MyN) = 0.0  'no pullout for strut
                        MySP(i).PultGEO(MyN) = 0.0  'no pullout for strut
                    Catch ex As Exception
                    End Try

                Case 2 'Raker

                    Dim FS_STRraker As Double = 1.0
                    If DS.Stages(MyN).UseWallFS Then FS_STRraker = DS.Stages(MyN).FS_STR_Wall
                    If UseWallFS Then FS_STRraker = tempF
                    ' A pile raker gets no capacity; only the resets at the top of the loop apply
                    ' to it this stage.
                    If MySP(i).IsPile Then
                        'for now do nothing
                    Else
                        Dim MyBeamCheck As MOD_SteelBeams.Beam_Check
                        Dim MyAxis As BeamLoad
                        Dim strEcho As String
                        MyBeamCheck.IncludeWeight = True
                        ' The raker angle is passed to the beam check; otherwise this path matches
                        ' the strut path.
                        MyBeamCheck.AnA = MySP(i).Angle
                        Try
                            Check_Steel_Strut(MyN, MyBeamCheck, MyAxis, MySP(i), Struts, SteelCodes(DS.MySupportSteelCodeULT), True, True, strEcho, MyU, i, DS.ProjectInfo, False)
                            MySP(i).ResultsExist(MyN) = True
                            MySP(i).Pult(MyN) = MyBeamCheck.Pa
                            MySP(i).PultSTR(MyN) = MyBeamCheck.Pa
                            MySP(i).MxULT(MyN) = MyBeamCheck.MaX
                            MySP(i).MyULT(MyN) = MyBeamCheck.MaY

                            If DS.MySupportSteelCodeULT <> DS.MySupportSteelCodeALL Then  'ultimate capacity for code 1 and Max Strut Moment ult / FSmax
                                Check_Steel_Strut(MyN, MyBeamCheck, MyAxis, MySP(i), Struts, SteelCodes(DS.MySupportSteelCodeALL), True, True, strEcho, MyU, i, DS.ProjectInfo, True)
                                MySP(i).ResultsExist(MyN) = True
                                MySP(i).FS_ULT(MyN) = 1.0
                            Else
                                MySP(i).FS_ULT(MyN) = FS_STRraker
                                MyBeamCheck.MaX = MyBeamCheck.MaX / FS_STRraker
                                MyBeamCheck.MaY = MyBeamCheck.MaY / FS_STRraker
                                MyBeamCheck.Pa = MyBeamCheck.Pa / FS_STRraker  'compare with specified moments
                                MyBeamCheck.StressCheck *= FS_STRraker
                                MySP(i).ResultsExist(MyN) = True
                            End If
                            MySP(i).M(MyN) = Max(MyAxis.Mx + MyAxis.MxDL, MyAxis.My + MyAxis.MyDL)
                            MySP(i).MxALL(MyN) = MyBeamCheck.MaX
                            MySP(i).MyALL(MyN) = MyBeamCheck.MaY
                            MySP(i).Pall(MyN) = MyBeamCheck.Pa
                            MySP(i).PallSTR(MyN) = MyBeamCheck.Pa
                            MySP(i).StressCheck(MyN) = Round(MyBeamCheck.StressCheck, 3)
                            MySP(i).StressCheckSTR(MyN) = MySP(i).StressCheck(MyN)
                        Catch ex As Exception
                        End Try
                    End If
                Case 3 'Slab

                    j = MySP(i).Index
                    MySP(i).ResultsExist(MyN) = True

                    ' The slab records its bottom displacement value for this stage before any
                    ' capacity is computed.
                    MySP(i).uBottom(MyN) = Slab_CalculateUbottom(MyN, MySP(i), DS)

                    Dim FS_STRslab As Double = 1.0
                    If DS.Stages(MyN).UseWallFS Then FS_STRslab = DS.Stages(MyN).FS_STR_Wall
                    If UseWallFS Then FS_STRslab = tempF
                    ' The slab structural factor uses the same precedence as for struts and is
                    ' stored as FS_ULT.
                    MySP(i).FS_ULT(MyN) = FS_STRslab

                    ' Fs_Gamma divides every axial capacity from Pu_RectSlab below.
                    Fs_Gamma = Slabs(j).Bf / DS.ProjectInfo.ConvLD
                    ' This must run before the capacity steps, which read this stage's factored
                    ' moments and shears (MC, ML, MR, VL, VR).
                    SlabSupportFactoredMomentsShears(MySP(i), MyN, Slabs(MySP(i).Index), FS_Live, FS_Dead, DS.ProjectInfo)

                    Dim MyUC As Double
                    If Slabs(j).IsRect Then
                        If Not (ConcreteCodes(DS.ConcCodeIndex).UseCaver) Then
                            ' The axial force enters with reversed sign and scaled by the slab
                            ' factor. The last flag selects the MyUC capacity or the top capacity
                            ' mpp2 stored as MxULTtop.
                            MyUC = Mu_RectConc(Slabs(j), -MySP(i).Fx(MyN) * FS_STRslab, True, MyU)
                            mpp2 = Mu_RectConc(Slabs(j), -MySP(i).Fx(MyN) * FS_STRslab, False, MyU)
                            MySP(i).MxULTtop(MyN) = mpp2
                            '1. Find support section moment capacities PuL, PuR
                            UltS = Pu_RectSlab(Slabs(j), MySP(i).MCFactored(MyN), MySP(i).Fx(MyN) * FS_STRslab, MyUC, MyU) / Fs_Gamma
                            If MySP(i).MLfactored(MyN) <> 0 Then
                                UltG = Pu_RectSlab(Slabs(j), MySP(i).MLfactored(MyN), MySP(i).Fx(MyN) * FS_STRslab, MyUC, MyU) / Fs_Gamma
                            Else
                                UltG = UltS
                            End If

                            If MySP(i).MLfactored(MyN) <> MySP(i).MRfactored(MyN) Then
                                mpp3 = Pu_RectSlab(Slabs(j), MySP(i).MRfactored(MyN), MySP(i).Fx(MyN) * FS_STRslab, MyUC, MyU) / Fs_Gamma
                            Else
                                mpp3 = UltG
                            End If
                            MySP(i).PultSTR(MyN) = Min(UltG, mpp3)
                            '3. Find shear capacities of each section

                            Dim VuconcL As Double = Vconc_Cap_Slab(Slabs(j), MySP(i).VLfactored(MyN), DS.ProjectInfo)
                            Dim VuconcR As Double = Vconc_Cap_Slab(Slabs(j), MySP(i).VRfactored(MyN), DS.ProjectInfo)
                            MySP(i).VultL(MyN) = VuconcL  'set shear capacity
                            MySP(i).VultR(MyN) = VuconcR
                        Else  'use Caver for the slab section
                            ' Caver input files go to the parent directory's cavr temp folder, or
                            ' to the Caver temp directory when that option is set. DSindex 2,
                            ' support 3 and stage 1 give the name "2S3N1".
                            Dim MYPath As String = ParentDirectory
                            MYPath &= "cavr\tempfiles\"
                            If WriteTemporaryFilesInMyDocuments Then MYPath = MOD_Caver.CaverTempFilesDirectory
                            Dim myFileName As String = DSindex & "S" & i & "N" & MyN
                            Caver.GenerateFiles_SlabSupportOneStage(DS, i, Concrete, RebarSteel, ConcreteCodes(DS.ConcCodeIndex), MYPath, DSindex, myFileName, MyN, True, FS_STRslab)
                            ' Exit Select skips the rest of the slab steps. StressCheck takes
                            ' whatever StressCheckSTR holds after the files are generated.
                            MySP(i).StressCheck(MyN) = MySP(i).StressCheckSTR(MyN) 'no need to continue....
                            Exit Select
                        End If
                    End If
                    '2. Find moment capacity at support section for negative moments
                    MySP(i).MxULT(MyN) = MyUC
                    ' Design values are the ultimate ones divided by the slab factor. For example,
                    ' MyUC 300 with factor 1.5 gives MxALL 200.
                    MySP(i).MxALL(MyN) = MyUC / FS_STRslab
                    MySP(i).PallSTR(MyN) = MySP(i).PultSTR(MyN) / FS_STRslab
                    MySP(i).Pult(MyN) = MySP(i).PultSTR(MyN)
                    MySP(i).Pall(MyN) = MySP(i).PallSTR(MyN)

                    Dim mpp1 As Double
                    mpp1 = MySP(i).MCFactored(MyN)  'bending moment transfer - axial force is negative, moment conservatively applied to the whole unit (approximate=?)
                    ' The branches pair the sign of Fx with the sign of PultSTR. Same signs use
                    ' the direct ratio, and opposite signs add the magnitudes of Pult and Fx
                    ' before dividing.
                    If MySP(i).Fx(MyN) >= 0.0 Then
                        If MySP(i).PultSTR(MyN) >= 0.0 Then  'moment from retained soil most unfavorably applied to the positive moment section as well
                            Try
                                MySP(i).StressCheck(MyN) = Sqrt((MySP(i).Fx(MyN) * FS_STRslab / MySP(i).Pult(MyN)) ^ 2 + (mpp1 / MyUC) ^ 2)
                            Catch ex As Exception
                                MySP(i).StressCheck(MyN) = 100000.0
                            End Try
                        Else 'tension pullout capacity is negative and axial tension force is negative - shift the negative axial load to the origin (a,b)=(-Pull,0): for the Fx>0 the slope is (0-b)/(-Pull-axis)
                            Try
                                MySP(i).StressCheck(MyN) = Sqrt(((Abs(MySP(i).Pult(MyN)) + Abs(MySP(i).Fx(MyN))) * FS_STRslab / MySP(i).Pult(MyN)) ^ 2 + (mpp1 / MyUC) ^ 2)
                            Catch ex As Exception
                                MySP(i).StressCheck(MyN) = 100000.0
                            End Try
                        End If
                    Else
                        If MySP(i).PultSTR(MyN) < 0.0 Then
                            Try
                                MySP(i).StressCheck(MyN) = Sqrt((MySP(i).Fx(MyN) * FS_STRslab / MySP(i).Pult(MyN)) ^ 2 + (mpp1 / MyUC) ^ 2)
                            Catch ex As Exception
                                MySP(i).StressCheck(MyN) = 100000.0
                            End Try
                        Else 'tension pullout capacity is negative and axial tension force is negative - shift the negative axial load to the origin (a,b)=(-Pull,0): for the Fx>0 the slope is (0-b)/(-Pull-axis)
                            Try
                                MySP(i).StressCheck(MyN) = Sqrt(((Abs(MySP(i).Pult(MyN)) + Abs(MySP(i).Fx(MyN))) * FS_STRslab / MySP(i).Pult(MyN)) ^ 2 + (mpp1 / MyUC) ^ 2)
                            Catch ex As Exception
                                MySP(i).StressCheck(MyN) = 100000.0
                            End Try
                        End If
                    End If
                    Try
                        ' This runs for every slab after the branches above, so the ratio that
                        ' reaches the shear step is the direct form. For example, Fx 200, factor
                        ' 1, Pult 1000, moment 30 and MyUC 100 give sqrt(0.04 + 0.09) = 0.36.
                        MySP(i).StressCheck(MyN) = Sqrt((MySP(i).Fx(MyN) * FS_STRslab / MySP(i).Pult(MyN)) ^ 2 + (mpp1 / MyUC) ^ 2)
                    Catch ex As Exception
                        MySP(i).StressCheck(MyN) = 100000.0
                    End Try
                    'check shear stress and add to default stress ratio
                    Dim tmpD As Double
                    Try
                        ' The left shear ratio becomes 100 if the division throws.
                        tmpD = Abs(MySP(i).VLfactored(MyN) / MySP(i).VultL(MyN))
                    Catch ex As Exception
                        tmpD = 100.0
                    End Try
                    Dim tmpD1 As Double = tmpD
                    ' The right end is checked only when its factored shear differs; otherwise the
                    ' left ratio stands for both ends.
                    If MySP(i).VLfactored(MyN) <> MySP(i).VRfactored(MyN) Then
                        Try
                            tmpD1 = Abs(MySP(i).VRfactored(MyN) / MySP(i).VultR(MyN))
                        Catch ex As Exception
                            tmpD1 = 100.0
                        End Try
                    End If
                    tmpD = Max(tmpD, tmpD1)
                    ' The governing ratio is the larger of shear and interaction. For example,
                    ' 0.36 against a shear ratio of 0.5 gives 0.5, which is also stored as the
                    ' structural ratio.
                    MySP(i).StressCheck(MyN) = Max(tmpD, MySP(i).StressCheck(MyN))
                    MySP(i).StressCheckSTR(MyN) = MySP(i).StressCheck(MyN)
                ' Plug supports report results with every capacity, moment and ratio at zero.
                Case 4 'soil plug - vertical and inclined (soil only)
                    MySP(i).ResultsExist(MyN) = True
                    MySP(i).PultGEO(MyN) = 0.0
                    MySP(i).PallGEO(MyN) = 0.0
                    MySP(i).PallSTR(MyN) = 0.0
                    MySP(i).PultSTR(MyN) = 0.0
                    MySP(i).StressCheck(MyN) = 0.0
                    MySP(i).M(MyN) = 0.0  'axial moment

                Case 5 'plug - no soil
                    MySP(i).ResultsExist(MyN) = True
                    MySP(i).PultGEO(MyN) = 0.0
                    MySP(i).PallGEO(MyN) = 0.0
                    MySP(i).PallSTR(MyN) = 0.0
                    MySP(i).PultSTR(MyN) = 0.0
                    MySP(i).StressCheck(MyN) = 0.0
                    MySP(i).M(MyN) = 0.0  'axial moment

                End Select
            Else  'support not active - set capacities to zero
                ' Inactive supports get zero capacities, moments and ratio. ResultsExist, FS_GEO
                ' and FS_ULT are not touched here.
                MySP(i).Pall(MyN) = 0.0
                MySP(i).Pult(MyN) = 0.0
                MySP(i).PultGEO(MyN) = 0.0
                MySP(i).PallGEO(MyN) = 0.0
                MySP(i).PallSTR(MyN) = 0.0
                MySP(i).PultSTR(MyN) = 0.0
                MySP(i).StressCheck(MyN) = 0.0
                MySP(i).M(MyN) = 0.0  'axial moment
                MySP(i).MxALL(MyN) = 0.0
                MySP(i).MxULT(MyN) = 0.0
                MySP(i).MyALL(MyN) = 0.0
                MySP(i).MyULT(MyN) = 0.0
            End If

        Next


    End Sub

End Module
