Partial Module MOD_SlopeStabl

    ''' <summary>
    ''' Slots of DrawMyResults that show the slope-stability results: 18 the critical surface and its
    ''' slices ("SHOW SLOPE"), 19 the critical surface with the attained stability.
    ''' </summary>
    Public Enum EnumSlopeStabResults
        ShowCriticalSurface = 18
        ShowCriticalSurface_AttainedStability = 19
    End Enum

    ''' <summary>
    ''' Soil stresses at a point of a sliding surface: total and effective vertical stress, pore
    ''' pressure and horizontal stress.
    ''' </summary>
    Public Structure SoilStress
        Dim Svt As Double
        Dim Sve As Double
        Dim U As Double
        Dim Sh As Double
    End Structure

    Partial Public Class SlidingSurface

        ''' <summary>
        ''' Horizontal resisting force of the walls crossed by this surface (the FXresistWall output
        ''' of MresistWalls), kept with the results.
        ''' </summary>
        Public FXresistWalls As Double

        ''' <summary>
        ''' Slope search of stage MyN: builds the ground profile and the out-of-plane limits, then
        ''' runs the wedge search (SL.UseBlockAnalysis) or the circular search. The critical surface
        ''' ends in SF, the lowest FS of each search centre in SLP, the critical centre in
        ''' DS.Stages(MyN).SLPcrit.
        ''' </summary>
        Public Sub AnalyzeSlopeStability(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef tempUserCode As General_SoilCode, ByRef DR_Side As Integer,
                                         ByRef MyB As Boring, ByRef MySoils() As Soil, ByRef SL As SlopeSearch, ByVal Windex As Integer,
                                         ByRef SLP(,) As SlopePoint, ByRef SF As SlidingSurface, ByRef TXT_Up As TextBox, ByVal UserSoilCase1 As Integer,
                                         ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean)
            Dim Xground() As Double, Zground() As Double
            Dim y3Dmin As Double, y3Dmax As Double
            Dim i As Integer

            If SF Is Nothing Then SF = New SlidingSurface
            ' The ground line includes far points beyond each side, as for a single surface.
            SetGroundSurfaceArray(MyN, DS, Xground, Zground, True)
            ' Out-of-plane limits of the loads that act on the sliding mass.
            SetOutOfPlane3Dlimits(MyN, DS.MyWall(Windex), DS, SL)
            y3Dmin = YlimMIN
            y3Dmax = YlimMax

            ' The nail and reinforcement forces of this stage are envelopes over the surfaces of
            ' this search, so they start from zero.
            If DS.SoilNails IsNot Nothing Then
                For i = 0 To DS.SoilNails.GetUpperBound(0)
                    Try
                        DS.SoilNails(i).FxMAX(MyN) = 0.0
                    Catch ex As Exception
                    End Try
                Next
            End If
            If DS.SoilReinforcements IsNot Nothing Then
                For i = 0 To DS.SoilReinforcements.GetUpperBound(0)
                    Try
                        DS.SoilReinforcements(i).FxMAX(MyN) = 0.0
                    Catch ex As Exception
                    End Try
                Next
            End If

            If SL.UseBlockAnalysis Then
                AnalyzeSlopeStabilityWedgeIteration(MyN, DS, tempUserCode, DR_Side, MyB, MySoils, SL, Windex, SLP, SF, TXT_Up, UserSoilCase1, UseCustomLineMode, Xground, Zground, UseSlopeCodeB, y3Dmin, y3Dmax)
            Else
                AnalyzeSlopeStabilityCircularIteration(MyN, DS, tempUserCode, DR_Side, MyB, MySoils, SL, Windex, SLP, SF, TXT_Up, UserSoilCase1, UseCustomLineMode, Xground, Zground, UseSlopeCodeB, y3Dmin, y3Dmax)
            End If
        End Sub

        ''' <summary>
        ''' Analyses one trial surface (centre SLP and radius R, wedge base PwedgeL-PwedgeR with the
        ''' active and passive angles, or the custom surface) and sets FSrot and FSrotExists on this
        ''' surface. Slices come from SetSlices; loads, supports, nails (their tension times
        ''' MOB_FACTOR), facings, reinforcements and walls are then applied, and the factor of safety
        ''' is found with the method of SS.Type: 0 Bishop, 1 Morgenstern-Price, 3 Spencer.
        ''' NailsAreInteresectedB returns True when an active nail crosses the surface.
        ''' </summary>
        Public Sub AnalyzeSlopeStabilityCase(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef tempUserCode As General_SoilCode,
                                             ByRef DR_Side As Integer, ByRef MyB As Boring, ByRef MySoils() As Soil, ByRef SS As SlopeSearch, ByRef SLP As SlopePoint,
                                             ByRef R As Double, ByRef Windex As Integer, ByRef UserSoilCase1 As Integer, ByRef Xground() As Double, ByRef Zground() As Double, ByRef UseCustomLineMode As Boolean,
                                             ByRef PwedgeL As Dpoint, ByRef PwedgeR As Dpoint, ByRef AngleAct As Double, ByRef AnglePas As Double, ByRef CustomFailureSurface As SurfaceLine,
                                             ByRef UseSlopeCodeB As Boolean, ByRef y3Dmin As Double, ByRef y3Dmax As Double, ByVal MOB_FACTOR As Double, ByRef NailsAreInteresectedB As Boolean)

            FSrotExists = False
            FSrot = 0.0
            NailsAreInteresectedB = False

            ' A user surface search with no surface passed in analyses the custom surfaces of the
            ' stage and keeps the lowest.
            If SS.UseUserSurface AndAlso (CustomFailureSurface Is Nothing OrElse CustomFailureSurface.PT Is Nothing) Then
                AnalyzeCustomSurfacesOfStage(MyN, DS, tempUserCode, DR_Side, MyB, MySoils, SS, SLP, R, Windex, UserSoilCase1, Xground, Zground, UseCustomLineMode,
                                             PwedgeL, PwedgeR, AngleAct, AnglePas, UseSlopeCodeB, y3Dmin, y3Dmax, MOB_FACTOR, NailsAreInteresectedB)
                Exit Sub
            End If

            Try
                Dim nW As Integer = Windex
                Dim nSide As Integer = DR_Side
                Me.R = R
                Me.DR_Side = DR_Side
                Act_Angle = AngleAct
                Pas_Angle = AnglePas
                SoilNailMobFactor = MOB_FACTOR
                ResetResults()
                MexternalSupports = 0.0
                MexternalWalls = 0.0
                MexternalVerticalEndsRES = 0.0
                MexternalVerticalEndsDR = 0.0
                FXresistWalls = 0.0
                SUM_DE = 0.0
                OptionIncludeWaterOnSides = True
                YlimMIN = y3Dmin
                YlimMax = y3Dmax

                '---- Slices of the surface (SetSlices may move the surface to the second wall)
                SetSlices(MyN, nSide, DS, MyB, MySoils, SS, SLP, R, nW, tempUserCode, OptionIncludeWaterOnSides, Xground, Zground, UseCustomLineMode,
                          PwedgeL, PwedgeR, AngleAct, AnglePas, CustomFailureSurface, UseSlopeCodeB, False, 0.2, False)
                If Slices Is Nothing Then Exit Sub
                Me.DR_Side = nSide

                '---- Load factors of the slope case
                Dim tmpCode As General_SoilCode
                Dim UseDef As Boolean = False
                ReDim tmpCode.S(0)
                tmpCode.S(0) = ReturnSlopeCodeCase(MyN, tempUserCode, UserSoilCase1, DS, SS, UseDef)

                '---- Result arrays of the nails and reinforcements of this surface
                Dim nN As Integer = -1
                If DS.SoilNails IsNot Nothing Then nN = DS.SoilNails.GetUpperBound(0)
                If nN >= 0 Then
                    ReDim NailForces(nN)
                    ReDim NailForcesMOB(nN)
                    ReDim NailXint(nN)
                    ReDim NailZint(nN)
                    ReDim NailIint(nN)
                    ReDim NailT(nN)
                    ReDim NailTC(4, nN)
                    For i As Integer = 0 To nN
                        NailIint(i) = -1
                    Next
                Else
                    NailForces = Nothing : NailForcesMOB = Nothing : NailXint = Nothing : NailZint = Nothing
                    NailIint = Nothing : NailT = Nothing : NailTC = Nothing
                End If
                Dim nR As Integer = -1
                If DS.SoilReinforcements IsNot Nothing Then nR = DS.SoilReinforcements.GetUpperBound(0)
                If nR >= 0 Then
                    ReDim SoilRForces(nR)
                    ReDim SoilRXint(nR)
                    ReDim SoilRZint(nR)
                    ReDim SoilRIint(nR)
                Else
                    SoilRForces = Nothing : SoilRXint = Nothing : SoilRZint = Nothing : SoilRIint = Nothing
                End If

                '---- Vertical surcharges on the slices
                Qy_Slice(MyN, y3Dmin, y3Dmax, Me, SS, DS, tmpCode, nSide, UserSoilCase1, False, 1.0, UseDef, SLP)

                If SS.Type = 1 Or SS.Type = 3 Then
                    '==== Morgenstern-Price (Spencer: constant interslice function)
                    ReduceSliceBaseParametersForCombinationFS_RES(Slices, DS, MyN, tempUserCode, UseSlopeCodeB, tmpCode)
                    MP_LoadsAddQX_MFX(MyN, nSide, DS.LineLoads, DS.Surcharges, Slices, DS, tmpCode, UseDef, UserSoilCase1, SLP, y3Dmin, y3Dmax)
                    MP_PlaceSupportFxFyMXY(Me, DS, MyN, tempUserCode, MySoils, MyB, SS, UseCustomLineMode, UseSlopeCodeB)
                    If nN >= 0 Then MP_PlaceSoilNailFxFyMXY(Me, DS, MyN, tempUserCode, MySoils, MyB, SS, MOB_FACTOR, NailsAreInteresectedB)
                    If DS.SoilNailFacings IsNot Nothing Then MP_PlaceSoilNailFacingFxFyMXY(Me, DS, MyN, tempUserCode, MySoils, MyB, SS)
                    If nR >= 0 Then MP_PlaceSoilReinforcementsFxFyMXY(Me, DS, MyN, tempUserCode, MySoils, MyB, SS)
                    MP_PlaceActiveWallFxFyMXY(Me, DS, MyN, tempUserCode, MySoils, MyB, SS, SLP, UseSlopeCodeB)
                    MP_CalculateMXwater(Me)
                    Slope_MorgensternPrice(MyN, DS, Me, SS, MyB, nSide, SLP, y3Dmin, y3Dmax, DS.ProjectInfo.UnitSystem, MySoils, tempUserCode, SS.Type = 3)
                Else
                    '==== Bishop: external moments about the centre SLP
                    MexternalLOADS = MQX_Loads(DS, MyN, tmpCode, Me, SLP, UseDef, UserSoilCase1, False, 1.0, y3Dmin, y3Dmax)
                    If DS.Stages(MyN).EQ_Use Then MexternalEQK = M_seismic_AX(Me, SLP.Y, True, nSide)
                    Mexternal = MexternalLOADS + MexternalEQK

                    MexternalSupports = Mresist_Supports(MyN, DS, nSide, Me, SS, SLP, MySoils, MyB, tempUserCode, R, UseCustomLineMode, UseSlopeCodeB)
                    If nN >= 0 Then MexternalSupports += Bishop_PlaceSoilNailFxFyMXY(Me, DS, MyN, tempUserCode, MySoils, MyB, SS, SLP, MOB_FACTOR, NailsAreInteresectedB)
                    If DS.SoilNailFacings IsNot Nothing Then MexternalSupports += Mresist_SoilNailFacigns(DS, MyN, SLP, tempUserCode)
                    If nR >= 0 Then MP_PlaceSoilReinforcementsFxFyMXY(Me, DS, MyN, tempUserCode, MySoils, MyB, SS)

                    MexternalWalls = MresistWalls(MyN, nSide, SS, Me, SLP, R, DS, FXresistWalls, tempUserCode, MyB, MySoils, UseSlopeCodeB)
                    MomentForces_VerticalEndSoilForces(SS, DS.Stages(MyN), MyN, Me, DS.Water(nW), MyB, DS.MyWall(nW), MySoils, tempUserCode, DS, UseCustomLineMode, UseSlopeCodeB, SLP)

                    Slope_Bishop(MyN, DS, Me, SS, MyB, nSide, SLP, y3Dmin, y3Dmax, DS.ProjectInfo.UnitSystem, MySoils, tempUserCode)
                End If
                ' A non-finite or non-positive factor is not a result.
                If FSrotExists AndAlso (Double.IsNaN(FSrot) OrElse Double.IsInfinity(FSrot) OrElse FSrot <= 0) Then FSrotExists = False
            Catch ex As Exception
                FSrotExists = False
            End Try
        End Sub

        ''' <summary>
        ''' Each custom slope surface of stage MyN is analysed on a copy; the one with the lowest FS
        ''' is kept on this surface.
        ''' </summary>
        Private Sub AnalyzeCustomSurfacesOfStage(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef tempUserCode As General_SoilCode,
                                                 ByRef DR_Side As Integer, ByRef MyB As Boring, ByRef MySoils() As Soil, ByRef SS As SlopeSearch, ByRef SLP As SlopePoint,
                                                 ByRef R As Double, ByRef Windex As Integer, ByRef UserSoilCase1 As Integer, ByRef Xground() As Double, ByRef Zground() As Double, ByRef UseCustomLineMode As Boolean,
                                                 ByRef PwedgeL As Dpoint, ByRef PwedgeR As Dpoint, ByRef AngleAct As Double, ByRef AnglePas As Double,
                                                 ByRef UseSlopeCodeB As Boolean, ByRef y3Dmin As Double, ByRef y3Dmax As Double, ByVal MOB_FACTOR As Double, ByRef NailsAreInteresectedB As Boolean)
            Dim k As Integer, FSmin As Double = Double.MaxValue, tNails As Boolean
            If DS.Stages(MyN).CustomSlopeSurface Is Nothing Then Exit Sub
            For k = 0 To DS.Stages(MyN).CustomSlopeSurface.GetUpperBound(0)
                Dim CS As SurfaceLine = DS.Stages(MyN).CustomSlopeSurface(k)
                If CS Is Nothing OrElse CS.PT Is Nothing Then Continue For
                Dim T As New SlidingSurface
                tNails = False
                T.AnalyzeSlopeStabilityCase(MyN, DS, tempUserCode, DR_Side, MyB, MySoils, SS, SLP, R, Windex, UserSoilCase1, Xground, Zground, UseCustomLineMode,
                                            PwedgeL, PwedgeR, AngleAct, AnglePas, CS, UseSlopeCodeB, y3Dmin, y3Dmax, MOB_FACTOR, tNails)
                If T.FSrotExists AndAlso T.FSrot < FSmin Then
                    FSmin = T.FSrot
                    Copy(T, Me)
                    CopySlices(T, Me)
                    Me.DR_Side = T.DR_Side
                    Me.FXresistWalls = T.FXresistWalls
                    NailsAreInteresectedB = tNails
                End If
            Next
        End Sub

        ''' <summary>
        ''' Stores the outline of surface S (ground at its left end, the slice bases, ground at its
        ''' right end) in the intermediate surface line L, with its factor of safety FS in
        ''' Property1(0) for the coloured drawing of the intermediate surfaces.
        ''' </summary>
        Public Sub PassSlicesToTemporarySurface(ByVal S As SlidingSurface, ByRef L As SurfaceLine, ByRef FS As Double)
            Dim i As Integer, n As Integer
            If S Is Nothing OrElse S.Slices Is Nothing OrElse L Is Nothing Then Exit Sub
            n = S.Slices.GetUpperBound(0)
            ReDim L.PT(n + 3)
            L.PT(0).X = S.Slices(0).Xs1
            L.PT(0).Y = S.Slices(0).ZT1
            L.PT(1).X = S.Slices(0).Xs1
            L.PT(1).Y = S.Slices(0).Zs1
            For i = 0 To n
                L.PT(i + 2).X = S.Slices(i).Xs2
                L.PT(i + 2).Y = S.Slices(i).Zs2
            Next
            L.PT(n + 3).X = S.Slices(n).Xs2
            L.PT(n + 3).Y = S.Slices(n).ZT2
            If L.Property1 Is Nothing Then L.ResetPropertyNamesIndexST(0)
            L.Property1(0) = FS
        End Sub

    End Class

End Module
