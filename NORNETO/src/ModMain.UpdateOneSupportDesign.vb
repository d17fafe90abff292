' Computes the capacities and stress ratios of one support, MySP(iSP), for one stage MyN, and
' writes them into that support's per-stage arrays. It first takes partial factors from the
' stage's selected soil code or from tempUserCode, and sets sentinel values in the result arrays.
' It then branches on the support type. Tiebacks and helical anchors get a structural and a
' geotechnical capacity, and the smaller governs. Struts and wales are checked as steel members
' under one or two steel codes. Rectangular slabs get concrete moment, axial and shear capacities,
' or CAVER files are written for them. An inactive support has its results zeroed.
Imports NORNETO.ModMain
Imports NORNETO.MODsoils
Imports NORNETO.MOD_SteelCodes
Imports NORNETO.MOD_Materials
Imports NORNETO.MODmatFunctions
Imports NORNETO.MODsteelDesign
Imports NORNETO.MODprojectInfo
Imports NORNETO.MOD_Concrete
Imports NORNETO.MOD_Struts
Imports NORNETO.MOD_Tiebacks
Imports NORNETO.MOD_Loads
Imports NORNETO.MOD_Slabs
Imports NORNETO.MOD_SteelBeams
Imports NORNETO.MODsoils_Korff
Imports NORNETO.MODwater
Imports NORNETO.MOD_WalkingBeam
Imports NORNETO.MOD_Helical
Imports NORNETO.MODapp_units
Imports NORNETO.MODcalcSupport
Imports NORNETO.MOD_Strands
Imports System.IO

Partial Module ModMain
#Region "Types and Subs"

#End Region
#Region "Variables"
#End Region
#Region "Support subs and functions"
    ''' <summary>
    ''' Results are written in place at index MyN of the arrays of MySP(iSP), so MyN must lie within
    ''' those arrays. The tables Tiebacks, HelicalAnchors, Slabs, Struts, SoilCodes, SteelCodes and
    ''' ConcreteCodes are read by the support's Index and by the stage's code indices. In the CAVER
    ''' slab path the method returns early, before the slab results are filled in.
    ''' </summary>
    Public Sub Update_SupportDesign(ByVal MyN As Integer, ByRef MySP() As Support, ByRef MyW As Wall, ByRef MyB As ModBorings.Boring, _
                                    ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, _
                                    ByRef DSindex As Integer, ByRef UseCustomLineMode As Boolean, ByRef iSP As Integer, ByRef UseSlopeCodeB As Boolean)
        ' Created for every call but used only in the CAVER branch of the slab case.
        Dim myCalcStressAshCAVER As New CaverConcrete
        Dim WDirF As String, WBFile As String, WBFileSP As String


        ' Defaults that stay in force when the stage uses neither a soil code nor multiple codes.
        ' FactorC is reset per support further down.
        Dim FactorC As Double = 1.0
        Dim FactorSTR As Double = 1.0
        Dim FactorGeo As Double = 1.0
        Dim useMultipleCodes As Boolean = False
        Dim Y1 As Double = 1.6
        Dim Y2 As Double = 1.2
        Dim YWall As Double = 1.0
        ' These two soil factors are passed to the helical GEO capacity routine. They stay at 1.0
        ' unless a code or the helical anchor supplies them.
        Dim Q_ult_KORFF_soil As Double = 1.0
        Dim F_Qskin As Double = 1.0
        Dim FQ_GEOTEC_soil As Double = 1.0
        ' Without the code branch below this stays False, so YWall never replaces the stage's wall
        ' factor.
        Dim UseFSsoil As Boolean
        ' Every code-driven factor is read from case 0 of tempUserCode, whichever of the two flags
        ' is set.
        If DS.Stages(MyN).UseMultipleCodes Or DS.Stages(MyN).SoilCode_Use Then
            FactorSTR = tempUserCode.S(0).F_ANCH_T
            FactorGeo = tempUserCode.S(0).F_ANCH_P
            Y1 = tempUserCode.S(0).F_LV
            Y2 = tempUserCode.S(0).F_LP
            useMultipleCodes = True
            UseFSsoil = tempUserCode.S(0).UseWallFS
            YWall = tempUserCode.S(0).F_Wall
            F_Qskin = tempUserCode.S(0).F_Qskin
            ' A zero or negative wall factor would later be used as a divisor (OverburdenFS), so
            ' it falls back to 1.0.
            If YWall <= 0 Then YWall = 1.0
        End If
        ' Any indexing failure in these lookups is swallowed. The two factors then keep whatever
        ' value they had reached, at first 1.0.
        Try
            If DS.Stages(MyN).SoilCode_Use Then
                ' The pile resistance factors come from entry 2 of PileR. They are indexed by the
                ' RcombPiles value of the stage's chosen soil code case.
                FQ_GEOTEC_soil = SoilCodes(DS.Stages(MyN).SoilCode_Index).PileR(2).GammaB(SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).RcombPiles)
                Q_ult_KORFF_soil = SoilCodes(DS.Stages(MyN).SoilCode_Index).PileR(2).GammaST(SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).RcombPiles)
            End If
            ' This runs after the soil-code lookup, so when both flags are set the user code's
            ' factors win.
            If DS.Stages(MyN).UseMultipleCodes Then
                FQ_GEOTEC_soil = tempUserCode.PileR(2).GammaB(0)
                Q_ult_KORFF_soil = tempUserCode.PileR(2).GammaST(0)
            End If
        Catch ex As Exception

        End Try


        Dim i As Integer = iSP
        MySP(i).StressCheckGEO(MyN) = -1 ' set so if calcs below are not done to get a value, it will be out of range and be noticable, and user will know...
        MySP(i).StressCheckSTR(MyN) = -1 ' set so if calcs below are not done to get a value, it will be out of range and be noticable, and user will know...
        MySP(i).StressCheck(MyN) = 0
        ' Results arrays loaded as Nothing are created with the same upper bound as IsActive, so
        ' that index MyN can be written below. ReDim Preserve on Nothing simply allocates the
        ' array.
        If MySP(i).uBottom Is Nothing Then
            ReDim Preserve MySP(i).uBottom(MySP(i).IsActive.GetUpperBound(0))
        End If
        If MySP(i).CapGEOcalc Is Nothing Then
            ReDim Preserve MySP(i).CapGEOcalc(MySP(i).IsActive.GetUpperBound(0))
        End If
        If MySP(i).CapSTRcalc Is Nothing Then
            ReDim Preserve MySP(i).CapSTRcalc(MySP(i).IsActive.GetUpperBound(0))
        End If
        ' A single space marks "no calculation text" for this stage until a branch writes a
        ' description.
        MySP(i).CapGEOcalc(MyN) = " "
        MySP(i).CapSTRcalc(MyN) = " "
        If MySP(i).IsActive(MyN) Then 'if support is present
            MySP(i).uBottom(MyN) = 0.0
            FactorC = 1.0
            ' With codes in use, a temporary support divides by the code's F_ANCH_T and a
            ' permanent one by F_ANCH_P. Otherwise FactorC stays 1.0 and the divisions below
            ' change nothing.
            If useMultipleCodes Then
                If Not MySP(i).IsPermanent Then
                    FactorC = FactorSTR
                Else
                    FactorC = FactorGeo
                End If
            End If


            Select Case MySP(i).Type
                Case SupportType.Tieback
                    Try
                        ' j indexes both Tiebacks and HelicalAnchors, depending on
                        ' IsHelicalAnchor. ResultsExist is set first and set back to False by the
                        ' Catch if any step throws.
                        Dim j As Integer = MySP(i).Index
                        MySP(i).ResultsExist(MyN) = True
                        Dim Ta As Double = Tiebacks(j).Afree * Tiebacks(j).Fy
                        ' Y1 is resolved in order: the tieback's own FSgeo, then the stage
                        ' override, then forced to 1.0 when the active code disallows a user GEO
                        ' factor. A later step wins.
                        Y1 = Tiebacks(j).FSgeo
                        If DS.Stages(MyN).Use_UserTiebackGEOFS Then
                            Y1 = DS.Stages(MyN).FS_TiebackGEO
                        End If
                        If DS.Stages(MyN).SoilCode_Use Then
                            ' With a soil code, the bond factor F_Qskin becomes that code case's
                            ' F_Su and replaces the tempUserCode value.
                            F_Qskin = SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).F_Su
                            If SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).AllowFSgeoUSER = False Then
                                Y1 = 1.0
                            End If
                        End If
                        If DS.Stages(MyN).UseMultipleCodes Then
                            If tempUserCode.S(0).AllowFSgeoUSER = False Then
                                Y1 = 1.0
                            End If

                        End If

                        MySP(i).PallSTR(MyN) = Tiebacks(j).Fall
                        MySP(i).PultSTR(MyN) = Tiebacks(j).Fmax
                        ' The text line is built separately, so that a failure in TiebackFmax here
                        ' cannot abort the capacity calculation.
                        Try
                            MySP(i).CapSTRcalc(MyN) = "Pdes.str (tieback dialog) = " & Math.Round(Tiebacks(j).Fall / (TiebackFmax(Tiebacks(j), DS.ProjectInfo, 1.0)), 3) & "x As x Fy = " & Math.Round(MySP(i).PallSTR(MyN), 3) & " " & GeneralInfo.UnitF
                        Catch ex As Exception

                        End Try
                        ' Only the allowable structural load is recomputed from the stage's STR
                        ' factor. PultSTR keeps the tieback's Fmax.
                        If DS.Stages(MyN).Use_UserTiebackSTRFS Then 'recalc allowable to use FS
                            MySP(i).PallSTR(MyN) = TiebackFmax(Tiebacks(j), DS.ProjectInfo, DS.Stages(MyN).FS_TiebackSTR)
                            MySP(i).CapSTRcalc(MyN) = "Pdes.str = STR.des x As x Fy = " & Math.Round(DS.Stages(MyN).FS_TiebackSTR, 3) & " x " & Math.Round(Tiebacks(j).Afree, GeneralInfo.RoundA + 2) & " x " & Math.Round(Tiebacks(j).Fy, 3) & " = " & Math.Round(MySP(i).PallSTR(MyN), 3) & " " & GeneralInfo.UnitF
                        End If

                        ' This branch is for a tieback that starts at a wall and has no end wall,
                        ' so its ground capacity is calculated. The ElseIf handles ties between
                        ' two walls.
                        If MySP(i).WallIndex >= 0 And MySP(i).WallIndexEnd = -1 Then
                            'calc GEO capacity
                            If Not MySP(i).IsHelicalAnchor Then

                                If Not Tiebacks(j).UserGeoCap Then

                                    'PLANE STRAIN FOR TIEBACKS, ASSUME THEY ARE VERY LOW....since they go through the wall...
                                    If MySP(i).WallIndex = 0 Then
                                        ' CapGEOcalc(MyN) is passed as the last argument. The text
                                        ' appended below is added after whatever it holds on
                                        ' return. The result is divided by the anchor factor
                                        ' FactorC.
                                        MySP(i).PultGEO(MyN) = Tieback_CAPG(MyN, MySP(i), DS.Stages(MyN), DS.Water(0), MyW, MyB, _
                                                                            25, MyU, MySoils, tempUserCode, DS, DS.UseSoilBonds, Tiebacks(MySP(i).Index), _
                                                                            UseCustomLineMode, UseSlopeCodeB, MySP(i).CapGEOcalc(MyN)) / FactorC
                                    ElseIf MySP(i).WallIndex = 1 And DS.UseRightWall Then
                                        MySP(i).PultGEO(MyN) = Tieback_CAPG(MyN, MySP(i), DS.StagesR(MyN), DS.Water(1), DS.MyWall(1), MyB, _
                                                                           25, MyU, MySoils, tempUserCode, DS, DS.UseSoilBonds, Tiebacks(MySP(i).Index), _
                                                                            UseCustomLineMode, UseSlopeCodeB, MySP(i).CapGEOcalc(MyN)) / FactorC
                                    End If


                                    If Not FactorC = 1.0 Then
                                        MySP(i).CapGEOcalc(MyN) = MySP(i).CapGEOcalc(MyN) & ", PultGeo = ULT / gamma_anchor = ULT / " & Math.Round(FactorC, 3) & " = " & Math.Round(MySP(i).PultGEO(MyN), 3)
                                    End If
                                    ' Example: a PultGEO of 300 with Y1 = 2 and F_Qskin = 1.25
                                    ' gives PallGEO = 300/2.5 = 120. With FactorC = 1.1 the raw
                                    ' capacity was 330, and FS_GEO = 2 × 1.1 × 1.25 = 2.75
                                    ' (330/2.75 = 120).
                                    MySP(i).PallGEO(MyN) = MySP(i).PultGEO(MyN) / (Y1 * F_Qskin)
                                    MySP(i).FS_GEO(MyN) = Y1 * FactorC * F_Qskin
                                    MySP(i).CapGEOcalc(MyN) = MySP(i).CapGEOcalc(MyN) & ", Pall.geo = Pult_GEO / FS_GeoUser x FS_GeoBond.Code = " & Math.Round(MySP(i).PultGEO(MyN), 2) & "/(" & Math.Round(Y1, 3) & " x " & Math.Round(F_Qskin, 3) & ") = " & Math.Round(MySP(i).PallGEO(MyN), 3) & " " & GeneralInfo.UnitF
                                Else
                                    ' User-entered GEO capacities are divided only by the anchor
                                    ' factor. Y1 and F_Qskin are not applied, so FS_GEO equals
                                    ' FactorC.
                                    MySP(i).PultGEO(MyN) = Tiebacks(j).FmaxGEO / FactorC
                                    MySP(i).PallGEO(MyN) = Tiebacks(j).FallGEO / FactorC
                                    MySP(i).FS_GEO(MyN) = FactorC
                                    MySP(i).CapGEOcalc(MyN) = " User defined Pall.geo = Tieback.Fall_geo / gamma_anchor = " & Math.Round(Tiebacks(j).FallGEO, 3) & " / " & Math.Round(FactorC, 3) & " = " & Math.Round(MySP(i).PallGEO(MyN), 3) & " " & GeneralInfo.UnitF
                                End If

                            Else
                                'CALCULATE HELICAL GEO CAPACITY
                                If Not DS.Stages(MyN).SoilCode_Use And Not DS.Stages(MyN).UseMultipleCodes Then
                                    ' Without any code, both soil factors handed to the helical
                                    ' routine take the anchor's own FSgeo.
                                    Q_ult_KORFF_soil = HelicalAnchors(j).MyTB.FSgeo
                                    FQ_GEOTEC_soil = HelicalAnchors(j).MyTB.FSgeo
                                    If DS.Stages(MyN).Use_UserTiebackGEOFS Then
                                        Y1 = DS.Stages(MyN).FS_TiebackGEO
                                    End If
                                End If
                                MySP(i).PultSTR(MyN) = HelicalAnchors(j).Qshaft
                                ' The allowable load is the smaller of the two structural limits.
                                ' Example: with Qshaft = 100, QuT = 150 and AllSTR = 0.6, the
                                ' limits are 60 and 150 × 0.6 × 0.5/0.6 = 75, so PallSTR = 60.
                                MySP(i).PallSTR(MyN) = System.Math.Min(HelicalAnchors(j).Qshaft * HelicalAnchors(j).MyTB.AllSTR, HelicalAnchors(j).QuT * HelicalAnchors(j).MyTB.AllSTR * 0.5 / 0.6)

                                If Not HelicalAnchors(j).MyTB.UserGeoCap Then
                                    If MySP(i).WallIndex = 0 Then

                                        ' The method is called on element 0, while the anchor
                                        ' actually being designed is passed as
                                        ' HelicalAnchors(MySP(i).Index). PallGEO(MyN) is passed in
                                        ' the argument list alongside the factors.
                                        MySP(i).PultGEO(MyN) = HelicalAnchors(0).Helical_GEOCAP(MyN, DS.Stages(MyN), DS.Stages(MyN), HelicalAnchors(MySP(i).Index), _
                                                                                                 MyW, HelicalAnchors(MySP(i).Index).MyTB, MySP(i), MyB, DS.Water(0), MyU, MySoils, tempUserCode, DS, FQ_GEOTEC_soil, Q_ult_KORFF_soil, MySP(i).PallGEO(MyN), UseCustomLineMode, UseSlopeCodeB)
                                    ElseIf MySP(i).WallIndex = 1 And DS.UseRightWall Then
                                        ' For wall 1 both StagesR and Stages are passed, along
                                        ' with the second wall and water table 1.
                                        MySP(i).PultGEO(MyN) = HelicalAnchors(0).Helical_GEOCAP(MyN, DS.StagesR(MyN), DS.Stages(MyN), HelicalAnchors(MySP(i).Index), _
                                                                                       DS.MyWall(1), HelicalAnchors(MySP(i).Index).MyTB, MySP(i), MyB, DS.Water(1), MyU, MySoils, tempUserCode, DS, FQ_GEOTEC_soil, Q_ult_KORFF_soil, MySP(i).PallGEO(MyN), UseCustomLineMode, UseSlopeCodeB)
                                    End If
                                    ' A positive allowable gives the effective factor as the ratio
                                    ' Pult/Pall. Otherwise the GEO soil factor is reported, and a
                                    ' division by zero is avoided.
                                    If MySP(i).PallGEO(MyN) > 0 Then
                                        MySP(i).FS_GEO(MyN) = MySP(i).PultGEO(MyN) / MySP(i).PallGEO(MyN)
                                    Else
                                        MySP(i).FS_GEO(MyN) = FQ_GEOTEC_soil

                                    End If
                                Else
                                    ' User-defined helical capacities are divided by the anchor
                                    ' factor, as for ordinary tiebacks.
                                    MySP(i).PultGEO(MyN) = HelicalAnchors(j).MyTB.FmaxGEO / FactorC
                                    MySP(i).PallGEO(MyN) = HelicalAnchors(j).MyTB.FallGEO / FactorC
                                    MySP(i).FS_GEO(MyN) = FactorC
                                End If

                            End If
                            ' The smaller of the structural and ground values governs. These are
                            ' then handed to Perform_SupportStressChecks, which receives the
                            ' support and stage.
                            MySP(i).Pall(MyN) = Math.Min(MySP(i).PallSTR(MyN), MySP(i).PallGEO(MyN))
                            MySP(i).Pult(MyN) = Math.Min(MySP(i).PultSTR(MyN), MySP(i).PultGEO(MyN))
                            Perform_SupportStressChecks(MySP(i), MyN, True, True)

                        ElseIf MySP(i).WallIndex >= 0 And MySP(i).WallIndexEnd >= 0 Then 'ONLY IF YOU ANCHOR SUPPORT TO A WALL TO 2ND WALL

                            ' A tie from one wall to a different wall has no ground bond, so its
                            ' GEO values are set equal to the structural ones. When the end wall
                            ' equals the start wall nothing is computed, and the -1 sentinels
                            ' remain.
                            If Not MySP(i).WallIndexEnd = MySP(i).WallIndex Then
                                MySP(i).PallGEO(MyN) = MySP(i).PallSTR(MyN)
                                MySP(i).PultGEO(MyN) = MySP(i).PultSTR(MyN)
                                MySP(i).Pall(MyN) = Math.Min(MySP(i).PallSTR(MyN), MySP(i).PallGEO(MyN))
                                MySP(i).Pult(MyN) = Math.Min(MySP(i).PultSTR(MyN), MySP(i).PultGEO(MyN))
                                ' Example: Fx = -80 and Pall = 200 give |−0.4| = 0.4. A zero Pall
                                ' is not guarded here.
                                MySP(i).StressCheck(MyN) = Math.Abs(Math.Round(MySP(i).Fx(MyN) / MySP(i).Pall(MyN), 3))
                                Perform_SupportStressChecks(MySP(i), MyN, True, True)
                            End If
                        End If

                        ' Reached only if nothing above threw, since a tieback carries no bending
                        ' moment.
                        MySP(i).M(MyN) = 0.0
                    Catch ex As Exception
                        MySP(i).ResultsExist(MyN) = False
                    End Try

                Case SupportType.Strut
                    ' The factor is resolved in order: 1.0, then the stage's wall STR factor, then
                    ' the code's F_Wall when the code enables wall factors.
                    Dim OverburdenFS As Double = 1.0
                    If DS.Stages(MyN).UseWallFS Then
                        OverburdenFS = DS.Stages(MyN).FS_STR_Wall
                    End If
                    If UseFSsoil Then
                        OverburdenFS = YWall
                    End If

                    Dim Flowlimit As Double 'must be equal to Fy + 0.07fu (only for steel with specified Fy, in psi, (U.S.))
                    Dim SupportCheck As New Beam_Check
                    Dim MydesignLoad As BeamLoad
                    Dim L, k As Double

                    SupportCheck.IncludeWeight = True
                    Try
                        Dim DesignErrorDescription As String
                        ' The first check, with the ULT steel code, gives the ultimate axial and
                        ' bending capacities, which are stored as ultimate results.
                        Call Check_Steel_Strut(MyN, SupportCheck, MydesignLoad, MySP(i), Struts, SteelCodes(DS.MySupportSteelCodeULT), True, True, DesignErrorDescription, MyU, i, DS.ProjectInfo, False)

                        MySP(i).ResultsExist(MyN) = True
                        MySP(i).Pult(MyN) = SupportCheck.Pa
                        MySP(i).PultSTR(MyN) = SupportCheck.Pa
                        MySP(i).MxULT(MyN) = SupportCheck.MaX
                        MySP(i).MyULT(MyN) = SupportCheck.MaY
                        ' When a separate allowable-stress steel code is set, the check is
                        ' repeated with it. Its results are used directly as allowable values,
                        ' with FS_ULT = 1.
                        If Not DS.MySupportSteelCodeULT = DS.MySupportSteelCodeALL Then

                            Call Check_Steel_Strut(MyN, SupportCheck, MydesignLoad, MySP(i), Struts, SteelCodes(DS.MySupportSteelCodeALL), True, True, DesignErrorDescription, MyU, i, DS.ProjectInfo, True)

                            MySP(i).ResultsExist(MyN) = True

                            MySP(i).FS_ULT(MyN) = 1.0

                        Else    'apply fs with resulting Pall...
                            ' With a single code, the allowable values are the ultimate ones
                            ' divided by the factor and the ratio is scaled up by it. Example: Pa
                            ' = 500 and a factor of 1.5 give 333.3, and a ratio of 0.6 becomes
                            ' 0.9.
                            MySP(i).FS_ULT(MyN) = OverburdenFS
                            SupportCheck.MaX = SupportCheck.MaX / OverburdenFS
                            SupportCheck.MaY = SupportCheck.MaY / OverburdenFS
                            SupportCheck.Pa = SupportCheck.Pa / OverburdenFS
                            SupportCheck.StressCheck *= OverburdenFS
                            MySP(i).ResultsExist(MyN) = True
                        End If
                        ' The reported moment is the larger of the total X and total Y moments,
                        ' each live plus dead load.
                        MySP(i).M(MyN) = Math.Max(MydesignLoad.Mx + MydesignLoad.MxDL, MydesignLoad.My + MydesignLoad.MyDL)
                        MySP(i).MxALL(MyN) = SupportCheck.MaX
                        MySP(i).MyALL(MyN) = SupportCheck.MaY
                        MySP(i).Pall(MyN) = SupportCheck.Pa
                        MySP(i).PallSTR(MyN) = SupportCheck.Pa
                        MySP(i).StressCheck(MyN) = Math.Round(SupportCheck.StressCheck, 3)
                        MySP(i).StressCheckSTR(MyN) = MySP(i).StressCheck(MyN)
                        ' Struts have no ground capacity, so the GEO values are zeroed.
                        ' StressCheckGEO stays at -1.
                        MySP(i).PallGEO(MyN) = 0.0
                        MySP(i).PultGEO(MyN) = 0.0
                    Catch ex As Exception

                    End Try

                Case SupportType.Wale
                    Dim OverburdenFS As Double = 1.0
                    If DS.Stages(MyN).UseWallFS Then
                        OverburdenFS = DS.Stages(MyN).FS_STR_Wall
                    End If
                    If UseFSsoil Then
                        OverburdenFS = YWall
                    End If

                    'Strut and wales can have a different SteelCode for Max Sectional Capacity (capacity needed for ULT), and a different Steel Code for the final wale/strut checks (for STRESS RATIO RESULTS)  

                    If MySP(i).IsPile Then
                    Else
                        Dim Flowlimit As Double 'must be equal to Fy + 0.07fu (only for steel with specified Fy, in psi, (U.S.))
                        Dim SupportCheck As New Beam_Check
                        Dim MydesignLoad As BeamLoad
                        Dim L, k As Double
                        SupportCheck.IncludeWeight = True
                        ' Unlike a strut, the support's angle is passed into the beam check.
                        SupportCheck.AnA = MySP(i).Angle
                        Try
                            Dim DesignErrorDescription As String
                            ' The same two-code scheme as for struts: ULT code first, then an
                            ' optional ALL code, or the ultimate values divided by OverburdenFS.
                            Call Check_Steel_Strut(MyN, SupportCheck, MydesignLoad, MySP(i), Struts, SteelCodes(DS.MySupportSteelCodeULT), True, True, DesignErrorDescription, MyU, i, DS.ProjectInfo, False)

                            MySP(i).ResultsExist(MyN) = True
                            MySP(i).Pult(MyN) = SupportCheck.Pa
                            MySP(i).PultSTR(MyN) = SupportCheck.Pa

                            MySP(i).MxULT(MyN) = SupportCheck.MaX
                            MySP(i).MyULT(MyN) = SupportCheck.MaY
                            If Not DS.MySupportSteelCodeULT = DS.MySupportSteelCodeALL Then

                                Call Check_Steel_Strut(MyN, SupportCheck, MydesignLoad, MySP(i), Struts, SteelCodes(DS.MySupportSteelCodeALL), True, True, DesignErrorDescription, MyU, i, DS.ProjectInfo, True)

                                MySP(i).ResultsExist(MyN) = True
                                MySP(i).FS_ULT(MyN) = 1.0

                            Else    'apply fs with resulting Pall...
                                MySP(i).FS_ULT(MyN) = OverburdenFS
                                SupportCheck.MaX = SupportCheck.MaX / OverburdenFS
                                SupportCheck.MaY = SupportCheck.MaY / OverburdenFS
                                SupportCheck.Pa = SupportCheck.Pa / OverburdenFS
                                SupportCheck.StressCheck *= OverburdenFS
                                MySP(i).ResultsExist(MyN) = True
                            End If
                            MySP(i).M(MyN) = Math.Max(MydesignLoad.Mx + MydesignLoad.MxDL, MydesignLoad.My + MydesignLoad.MyDL)
                            MySP(i).MxALL(MyN) = SupportCheck.MaX
                            MySP(i).MyALL(MyN) = SupportCheck.MaY
                            MySP(i).Pall(MyN) = SupportCheck.Pa
                            MySP(i).PallSTR(MyN) = SupportCheck.Pa

                            MySP(i).StressCheck(MyN) = Math.Round(SupportCheck.StressCheck, 3)
                            MySP(i).StressCheckSTR(MyN) = MySP(i).StressCheck(MyN)
                        Catch ex As Exception

                        End Try
                    End If

                Case SupportType.Slab
                    Dim SlabCapConc, YY2, Pv, VultL, VultR, VstressMax As Double
                    Dim MxULT As Double
                    Dim j As Integer = MySP(i).Index
                    MySP(i).ResultsExist(MyN) = True

                    ' The bottom value for the slab is computed for every slab, before any
                    ' capacity step.
                    MySP(i).uBottom(MyN) = Slab_CalculateUbottom(MyN, MySP(i), DS)
                    Dim OverburdenFS As Double = 1.0
                    If DS.Stages(MyN).UseWallFS Then
                        OverburdenFS = DS.Stages(MyN).FS_STR_Wall
                    End If
                    If UseFSsoil Then
                        OverburdenFS = YWall
                    End If
                    MySP(i).FS_ULT(MyN) = OverburdenFS
                    Dim FSSCconversion As Double = 1.0
                    ' The slab's axial capacities are divided by this ratio. Example: Bf = 2 and
                    ' ConvLD = 1 halve them.
                    FSSCconversion = Slabs(MySP(i).Index).Bf / DS.ProjectInfo.ConvLD

                    ' This runs first because the steps below read MCFactored, MLfactored,
                    ' MRfactored, VLfactored and VRfactored for this stage.
                    Call SlabSupportFactoredMomentsShears(MySP(i), MyN, Slabs(MySP(i).Index), Y1, Y2, DS.ProjectInfo)
                    If Slabs(j).IsRect Then
                        '2 BOX method
                        If Not ConcreteCodes(DS.ConcCodeIndex).UseCaver Then
                            ' The moment capacity is found with the axial load negated and scaled
                            ' by OverburdenFS. The True and False flags select the two calls whose
                            ' results feed MxULT and MxULTtop.
                            MxULT = (Mu_RectConc(Slabs(j), -MySP(i).Fx(MyN) * OverburdenFS, True, MyU))
                            Dim MultMxULTt As Double 'combines both sides of top of slab
                            MultMxULTt = (Mu_RectConc(Slabs(j), -MySP(i).Fx(MyN) * OverburdenFS, False, MyU))
                            MySP(i).MxULTtop(MyN) = MultMxULTt

                            Dim MultMLT As Double
                            MultMLT = (Pu_RectSlab(Slabs(j), MySP(i).MCFactored(MyN), MySP(i).Fx(MyN) * OverburdenFS, MxULT, MyU)) / FSSCconversion
                            Dim MultMLB As Double
                            ' A zero left-end moment reuses the centre capacity. Equal left and
                            ' right moments reuse the left one, which saves repeated calls to
                            ' Pu_RectSlab.
                            If Not MySP(i).MLfactored(MyN) = 0.0 Then
                                MultMLB = (Pu_RectSlab(Slabs(j), MySP(i).MLfactored(MyN), MySP(i).Fx(MyN) * OverburdenFS, MxULT, MyU)) / FSSCconversion
                            Else
                                MultMLB = MultMLT
                            End If
                            Dim MultMRB As Double
                            If Not MySP(i).MLfactored(MyN) = MySP(i).MRfactored(MyN) Then
                                MultMRB = (Pu_RectSlab(Slabs(j), MySP(i).MRfactored(MyN), MySP(i).Fx(MyN) * OverburdenFS, MxULT, MyU)) / FSSCconversion
                            Else
                                MultMRB = MultMLB
                            End If
                            ' The structural axial capacity is the smaller of the left-end and
                            ' right-end values.
                            MySP(i).PultSTR(MyN) = Math.Min(MultMLB, MultMRB)
                            Dim capL = Vconc_Cap_Slab(Slabs(j), MySP(i).VLfactored(MyN), DS.ProjectInfo)
                            Dim capR = Vconc_Cap_Slab(Slabs(j), MySP(i).VRfactored(MyN), DS.ProjectInfo)
                            MySP(i).VultL(MyN) = capL
                            MySP(i).VultR(MyN) = capR
                        Else
                            ' When the concrete code uses CAVER, input files are written to
                            ' cavr\tempfiles under the parent directory, or to the CAVER directory
                            ' when files go to the user's documents.
                            Dim CaverTempFilesDirectory As String = ModMain.ParentDirectory
                            CaverTempFilesDirectory &= "cavr\tempfiles\"
                            If WriteTemporaryFilesInMyDocuments Then
                                'files are written to the DEEP user directory...to avoid compatibility issues with Win 7/Vista
                                CaverTempFilesDirectory = MOD_Caver.CaverTempFilesDirectory
                            End If
                            ' The file name encodes the design section, support and stage.
                            ' Example: DSindex 2, support 3 and stage 4 give "2S3N4".
                            WBFile = DSindex & "S" & i & "N" & MyN
                            myCalcStressAshCAVER.GenerateFiles_SlabSupportOneStage(DS, i, Concrete, RebarSteel, ConcreteCodes(DS.ConcCodeIndex), CaverTempFilesDirectory, DSindex, WBFile, MyN, True, OverburdenFS)
                            ' The ratio is copied from StressCheckSTR, and the sub returns before
                            ' the slab capacity fields below are assigned.
                            MySP(i).StressCheck(MyN) = MySP(i).StressCheckSTR(MyN)
                            Exit Sub
                        End If
                    End If

                    MySP(i).MxULT(MyN) = MxULT
                    ' The allowable moment and axial load are the ultimate values divided by
                    ' OverburdenFS.
                    MySP(i).MxALL(MyN) = MxULT / OverburdenFS
                    MySP(i).PallSTR(MyN) = MySP(i).PultSTR(MyN) / OverburdenFS 'may need to analysiz for  Vconc
                    MySP(i).Pult(MyN) = MySP(i).PultSTR(MyN)
                    MySP(i).Pall(MyN) = MySP(i).PallSTR(MyN)
                    Dim My As Double = MySP(i).MCFactored(MyN) '' pass this factored value.

                    'try case for sqrt possitive/negative..
                    If MySP(i).Fx(MyN) >= 0.0 Then
                        If MySP(i).PultSTR(MyN) >= 0.0 Then
                            Try
                                MySP(i).StressCheck(MyN) = Math.Sqrt((MySP(i).Fx(MyN) * OverburdenFS / MySP(i).Pult(MyN)) ^ 2 + (My / MxULT) ^ 2)
                            Catch ex As Exception
                                MySP(i).StressCheck(MyN) = 100000
                            End Try

                        Else
                            Try
                                MySP(i).StressCheck(MyN) = Math.Sqrt(((Math.Abs(MySP(i).Pult(MyN)) + Math.Abs(MySP(i).Fx(MyN))) * OverburdenFS / MySP(i).Pult(MyN)) ^ 2 + (My / MxULT) ^ 2)
                            Catch ex As Exception
                                MySP(i).StressCheck(MyN) = 100000
                            End Try
                        End If
                    Else
                        If MySP(i).PultSTR(MyN) < 0.0 Then
                            'try case for sqrt possitive/negative..		 
                            Try
                                MySP(i).StressCheck(MyN) = Math.Sqrt((MySP(i).Fx(MyN) * OverburdenFS / MySP(i).Pult(MyN)) ^ 2 + (My / MxULT) ^ 2)
                            Catch ex As Exception
                                MySP(i).StressCheck(MyN) = 100000
                            End Try

                        Else
                            Try
                                MySP(i).StressCheck(MyN) = Math.Sqrt(((Math.Abs(MySP(i).Pult(MyN)) + Math.Abs(MySP(i).Fx(MyN))) * OverburdenFS / MySP(i).Pult(MyN)) ^ 2 + (My / MxULT) ^ 2)
                            Catch ex As Exception
                                MySP(i).StressCheck(MyN) = 100000
                            End Try
                        End If

                    End If

                    Try
                        ' Combined ratio: sqrt((Fx·FS/Pult)² + (M/MxULT)²). Example: Fx = 50, FS =
                        ' 1.5 and Pult = 150 give 0.5, and M/MxULT = 30/40 gives 0.75, so the
                        ' ratio is sqrt(0.25 + 0.5625) ≈ 0.90.
                        MySP(i).StressCheck(MyN) = Math.Sqrt((MySP(i).Fx(MyN) * OverburdenFS / MySP(i).Pult(MyN)) ^ 2 + (My / MxULT) ^ 2)
                    Catch ex As Exception
                        MySP(i).StressCheck(MyN) = 100000
                    End Try

                    Dim tempStL, tempStR, stress As Double
                    Try
                        ' A failed shear ratio falls back to 100, so the support shows as heavily
                        ' overstressed.
                        tempStL = Math.Abs(MySP(i).VLfactored(MyN) / MySP(i).VultL(MyN))
                    Catch ex As Exception
                        tempStL = 100.0
                    End Try
                    stress = tempStL
                    ' The right end is checked only when its shear differs from the left. The
                    ' governing value is then the largest of the shear ratios and the combined
                    ' ratio.
                    If Not MySP(i).VLfactored(MyN) = MySP(i).VRfactored(MyN) Then
                        Try
                            tempStR = Math.Abs(MySP(i).VRfactored(MyN) / MySP(i).VultR(MyN))
                        Catch ex As Exception
                            tempStR = 100.0
                        End Try
                        stress = Math.Max(tempStL, tempStR)
                    End If
                    stress = Math.Max(stress, MySP(i).StressCheck(MyN))
                    MySP(i).StressCheck(MyN) = stress

                    MySP(i).StressCheckSTR(MyN) = MySP(i).StressCheck(MyN)

                ' Bolt plates and walking beams get zero capacities and a zero ratio. Their GEO
                ' and STR ratios keep the -1 sentinels.
                Case SupportType.BoltPlate
                    MySP(i).ResultsExist(MyN) = True
                    MySP(i).PultGEO(MyN) = 0.0
                    MySP(i).PallGEO(MyN) = 0.0
                    MySP(i).PallSTR(MyN) = 0.0
                    MySP(i).PultSTR(MyN) = 0.0
                    MySP(i).StressCheck(MyN) = 0.0
                    MySP(i).M(MyN) = 0.0
                Case SupportType.Walking_Beam
                    MySP(i).ResultsExist(MyN) = True
                    MySP(i).PultGEO(MyN) = 0.0
                    MySP(i).PallGEO(MyN) = 0.0
                    MySP(i).PallSTR(MyN) = 0.0
                    MySP(i).PultSTR(MyN) = 0.0
                    MySP(i).StressCheck(MyN) = 0.0
                    MySP(i).M(MyN) = 0.0
                ' Other support types are left with only the sentinels and blank text set above.
                Case Else

            End Select

        Else     ' reset values
            ' An inactive support has its capacities and moments zeroed for this stage.
            ' ResultsExist and the -1 sentinels are left untouched.
            MySP(i).Pall(MyN) = 0.0
            MySP(i).Pult(MyN) = 0.0
            MySP(i).PultGEO(MyN) = 0.0
            MySP(i).PallGEO(MyN) = 0.0
            MySP(i).PallSTR(MyN) = 0.0
            MySP(i).PultSTR(MyN) = 0.0
            MySP(i).StressCheck(MyN) = 0.0
            MySP(i).M(MyN) = 0.0
            MySP(i).MxALL(MyN) = 0.0
            MySP(i).MxULT(MyN) = 0.0
            MySP(i).MyALL(MyN) = 0.0
            MySP(i).MyULT(MyN) = 0.0
        End If

    End Sub
#End Region

End Module
