' Works out how far down a retaining wall passes its passive soil reaction in one stage, and adds
' up resisting and driving quantities over the slices of a sliding surface. WallTranferLength
' builds a stiffness profile along the wall from the base wall and its active wall elements, and
' uses CalcTransferLengthGeneral to turn it into a limiting elevation. The slice-summing functions
' read and write the shared Slices array, so the normal reactions they store are what the base
' friction sum later uses. DetermineSoilNailMobilizationFactor reruns the analysis on a copy of
' the surface with lower mobilization to find the factor that brings FSrot to 1.
' CustomSurface_HorizontalForce builds slices on a custom failure path, then sets sums, angles and
' interslice ratios in that order before IterateSlicesX carries the force balance from one end of
' the surface to the other.
Option Strict Off
Option Explicit On

Imports NORNETO.ModBorings
Imports NORNETO.MODsoils
Imports NORNETO.MOD_SoilCodes

Partial Module MOD_SlopeStabl


    Partial Public Class SlidingSurface

        ''' <summary>
        ''' Returns the stage's wall bottom elevation unless Zcut lies above it. Otherwise each wall
        ''' node from index mbeA to the last, if above the bottom, gets a transfer length Lu from
        ''' its inertia and subgrade modulus. The result is the largest of the bottom elevation and
        ''' every such node's (lower of node elevation and excavation) minus Lu.
        ''' </summary>
        Public Function WallTranferLength(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef iW As Integer, ByRef Zcut As Double, ByRef MyB As ModBorings.Boring, ByRef MySoils() As MODsoils.Soil, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef UseSlopeCodeB As Boolean)
            Dim StageTopY As Double
            Dim StageBottomY As Double
            Dim StageExcavationY As Double
            Dim MyMSG As String
            Dim Iner1_nSlice As Integer
            Dim nElem As Integer
            Dim nnSlice As Integer
            Dim MyEA1 As Double
            Dim IneR1_Th As Double
            Dim IneR0 As Double
            Dim FS As Double
            Dim Iner1() As Double
            Dim DM1() As Double
            Dim D1() As Double
            Dim SoilK() As Double
            Dim ElemE() As Double
            Dim ElemTh() As Double
            Dim ElemIner() As Double
            Dim ElemTop() As Double
            Dim ElemBottom() As Double
            Dim MyWindex() As Boolean
            Dim TMPstr() As String
            Dim IWallE As Integer
            Dim mbeA As Integer
            Dim M_ReportThisN As Integer
            Dim MySoil1 As MODsoils.Soil
            Dim CheckDN As Double
            Dim WidthT As Double
            Dim D01 As Double
            Dim Y_bottom As Double
            Dim MaterialSize As String

            ' iW 0 reads Stages and iW 1 reads StagesR; any other value leaves both elevations at
            ' 0.
            If iW = 0 Then
                StageTopY = DS.Stages(MyN).WallTopActive
                StageBottomY = DS.Stages(MyN).WallBottomActive
            ElseIf iW = 1 Then
                StageTopY = DS.StagesR(MyN).WallTopActive
                StageBottomY = DS.StagesR(MyN).WallBottomActive
            End If
            Select Case iW
                Case 0
                    ' The excavation level is the lower of the last SurfaceL point and the first
                    ' SurfaceR point of the stage.
                    StageExcavationY = Math.Min(DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).Y, DS.Stages(MyN).SurfaceR(0).Y)
                Case 1
                    StageExcavationY = Math.Min(DS.StagesR(MyN).SurfaceL(DS.StagesR(MyN).SurfaceL.GetUpperBound(0)).Y, DS.StagesR(MyN).SurfaceR(0).Y)
            End Select
            WallTranferLength = StageBottomY
            ' When Zcut is at or below the stage bottom, nothing else is computed and the bottom
            ' elevation is the result.
            If Zcut <= StageBottomY Then Exit Function
            ' MyEA1 is filled through ByRef with the base wall's modulus. It is later the modulus
            ' in the transfer length and the divisor that converts element inertias to the base
            ' material.
            Call WINPARA_SetDefaultWallMaterial(DS.MyWall(iW), iW, MaterialSize, MyEA1, ModMain.Concrete, ModMain.Steel)
            IneR1_Th = PAR_GEN_WALL_TH(DS.MyWall(iW), MyEA1, DS.ProjectInfo.UnitSystem, DS.ProjectInfo, MyMSG, vbTab)
            ' Inertia per unit width of a rectangular section of thickness IneR1_Th, e.g. 0.6
            ' gives 0.216/12 = 0.018.
            IneR0 = (IneR1_Th ^ 3) / 12
            FS = DS.MyWall(iW).S
            mbeA = DS.MyWall(iW).iExc(MyN)
            ' If Zcut lies between the stage bottom and the elevation at the excavation index, the
            ' scan starts at the node found at Zcut instead.
            If Zcut < DS.MyWall(iW).EL(mbeA) And Zcut > StageBottomY Then mbeA = ModMain.Find_iAtEL(DS.MyWall(iW), Zcut)
            Iner1_nSlice = DS.MyWall(iW).EL.GetUpperBound(0)
            ReDim Iner1(Iner1_nSlice)
            ReDim DM1(Iner1_nSlice)
            ReDim D1(Iner1_nSlice)
            ReDim SoilK(Iner1_nSlice)
            ' Base wall inertia goes only to nodes within Top down to Top - L, and only when the
            ' wall is active in stage MyN. Nodes outside keep 0 and get stiffness only from wall
            ' elements.
            If DS.MyWall(iW).IsActive(MyN) = True Then
                Y_bottom = DS.MyWall(iW).Top - DS.MyWall(iW).L
                For IWallE = mbeA To Iner1_nSlice
                    If DS.MyWall(iW).EL(IWallE) <= DS.MyWall(iW).Top And DS.MyWall(iW).EL(IWallE) >= Y_bottom Then Iner1(IWallE) = IneR0
                Next
            End If

            ' D01 is spacing over three widths, capped at 1: S=2, W=1 gives 0.667 and S=4, W=1
            ' gives 1.333, cut to 1. Types 1, 4, 5, 6 and 7 use a fixed 0.33 and take the spacing
            ' as width.
            Select Case DS.MyWall(iW).WallType
                Case 0
                    WidthT = DS.MyWall(iW).W
                    ' Type 0 without reinforcement takes its width from the beam dimension D,
                    ' scaled by ConvDX.
                    If DS.MyWall(iW).UseReinforcement = False Then WidthT = DS.MyWall(iW).Beam.D * DS.ProjectInfo.ConvDX
                    D01 = DS.MyWall(iW).S / (3 * WidthT)
                    D01 = Math.Min(D01, 1)
                Case 1, 4, 5, 6, 7
                    D01 = 0.33
                    WidthT = DS.MyWall(iW).S
                Case 2, 3
                    WidthT = DS.MyWall(iW).W
                    D01 = DS.MyWall(iW).S / (3 * WidthT)
                    D01 = Math.Min(D01, 1)
            End Select

            If DS.WallElements IsNot Nothing Then
                nElem = DS.WallElements.GetUpperBound(0)
                ReDim ElemE(nElem)
                ReDim ElemTh(nElem)
                ReDim ElemIner(nElem)
                ReDim MyWindex(nElem)
                ReDim ElemTop(nElem)
                ReDim ElemBottom(nElem)
                ReDim TMPstr(nElem)
                For nnSlice = 0 To nElem
                    ' Only elements active in stage MyN and attached to this wall add stiffness.
                    If DS.WallElements(nnSlice).IsActive(MyN) = True And DS.WallElements(nnSlice).WallIndex = iW Then
                        MyWindex(nnSlice) = True
                        ElemTop(nnSlice) = DS.WallElements(nnSlice).Top
                        ElemBottom(nnSlice) = DS.WallElements(nnSlice).Bottom
                        Call WINPARA_SetDefaultWallMaterial(ModMain.WallSections(DS.WallElements(nnSlice).WallProperty(MyN)), iW, TMPstr(nnSlice), ElemE(nnSlice), ModMain.Concrete, ModMain.Steel)
                        ElemTh(nnSlice) = PAR_GEN_WALL_TH(ModMain.WallSections(DS.WallElements(nnSlice).WallProperty(MyN)), ElemE(nnSlice), DS.ProjectInfo.UnitSystem, DS.ProjectInfo, MyMSG, vbTab)
                        ' Element inertia is scaled by its modulus ratio to MyEA1 so that it can
                        ' be added to the base inertia. A thickness of 0.3 with twice the modulus
                        ' gives 0.027*2/12 = 0.0045.
                        ElemIner(nnSlice) = ((ElemTh(nnSlice) ^ 3) * ElemE(nnSlice)) / (12 * MyEA1)
                        For IWallE = mbeA To Iner1_nSlice
                            ' Overlapping elements covering the same node all add to that node's
                            ' inertia.
                            If DS.MyWall(iW).EL(IWallE) <= DS.WallElements(nnSlice).Top And DS.MyWall(iW).EL(IWallE) >= DS.WallElements(nnSlice).Bottom Then Iner1(IWallE) += ElemIner(nnSlice)
                        Next
                    End If
                Next
            End If

            ' -1 marks that no node raised the limit above the stage bottom, and the report below
            ' is then skipped.
            M_ReportThisN = -1
            CheckDN = StageBottomY

            'SoilK=subgrade modulus
            WidthT = WidthT * DS.ProjectInfo.ConvLD

            For IWallE = mbeA To Iner1_nSlice
                If DS.MyWall(iW).EL(IWallE) > StageBottomY Then
                    MySoil1 = SoilAt_XYZ(MyN, DS.MyWall(iW).X, DS.MyWall(iW).EL(IWallE), DS, MyB, MySoils, tempUserCode, True, DS.UseCustomLineMode, UseSlopeCodeB, False)
                    ' The nail subgrade modulus is used when positive; otherwise the soil modulus
                    ' E stands in for it.
                    SoilK(IWallE) = MySoil1.Ks_Nails
                    If SoilK(IWallE) <= 0 Then SoilK(IWallE) = MySoil1.E
                    ' The modulus is reduced by D01 and divided by the code's Ks factor: 20000 *
                    ' 0.5 / 2 = 5000.
                    SoilK(IWallE) = SoilK(IWallE) * (D01 / tempUserCode.S(0).F_EksB)
                    ' Inertia per unit width is multiplied by the wall spacing and then converted
                    ' by ConvLD to the fourth power before use.
                    Iner1(IWallE) = Iner1(IWallE) * FS
                    Iner1(IWallE) = Iner1(IWallE) * (DS.ProjectInfo.ConvLD ^ 4)
                    D1(IWallE) = CalcTransferLengthGeneral(Iner1(IWallE), SoilK(IWallE), MyEA1, WidthT, DS.ProjectInfo)
                    ' The node elevation is capped at the excavation level before Lu is
                    ' subtracted, so nodes above the excavation are measured from the excavation.
                    DM1(IWallE) = Math.Min(DS.MyWall(iW).EL(IWallE), StageExcavationY) - D1(IWallE)
                    ' The comparison is strict, so a later node with an equal limit does not
                    ' replace the reported node.
                    If DM1(IWallE) > CheckDN Then
                        CheckDN = Math.Max(CheckDN, DM1(IWallE))
                        M_ReportThisN = IWallE
                    End If
                End If
            Next

            If M_ReportThisN >= 0 Then
                IWallE = M_ReportThisN
                ' The message describes the node that set the final limit, using its inertia,
                ' modulus and Lu.
                MyMSG = "Wall passive forces for wall " & iW & " limited to elevation " & Math.Round(CheckDN, 3) & " " & DS.ProjectInfo.UnitL & vbCrLf
                MyMSG &= "Wall Inertia = " & Math.Round(Iner1(IWallE), 4) & DS.ProjectInfo.UnitI & vbCrLf
                MyMSG &= "Subgrade modulus Ks = " & Math.Round(SoilK(IWallE), 2) & DS.ProjectInfo.UnitF & "/" & DS.ProjectInfo.UnitL & "3" & vbCrLf
                MyMSG &= "   safety factor on Ks FS_Ks=" & tempUserCode.S(0).F_EksB & vbCrLf
                MyMSG &= "  Lu=" & Math.Round(D1(IWallE), 3) & DS.ProjectInfo.UnitL & vbCrLf
                Call MyScratch.WriteMSG(MyMSG)
            End If
            WallTranferLength = CheckDN
        End Function

        ''' <summary>
        ''' Gives the characteristic length of a beam on an elastic foundation, (4 E I / (Ks
        ''' D))^0.25, after converting width, modulus and inertia by the project factors. With
        ''' E=30e6, I=0.0054, Ks=5000, D=1 and unit factors: 648000/5000 = 129.6, whose fourth root
        ''' is about 3.37.
        ''' </summary>
        Public Function CalcTransferLengthGeneral(ByRef Ixx1 As Double, ByRef MyKs As Double, ByRef E1 As Double, ByRef D As Double,
                                                    ByRef MyI As MODprojectInfo.ProjectInformation) As Double
            Dim Dx1 As Double
            Dim Ex1 As Double
            Dim I1 As Double
            Dx1 = D * MyI.ConvDX
            Ex1 = E1 * MyI.ConvE
            I1 = Ixx1 * (MyI.ConvDX ^ 4)
            CalcTransferLengthGeneral = (((4 * Ex1 * I1) / (MyKs * Dx1)) ^ (0.25))
        End Function

        ''' <summary>
        ''' Adds each slice's side resistance and collects its cohesion and friction parts through
        ''' Tc and Tfriction. ReportTwoSides doubles all three. If an exception occurs, the sums
        ''' gathered so far are what is returned.
        ''' </summary>
        Public Function IntegrateSideResistance(ByRef UseSVmax As Boolean, ByRef SVmax As Double, ByRef Cred As Double, ByRef ReportTwoSides As Boolean, ByRef Tc As Double, ByRef Tfriction As Double) As Double
            Dim Tcx As Double
            Dim TFriction_x As Double
            Dim nSlice As Integer
            Tc = 0
            Tfriction = 0
            Try
                For nSlice = 0 To Slices.GetUpperBound(0)
                    Tcx = 0
                    TFriction_x = 0
                    ' The per-slice outputs are zeroed before each call, so each slice's parts are
                    ' added exactly once.
                    IntegrateSideResistance = IntegrateSideResistance + Slices(nSlice).IntegrateSideResistance(UseSVmax, SVmax, Cred, TFriction_x, Tcx)
                    Tc += Tcx
                    Tfriction += TFriction_x
                Next
                If ReportTwoSides Then
                    IntegrateSideResistance = IntegrateSideResistance * 2
                    Tc = Tc * 2
                    Tfriction = Tfriction * 2
                End If
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' Cohesion acts along the inclined base length DX/|cos an|. With DX=1, an=30° and c=10 the
        ''' slice gives 1/0.866*10 = 11.55. The total is then multiplied by MyWidth.
        ''' </summary>
        Public Function IntegrateBaseCohesion(ByRef MyWidth As Double) As Double
            Dim nSlice As Integer
            Try
                For nSlice = 0 To Slices.GetUpperBound(0)
                    IntegrateBaseCohesion = IntegrateBaseCohesion + ((Slices(nSlice).DX / Math.Abs(Math.Cos(Slices(nSlice).an))) * Slices(nSlice).c)
                Next
            Catch ex As Exception
            End Try
            IntegrateBaseCohesion = IntegrateBaseCohesion * MyWidth
        End Function

        ''' <summary>
        ''' Sums N*tan(FR), with FR in radians as Math.Tan expects, using whatever N the slices
        ''' hold, for example the values stored by IntergrateAndCalculateNormalReactions.
        ''' </summary>
        Public Function IntegrateBaseFrictionalResistance(ByRef MyWidth As Double) As Double
            Dim nSlice As Integer
            Try
                For nSlice = 0 To Slices.GetUpperBound(0)
                    IntegrateBaseFrictionalResistance = IntegrateBaseFrictionalResistance + Slices(nSlice).N * Math.Tan(Slices(nSlice).FR)
                Next
            Catch ex As Exception
            End Try
            IntegrateBaseFrictionalResistance = IntegrateBaseFrictionalResistance * MyWidth
        End Function

        ''' <summary>
        ''' Each slice adds its vertical and horizontal sums times |sin an|, so the sign of the base
        ''' inclination does not change the contribution.
        ''' </summary>
        Public Function IntegrateDrivingForcesInSliceDirection(ByRef MyWidth As Double) As Double
            Dim nSlice As Integer
            Try
                For nSlice = 0 To Slices.GetUpperBound(0)
                    IntegrateDrivingForcesInSliceDirection = IntegrateDrivingForcesInSliceDirection + Slices(nSlice).SUM_FY * Math.Abs(Math.Sin(Slices(nSlice).an)) + Slices(nSlice).SFX * Math.Abs(Math.Sin(Slices(nSlice).an))
                Next
            Catch ex As Exception
            End Try
            IntegrateDrivingForcesInSliceDirection = IntegrateDrivingForcesInSliceDirection * MyWidth
        End Function

        ''' <summary>
        ''' Stores each slice's normal reaction from CalculateQn back into N, first clamping it at
        ''' zero so that no base tension is carried into later sums.
        ''' </summary>
        Public Function IntergrateAndCalculateNormalReactions(ByRef MyWidth As Double) As Double
            Try
                For nSlice As Integer = 0 To Slices.GetUpperBound(0)
                    Slices(nSlice).N = Slices(nSlice).CalculateQn(Slices(nSlice))
                    Slices(nSlice).N = Math.Max(Slices(nSlice).N, 0)
                    IntergrateAndCalculateNormalReactions += Slices(nSlice).N
                Next
            Catch ex As Exception
            End Try
            IntergrateAndCalculateNormalReactions = IntergrateAndCalculateNormalReactions * MyWidth
        End Function

        Public Sub CalculateSoilNailPlateMoments(ByRef DS As DesignSection, ByRef MyN As Integer)
            If DS.SoilNails Is Nothing Then Exit Sub
            Try
                Dim nNail As Integer
                For nNail = 0 To DS.SoilNails.GetUpperBound(0)
                    If DS.SoilNails(nNail).IsActive(MyN) = True Then
                    End If
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Runs only when the search asks for mobilization from iteration. It gets a mobilization
        ''' factor and, for intersected nails, raises each nail's mobilized force to NailForces
        ''' times that factor if larger. New maxima and their factor are recorded in the design
        ''' section per intersection index and stage. Any error jumps to the end, keeping updates
        ''' already made.
        ''' </summary>
        Public Sub CallSoilNailMobilization(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef tempUserCode As General_SoilCode,
                                                    ByRef DR_Side As Integer, ByRef MyB As ModBorings.Boring, ByRef MySoils() As Soil, ByRef SS As SlopeSearch, ByRef SLP As SlopePoint,
                                                    ByRef R As Double, ByRef Windex As Integer, ByRef UserSoilCase1 As Integer, ByRef Xground() As Double, ByRef Zground() As Double, ByRef UseCustomLineMode As Boolean,
                                                    ByRef PwedgeL As Dpoint, ByRef PwedgeR As Dpoint, ByRef AngleAct As Double, ByRef AnglePas As Double, ByRef CustomFailureSurface As ModBorings.SurfaceLine, ByRef UseSlopeCodeB As Boolean, ByRef y3Dmin As Double, ByRef y3Dmax As Double, ByRef NailsAreInteresectedB As Boolean)

            On Error GoTo L0
            Dim DeltaMob As Double
            Dim nNail As Integer
            DeltaMob = 1

            If SS.SoilNails_CalculateMobilizationFromIteration = False Then Exit Sub
            DeltaMob = DetermineSoilNailMobilizationFactor(MyN, DS, tempUserCode, DR_Side, MyB, MySoils, SS, SLP, R, Windex, UserSoilCase1, Xground, Zground, UseCustomLineMode,
                                                           PwedgeL, PwedgeR, AngleAct, AnglePas, CustomFailureSurface, UseSlopeCodeB, y3Dmin, y3Dmax, NailsAreInteresectedB)
            If NailsAreInteresectedB = False Then Exit Sub
            For nNail = 0 To NailForces.GetUpperBound(0)
                NailForcesMOB(nNail) = Math.Max(NailForcesMOB(nNail), NailForces(nNail) * DeltaMob)
                ' Only nails with positive force and a non-negative NailIint update the stored
                ' values; NailIint selects the first index of FXmobilized and MOB_Factor.
                If NailForces(nNail) > 0 And NailIint(nNail) >= 0 Then
                    If NailForcesMOB(nNail) > DS.SoilNails(nNail).FXmobilized(NailIint(nNail), MyN) Then
                        DS.SoilNails(nNail).FXmobilized(NailIint(nNail), MyN) = NailForcesMOB(nNail)
                        DS.SoilNails(nNail).MOB_Factor(NailIint(nNail), MyN) = DeltaMob
                    End If
                End If
            Next
L0:
        End Sub

        ''' <summary>
        ''' With no intersected nails the result is the minimum factor. With FSrot at or below 1 it
        ''' is 1. Otherwise a copy of the surface is reanalysed at mobilization 0.95, 0.90 and so on
        ''' until its FSrot drops to 1 or below. Every exit then clamps the result to at least the
        ''' minimum.
        ''' </summary>
        Public Function DetermineSoilNailMobilizationFactor(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef tempUserCode As General_SoilCode,
                                                    ByRef DR_Side As Integer, ByRef MyB As ModBorings.Boring, ByRef MySoils() As Soil, ByRef SS As SlopeSearch, ByRef SLP As SlopePoint,
                                                    ByRef R As Double, ByRef Windex As Integer, ByRef UserSoilCase1 As Integer, ByRef Xground() As Double, ByRef Zground() As Double, ByRef UseCustomLineMode As Boolean,
                                                    ByRef PwedgeL As Dpoint, ByRef PwedgeR As Dpoint, ByRef AngleAct As Double, ByRef AnglePas As Double, ByRef CustomFailureSurface As ModBorings.SurfaceLine, ByRef UseSlopeCodeB As Boolean, ByRef y3Dmin As Double, ByRef y3Dmax As Double, ByRef NailsAreInteresectedB As Boolean) As Double
            Dim SurfaceMobCheck As New SlidingSurface
            Dim DF As Double
            Dim MobPrev As Double
            Dim DFstep As Double
            Dim DF_0 As Double
            Dim DF_1 As Double
            DetermineSoilNailMobilizationFactor = 0.0
            If NailsAreInteresectedB = False Then GoTo L0
            DetermineSoilNailMobilizationFactor = 1.0
            If FSrot <= 1 Then GoTo L0
            ' Reanalysis runs on a copy, so this surface's slices and FSrot are left unchanged.
            SurfaceMobCheck.Copy(Me, SurfaceMobCheck)
            DF_0 = FSrot
            DFstep = 0.05
            MobPrev = 1
            DF_1 = MobPrev
            Do
                DF_1 += (-DFstep)
                SurfaceMobCheck.AnalyzeSlopeStabilityCase(MyN, DS, tempUserCode, DR_Side, MyB, MySoils, SS, SLP, R, Windex, UserSoilCase1, Xground, Zground, UseCustomLineMode, PwedgeL, PwedgeR, AngleAct, AnglePas, CustomFailureSurface, UseSlopeCodeB, y3Dmin, y3Dmax, DF_1, True)
                DF = SurfaceMobCheck.FSrot
                If DF <= 1 Then
                    ' The factor comes from Find_VALinBetweenX with target 1 and the last two
                    ' steps, (DF, DF_1) and (DF_0, MobPrev), between which FS crossed 1.
                    DetermineSoilNailMobilizationFactor = Find_VALinBetweenX(1, DF, DF_1, DF_0, MobPrev)
                    ' The result is moved toward 1 by the interaction factor: 0.6 with a factor of
                    ' 0.5 becomes 0.6 + 0.4*0.5 = 0.8.
                    DetermineSoilNailMobilizationFactor += (1.0 - DetermineSoilNailMobilizationFactor) * SS.SoilNails_MobilizationInteractionFactor
                    Exit Do
                End If
                If DF_1 <= 0 Then Exit Do
                ' The minimum is given in percent, so 20 stops the stepping at 0.2 and returns
                ' 0.2.
                If DF_1 <= (SS.SoilsNails_MinMobilizationFactor / 100) Then
                    DetermineSoilNailMobilizationFactor = SS.SoilsNails_MinMobilizationFactor / 100
                    Exit Do
                End If
                MobPrev = DF_1
                DF_0 = DF
            Loop
L0:
            DetermineSoilNailMobilizationFactor = Math.Max(DetermineSoilNailMobilizationFactor, SS.SoilsNails_MinMobilizationFactor / 100)
        End Function

        ''' <summary>
        ''' Builds slices along the custom failure path, with extra vertices at distinct water
        ''' levels and optional vertical surcharges. It then balances the slices from one end to get
        ''' the horizontal interslice force at the end where the force acts. Ti, FwaterX and ZwaterX
        ''' return the shear, water force and water elevation on that end face.
        ''' </summary>
        Public Function CustomSurface_HorizontalForce(ByRef ForceIsOnLeftB As Boolean, ByRef ForceIsActiveB As Boolean, ByVal tanD As Double,
                                                      ByVal MyN As Integer, ByRef DS As DesignSection, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode,
                                                      ByRef MyB As ModBorings.Boring, ByRef MySoils() As Soil, ByRef SS As SlopeSearch, ByRef SLP As SlopePoint,
                                                      ByRef R As Double, ByRef Windex As Integer, ByRef UserSoilCase1 As Integer, ByRef Xground() As Double, ByRef Zground() As Double, ByRef UseCustomLineMode As Boolean,
                                                      ByRef CustomFailureSurface As ModBorings.SurfaceLine, ByRef UseSlopeCodeB As Boolean, ByRef y3Dmin As Double, ByRef y3Dmax As Double,
                                                      ByRef OptUseEQK As Boolean, ByRef OptIncludeSurchargesY As Boolean, ByRef OptIncludeSurchargesX As Boolean,
                                                      ByRef Ti As Double, ByRef FwaterX As Double,
                                                      ByRef ZwaterX As Double, ByRef OptionIncludeWaterOnSidesB As Boolean) As Double
            Dim tmpCode As General_SoilCode
            Dim nn As Integer = 1
            ReDim tmpCode.S(0)
            Dim M As Integer
            Dim IteratedHorizontalForce As Double
            Dim UseDef As Boolean
            ' tmpCode carries only the single slope code case selected for this stage, and it is
            ' what Qy_Slice receives.
            tmpCode.S(0) = ReturnSlopeCodeCase(MyN, tempUserCode, UserSoilCase1, DS, SS, UseDef)
            Dim Xpath1() As Double
            Dim Ypath1() As Double
            Dim Zmax As Integer = CustomFailureSurface.PT.GetUpperBound(0)

            ReDim Xpath1(Zmax)
            ReDim Ypath1(Zmax)
            For M = 0 To Zmax
                Xpath1(M) = CustomFailureSurface.PT(M).X
                Ypath1(M) = CustomFailureSurface.PT(M).Y
            Next

            Dim PathElev As Double
            ' With no custom water surface, a path point is inserted at each distinct water level,
            ' raised by 0.0001. Levels equal to ones already inserted are skipped.
            If DS.Water(0).UseCustomSurface(MyN) = False Then

                PathElev = DS.Water(0).Z(MyN) + 0.0001
                Mod_Math.Path_Insert_Xintersect(Ypath1, Xpath1, PathElev)
                If DS.Water(0).Zexc(MyN) <> DS.Water(0).Z(MyN) Then
                    PathElev = DS.Water(0).Zexc(MyN) + 0.0001
                    Call Mod_Math.Path_Insert_Xintersect(Ypath1, Xpath1, PathElev)
                End If

                ' The second water entry adds its levels only when a right wall is used and they
                ' differ from the levels already inserted.
                If DS.UseRightWall = True Then
                    If DS.Water(1).Z(MyN) <> DS.Water(0).Z(MyN) And DS.Water(1).Z(MyN) <> DS.Water(0).Zexc(MyN) Then
                        PathElev = DS.Water(1).Z(MyN) + 0.0001
                        Mod_Math.Path_Insert_Xintersect(Ypath1, Xpath1, PathElev)
                    End If
                    If DS.Water(1).Z(MyN) <> DS.Water(1).Zexc(MyN) Then
                        If DS.Water(1).Zexc(MyN) <> DS.Water(0).Z(MyN) And DS.Water(1).Zexc(MyN) <> DS.Water(0).Zexc(MyN) Then
                            PathElev = DS.Water(1).Zexc(MyN) + 0.0001
                            Mod_Math.Path_Insert_Xintersect(Ypath1, Xpath1, PathElev)
                        End If
                    End If
                End If
            End If
            ' R and DR_Side are stored on the instance before SetSlicesFromPoints builds the
            ' slices.
            Me.R = R
            Me.DR_Side = DR_Side
            SetSlicesFromPoints(MyN, DR_Side, DS, MyB, MySoils, SS, SLP, R, Windex, tempUserCode, OptionIncludeWaterOnSidesB, Xground, Zground, UseCustomLineMode, CustomFailureSurface, UseSlopeCodeB, False, 0.2, True, Xpath1, Ypath1, OptUseEQK)

            If OptIncludeSurchargesY = True Then
                Call Qy_Slice(MyN, YlimMIN, YlimMax, Me, SS, DS, tmpCode, DR_Side, 0, False, 1, UseDef, SLP)
            End If

            ' Each slice's vertical sum and its horizontal sum without supports are needed by the
            ' force balance, so both are set before the angles and iteration.
            For M = 0 To Slices.GetUpperBound(0)
                Call Slices(M).SetSumFy()
                Call Slices(M).SetSumFxNoSupports()
            Next
            'bring wall forces up from slice base
            Dim mBase As Integer = ReturnMbase(ForceIsOnLeftB, ForceIsActiveB)
            'slide arm is mbase *width/2

            tanD = Math.Abs(tanD)
            ' Base cos and sin are refreshed for all slices before the interslice ratios and the
            ' force balance use them.
            ActiveSlices_SetAngles()
            ' Type 0 applies one interslice ratio. tanD is already made positive above so that the
            ' sign comes only from the side and the active or passive case.
            SetIntersliceFunctions(0, ForceIsActiveB, ForceIsOnLeftB, tanD)

            'Iterate slices
            IteratedHorizontalForce = IterateSlicesX(ForceIsOnLeftB, mBase, 1.0, Ti)

            ' The water force and elevation are read on the same end face where the horizontal
            ' force is returned.
            If ForceIsOnLeftB = True Then
                FwaterX = Slices(0).ULF
                ZwaterX = Slices(0).Yul
            Else
                FwaterX = Slices(Slices.GetUpperBound(0)).URF
                ZwaterX = Slices(Slices.GetUpperBound(0)).Yur
            End If

            CustomSurface_HorizontalForce = IteratedHorizontalForce

        End Function

        Public Sub ActiveSlices_SetAngles()
            Dim nSlice As Integer
            For nSlice = 0 To Slices.GetUpperBound(0)
                Slices(nSlice).SetCosAnSinAn()
            Next
        End Sub

        ''' <summary>
        ''' Marches the force balance slice by slice, passing each slice's outgoing normal and shear
        ''' force on as the next slice's incoming ones. For a force on the right it runs from slice
        ''' 0 upward and returns the last slice's EiR and TR. For a force on the left it runs
        ''' downward and returns slice 0's EiL and TL.
        ''' </summary>
        Public Function IterateSlicesX(ByRef ForceIsOnLeftB As Boolean, ByRef mBase As Integer, ByRef tempFS As Double, ByRef Ti As Double) As Double
            Dim NsliceC As Integer
            Dim NsliceP As Integer
            Dim nSlice As Integer = Slices.GetUpperBound(0)
            Dim ReturnE As Double

            If ForceIsOnLeftB = False Then
                Call Slices(0).SetSliceForceBalance(mBase, tempFS, False)

                For NsliceC = 1 To nSlice
                    NsliceP = NsliceC - 1
                    Slices(NsliceC).EiL = Slices(NsliceP).EiR
                    Slices(NsliceC).TL = Slices(NsliceP).TR
                    Call Slices(NsliceC).SetSliceForceBalance(mBase, tempFS, False)
                Next
                ReturnE = Slices(nSlice).EiR
                Ti = Slices(nSlice).TR
            Else
                Call Slices(nSlice).SetSliceForceBalance(mBase, tempFS, True)
                For NsliceC = nSlice - 1 To 0 Step -1
                    NsliceP = NsliceC + 1
                    Slices(NsliceC).EiR = Slices(NsliceP).EiL
                    Slices(NsliceC).TR = Slices(NsliceP).TL
                    Call Slices(NsliceC).SetSliceForceBalance(mBase, tempFS, True)
                Next
                ReturnE = Slices(0).EiL
                Ti = Slices(0).TL
            End If
            IterateSlicesX = ReturnE
        End Function

        ''' <summary>
        ''' Gives +1 for an active force on the left or a passive force on the right, and -1 for the
        ''' other two cases. The value is passed to SetSliceForceBalance as mBase.
        ''' </summary>
        Public Function ReturnMbase(ByRef ForceIsOnLeftB As Boolean, ByRef ForceIsActiveB As Boolean) As Integer
            ReturnMbase = 0
            If ForceIsActiveB = True Then
                If ForceIsOnLeftB = True Then
                    ReturnMbase = 1
                Else
                    ReturnMbase = -1
                End If
            Else
                If ForceIsOnLeftB = True Then
                    ReturnMbase = -1
                Else
                    ReturnMbase = 1
                End If
            End If
        End Function

        ''' <summary>
        ''' MyType1 0 sets one interslice ratio on every slice; any other value leaves the slices'
        ''' MP_F_x values as they were.
        ''' </summary>
        Public Sub SetIntersliceFunctions(ByRef MyType1 As Integer, ByRef IsActiveB As Boolean, ByRef ForceIsOnLeftB As Boolean, ByRef tanD As Double)
            Select Case MyType1
                Case 0
                    SetIntersliceFunctionsOneAngle(tanD, ForceIsOnLeftB, IsActiveB)
                Case 1

            End Select
        End Sub

        ''' <summary>
        ''' Sets the same signed interslice ratio on both faces of every slice. Right side gives
        ''' +tanD when active and -tanD when passive, and left side the reverse, so tanD 0.3 on the
        ''' left and active gives -0.3.
        ''' </summary>
        Public Sub SetIntersliceFunctionsOneAngle(ByRef tanD As Double, ByRef ForceIsOnLeftB As Boolean, ByRef IsActiveB As Boolean)
            Dim nSlice As Integer
            Dim tanD1 As Double
            If ForceIsOnLeftB = False Then
                If IsActiveB = True Then
                    tanD1 = tanD
                Else
                    tanD1 = -tanD
                End If
            Else
                If IsActiveB = True Then
                    tanD1 = -tanD
                Else
                    tanD1 = tanD
                End If
            End If
            For nSlice = 0 To Slices.GetUpperBound(0)
                Slices(nSlice).MP_F_xL = tanD1
                Slices(nSlice).MP_F_xR = tanD1
            Next
        End Sub
    End Class

End Module
