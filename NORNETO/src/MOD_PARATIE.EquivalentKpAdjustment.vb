' Derives per-layer equivalent passive earth pressure coefficients for one wall side in one stage
' from a generalized passive wedge analysis. GenerateEquivalentKp builds a boring at the wall and
' prepares a scratch copy of the wall with springs, water and vertical stresses for that stage. It
' then computes the wedge force down to the base of each layer and differences consecutive values
' into per-layer forces. Each layer force becomes CV and PK coefficients directly, and a working
' Kp through ReadjustKpToMatchFX, which repeatedly calls ResetKp to rewrite spring strengths until
' the summed soil force matches. Results return through ByRef arrays, and a text log is appended
' to tempECHO.
Option Strict Off
Option Explicit On
Partial Module MOD_PARATIE
    ''' <summary>
    ''' Output arrays are indexed 1 to NPoints to match the boring's EL indices, and index 0 is
    ''' never filled. iW picks the wall: 0 uses Stages and Water(0), 1 uses StagesR and Water(1).
    ''' R_Side picks the analysed side: 1 reads SurfaceR and the right springs, -1 the left ones.
    ''' </summary>
    Public Sub GenerateEquivalentKp(ByRef MyN As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef R_Side As Integer, ByRef MyWactual As Wall, ByRef iW As Integer, ByRef KpEquivalent() As Double, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef RXpass() As Double, ByRef Xcrit() As Double, ByRef Zcrit() As Double, ByRef Cnew() As Double, ByRef OptionLimitNegativeB As Boolean, ByRef UseClayCB As Boolean, ByRef RXpassCV() As Double, ByRef RXpassPK() As Double, ByRef KpEquivalentCV() As Double, ByRef KpEquivalentPK() As Double, ByRef tempECHO As String, ByRef tempSpace As String)
        Dim Bor As ModBorings.Boring
        Dim ZC As Double
        Dim X As Double
        Dim ZSurfaceAtMyX As Double

        Dim i As Integer
        Dim BoringEL() As Double
        Dim EL() As Double
        Dim PointX() As Double, PointZ() As Double
        Dim SvP() As Double, SveP() As Double
        Dim WTEMP As Wall
        Dim iActualStage As Integer
        Dim NPoints As Integer
        Dim CrackDepth As Double
        Dim YB As Double
        Dim ElTop As Double
        Dim ElBot As Double
        Dim Fx_wedge As Double
        Dim iTOP As Integer
        Dim iBOT As Integer
        Dim iLast As Integer
        Dim iLay As Integer
        Dim Tolerance As Double
        Dim ToleranceK As Double
        Dim SoilVerticalEffective_Average As Double
        Dim Fx_wedgeCV As Double
        Dim Fx_wedgePK As Double
        Dim ToleranceX As Double
        Dim SECOND_C_RXpass As Double
        Dim SECOND_C_RXpassCV As Double
        Dim SECOND_C_RXpassPK As Double
        Dim myspace As String
        myspace = tempSpace & tempSpace
        ' The boring is built at the wall's own X, even when the wedge origin X is later moved to
        ' the first right-surface point.
        Call DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, DS.MyWall(iW).X, DS, Bor, MySoils)

        ' Tolerance is the 1% relative force band handed to ReadjustKpToMatchFX. ToleranceX lifts
        ' a wedge evaluation elevation 1e-7 above a layer boundary.
        Tolerance = 0.01
        ToleranceX = 0.0000001

        NPoints = Bor.EL.GetUpperBound(0)

        ' ReDim zero-fills every array, so a layer that is never analysed keeps RXpass, Xcrit,
        ' Zcrit and Cnew at 0.
        ReDim BoringEL(NPoints), KpEquivalent(NPoints), KpEquivalentCV(NPoints), KpEquivalentPK(NPoints), Xcrit(NPoints), Zcrit(NPoints), Cnew(NPoints), RXpass(NPoints), RXpassCV(NPoints), RXpassPK(NPoints), EL(NPoints)

        ' KpEquivalent starts at -1 and stays there for any layer that ReadjustKpToMatchFX does
        ' not set.
        For iLay = 1 To NPoints
            BoringEL(iLay) = Bor.EL(iLay)
            KpEquivalent(iLay) = -1.0
        Next iLay

        ' CrackDepth bounds the analysed zone from above: the active wall top, lowered to the
        ' ground surface beside the wall on the analysed side (first right-surface point or last
        ' left-surface point). YB, the active wall bottom, bounds it from below.
        If iW = 0 Then
            CrackDepth = DS.Stages(MyN).WallTopActive
            YB = DS.Stages(MyN).WallBottomActive
            X = DS.MyWall(0).X
            If R_Side = 1 Then
                X = DS.Stages(MyN).SurfaceR(0).X ' set it up at the first point to the right of the wall
                CrackDepth = Math.Min(CrackDepth, DS.Stages(MyN).SurfaceR(0).Y)
            Else
                CrackDepth = Math.Min(CrackDepth, DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).Y)
            End If
        ElseIf iW = 1 Then
            CrackDepth = DS.StagesR(MyN).WallTopActive
            YB = DS.StagesR(MyN).WallBottomActive
            X = DS.MyWall(1).X
            If R_Side = 1 Then
                X = DS.StagesR(MyN).SurfaceR(0).X ' set it up at the first point to the right of the wall
                CrackDepth = Math.Min(CrackDepth, DS.StagesR(MyN).SurfaceR(0).Y)
            Else
                CrackDepth = Math.Min(CrackDepth, DS.StagesR(MyN).SurfaceL(DS.StagesR(MyN).SurfaceL.GetUpperBound(0)).Y)
            End If
        End If

        If iW = 0 Then
            tempECHO = tempECHO & tempSpace & "* Passive wedge analysis is performed for left wall stage " & CStr(MyN) & " at x= " & CStr(X) & " " & DS.ProjectInfo.UnitL & vbCrLf
        ElseIf iW = 1 Then
            tempECHO = tempECHO & tempSpace & "* Passive wedge analysis is performed for right wall stage " & CStr(MyN) & " at x= " & CStr(X) & " " & DS.ProjectInfo.UnitL & vbCrLf
        End If

        tempECHO = tempECHO & myspace & "* Kp parameters here do not include modifications for design approach Driving earth and Passive resistance factors (will be applied later)" & vbCrLf

        ZC = Y_SurfaceGeneral(MyN, X, DS)
        'ZC is the elevation of the surface at X

        ZSurfaceAtMyX = -1.0

        ToleranceK = 0.05
        ' Wall data is copied using the index of the last stage, while the setup that follows uses
        ' stage MyN.
        iActualStage = DS.Stages.GetUpperBound(0)
        Try
            Call CopyWall(MyWactual, WTEMP, iActualStage, True, True, True, True, True, DS, False, 0, True, True, True, iW, True)
            ' The scratch wall gets unit factors S, Sact and Spass, so the forces compared here
            ' carry none of those factors.
            WTEMP.S = 1.0
            WTEMP.Sact = 1.0
            WTEMP.Spass = 1.0
        Catch ex As Exception
            ' If copying throws, the exception text is shown in a message box and the method
            ' continues with whatever WTEMP holds.
            MsgBox(ex.ToString)
        End Try

        ' For every wall type except 7, BL and BR of nodes 0 to Nd are set to Asin(1), which is
        ' π/2 radians.
        If WTEMP.WallType <> 7 Then
            ReDim WTEMP.BL(WTEMP.M.GetUpperBound(0))
            ReDim WTEMP.BR(WTEMP.M.GetUpperBound(0))
            For i = 0 To WTEMP.Nd
                WTEMP.BL(i) = Math.Asin(1)
                WTEMP.BR(i) = Math.Asin(1)
            Next i
        End If

        If iW = 0 Then

            ' This sequence prepares WTEMP for stage MyN. Springs are activated and given
            ' strengths, then loaded with water pressures (unless the water mode is 3) and
            ' vertical stresses, before SV_Springs, SetUp_SPRpressures and Resist_Kp set the
            ' passive spring values that ReadjustKpToMatchFX later sums.
            Call Activate_Springs(MyN, WTEMP, DS.Stages(MyN), DS, iW)
            Call SetUp_SoilSpringStrengthsOneStage(MyN, Bor, WTEMP, DS.Stages(MyN), DS.Water(0), MySoils, tempUserCode, DS, iW, False)

            If DS.Water(0).Mode(MyN) <> 3 Then
                Call Calculate_WaterPressures(MyN, WTEMP, DS.Stages(MyN), DS.Water(0), Bor, DS.ProjectInfo, MySoils, tempUserCode, DS, False)
            End If

            Call Calculate_VerticalStresses_Soil(MyN, WTEMP, Bor, DS.Stages(MyN), DS.Water(0), DS.ProjectInfo.UnitSystem, MySoils, DS.ProjectInfo, DS, iW, False, tempUserCode, True)

            Call SV_Springs(MyN, WTEMP)
            Call SetUp_SPRpressures(MyN, WTEMP, DS.Stages(MyN))
            Call Resist_Kp(MyN, WTEMP, R_Side)
        ElseIf iW = 1 Then

            ' Same sequence for the second wall, using StagesR and the second water record.
            Call Activate_Springs(MyN, WTEMP, DS.StagesR(MyN), DS, iW)
            Call SetUp_SoilSpringStrengthsOneStage(MyN, Bor, WTEMP, DS.StagesR(MyN), DS.Water(1), MySoils, tempUserCode, DS, iW, False)

            If DS.Water(1).Mode(MyN) <> 3 Then
                Call Calculate_WaterPressures(MyN, WTEMP, DS.StagesR(MyN), DS.Water(1), Bor, DS.ProjectInfo, MySoils, tempUserCode, DS, False)
            End If

            Call Calculate_VerticalStresses_Soil(MyN, WTEMP, Bor, DS.StagesR(MyN), DS.Water(1), DS.ProjectInfo.UnitSystem, MySoils, DS.ProjectInfo, DS, iW, False, tempUserCode, True)

            Call SV_Springs(MyN, WTEMP)
            Call SetUp_SPRpressures(MyN, WTEMP, DS.StagesR(MyN))
            Call Resist_Kp(MyN, WTEMP, R_Side)
        End If

        ' CALCULATE INITIAL RXpass for generalized surface profile At the first ELtop elevation at X
        If iW = 0 Then
            ' RXpass(iLay) is the wedge force evaluated at the lower boundary of layer iLay,
            ' max(YB, BoringEL(iLay+1)), and is treated below as cumulative from the top. A layer
            ' is skipped, keeping 0, when its top is not above YB or that boundary is not below
            ' CrackDepth.
            For iLay = 1 To NPoints - 1

                ElTop = Math.Max(YB, BoringEL(iLay + 1))
                If BoringEL(iLay) > YB And ElTop < CrackDepth Then
                    tempECHO = tempECHO & tempSpace & tempSpace & "*Start passive wedge analysis Layer " & CStr(iLay) & ": Top elevation= " & CStr(CrackDepth) & ", Bottom Elevation= " & CStr(BoringEL(iLay)) & vbCrLf
                    SECOND_C_RXpass = PassiveWedgeForce_AtXZ(MyN, R_Side, DS.Water(iW), X, ElTop + ToleranceX, WTEMP, DS.Stages(MyN), DS.Stages(MyN), DS.ProjectInfo.UnitSystem, MySoils, Bor, tempUserCode, DS, True, PointX, PointZ, EL, Xcrit(iLay), Zcrit(iLay), True, SvP, SveP, SECOND_C_RXpassCV, SECOND_C_RXpassPK)
                    RXpass(iLay) = SECOND_C_RXpass
                    RXpassCV(iLay) = SECOND_C_RXpassCV
                    RXpassPK(iLay) = SECOND_C_RXpassPK
                    tempECHO = tempECHO & tempSpace & tempSpace & "*End passive wedge Layer " & CStr(iLay) & ". Total wedge forces with factors RXpass = " & CStr(Math.Round(RXpass(iLay), 2)) & ", RXpassCV = " & CStr(Math.Round(RXpassCV(iLay), 2)) & ", RXpassPK = " & CStr(Math.Round(RXpassPK(iLay), 2)) & vbCrLf

                End If
            Next iLay
            ' The deepest layer has no lower boundary in the boring, so its wedge is evaluated
            ' just above the wall bottom YB.
            If BoringEL(NPoints) > YB Then
                iLay = NPoints
                tempECHO = tempECHO & tempSpace & tempSpace & "*Start passive wedge analysis Layer " & CStr(iLay) & ": Top elevation= " & CStr(CrackDepth) & ", Bottom Elevation= " & CStr(BoringEL(iLay)) & vbCrLf

                SECOND_C_RXpass = PassiveWedgeForce_AtXZ(MyN, R_Side, DS.Water(iW), X, YB + ToleranceX, WTEMP, DS.Stages(MyN), DS.Stages(MyN), DS.ProjectInfo.UnitSystem, MySoils, Bor, tempUserCode, DS, True, PointX, PointZ, EL, Xcrit(iLay), Zcrit(iLay), True, SvP, SveP, SECOND_C_RXpassCV, SECOND_C_RXpassPK)
                RXpass(iLay) = SECOND_C_RXpass
                RXpassCV(iLay) = SECOND_C_RXpassCV
                RXpassPK(iLay) = SECOND_C_RXpassPK
                tempECHO = tempECHO & tempSpace & tempSpace & "*End passive wedge Layer " & CStr(iLay) & ". Total wedge forces with factors RXpass = " & CStr(Math.Round(RXpass(iLay), 2)) & ", RXpassCV = " & CStr(Math.Round(RXpassCV(iLay), 2)) & ", RXpassPK = " & CStr(Math.Round(RXpassPK(iLay), 2)) & vbCrLf

            End If

        End If
        If iW = 1 Then
            For iLay = 1 To NPoints - 1

                ElTop = Math.Max(YB, BoringEL(iLay + 1))
                If BoringEL(iLay) > YB And ElTop < CrackDepth Then
                    tempECHO = tempECHO & tempSpace & tempSpace & "*Start passive wedge analysis Layer " & CStr(iLay) & ": Top elevation= " & CStr(CrackDepth) & ", Bottom Elevation= " & CStr(BoringEL(iLay)) & vbCrLf
                    SECOND_C_RXpass = PassiveWedgeForce_AtXZ(MyN, R_Side, DS.Water(iW), X, ElTop + ToleranceX, WTEMP, DS.StagesR(MyN), DS.Stages(MyN), DS.ProjectInfo.UnitSystem, MySoils, Bor, tempUserCode, DS, True, PointX, PointZ, EL, Xcrit(iLay), Zcrit(iLay), True, SvP, SveP, SECOND_C_RXpassCV, SECOND_C_RXpassPK)
                    RXpass(iLay) = SECOND_C_RXpass
                    RXpassCV(iLay) = SECOND_C_RXpassCV
                    RXpassPK(iLay) = SECOND_C_RXpassPK
                    tempECHO = tempECHO & tempSpace & tempSpace & "*End passive wedge Layer " & CStr(iLay) & ". Total wedge forces with factors RXpass = " & CStr(Math.Round(RXpass(iLay), 2)) & ", RXpassCV = " & CStr(Math.Round(RXpassCV(iLay), 2)) & ", RXpassPK = " & CStr(Math.Round(RXpassPK(iLay), 2)) & vbCrLf
                End If
            Next iLay
            If BoringEL(NPoints) > YB Then
                iLay = NPoints
                tempECHO = tempECHO & tempSpace & tempSpace & "*Start passive wedge analysis Layer " & CStr(iLay) & ": Top elevation= " & CStr(CrackDepth) & ", Bottom Elevation= " & CStr(BoringEL(iLay)) & vbCrLf
                ' Unlike the first-wall branch, this call evaluates at YB without the ToleranceX
                ' offset.
                SECOND_C_RXpass = PassiveWedgeForce_AtXZ(MyN, R_Side, DS.Water(iW), X, YB, WTEMP, DS.StagesR(MyN), DS.Stages(MyN), DS.ProjectInfo.UnitSystem, MySoils, Bor, tempUserCode, DS, True, PointX, PointZ, EL, Xcrit(iLay), Zcrit(iLay), True, SvP, SveP, SECOND_C_RXpassCV, SECOND_C_RXpassPK)
                RXpass(iLay) = SECOND_C_RXpass
                RXpassCV(iLay) = SECOND_C_RXpassCV
                RXpassPK(iLay) = SECOND_C_RXpassPK
                tempECHO = tempECHO & tempSpace & tempSpace & "*End passive wedge Layer " & CStr(iLay) & ". Total wedge forces with factors RXpass = " & CStr(Math.Round(RXpass(iLay), 2)) & ", RXpassCV = " & CStr(Math.Round(RXpassCV(iLay), 2)) & ", RXpassPK = " & CStr(Math.Round(RXpassPK(iLay), 2)) & vbCrLf


            End If
        End If
        'Now calculate increments of each piece of the pasive wedge force
        iLast = 0
        ' iLast advances on every pass whether or not the layer is processed, so it equals iLay
        ' inside this loop and equals NPoints after it.
        For iLay = 1 To NPoints - 1
            iLast = iLast + 1
            'FX of each piece is found by the difference at each layer
            If BoringEL(iLay) > YB And BoringEL(iLay + 1) < CrackDepth Then
                ' The layer is clipped to the band between CrackDepth and YB. For example,
                ' BoringEL 10 and 6 with CrackDepth 9 and YB 4 give ElTop 9 and ElBot 6, a
                ' thickness of 3.
                ElTop = Math.Min(BoringEL(iLay), CrackDepth)
                ElBot = Math.Max(BoringEL(iLay + 1), YB)

                iTOP = Find_iAtEL(WTEMP, ElTop)
                iBOT = Find_iAtEL(WTEMP, ElBot)

                ' Averages the vertical effective stress over nodes iTOP to iBOT on the analysed
                ' side.
                SoilVerticalEffective_Average = AverageSoilVerticalForceOnWallSide(WTEMP, MyN, iTOP, iBOT, False, R_Side, False, 0.0)
                'usage of soil stress taking the average gives results comparable to simple handcalcs

                If iLast = 1 Then
                    ' The first layer takes its cumulative force as is, and later layers take the
                    ' difference from the layer above; RXpass 50 then 130 gives 80 for layer 2.
                    ' Because skipped layers keep RXpass at 0, a layer directly below a skipped
                    ' one also takes its full cumulative force.
                    Fx_wedge = RXpass(iLast)
                    Fx_wedgeCV = RXpassCV(iLast)
                    Fx_wedgePK = RXpassPK(iLast)
                Else
                    Fx_wedge = RXpass(iLast) - RXpass(iLast - 1)
                    Fx_wedgeCV = RXpassCV(iLast) - RXpassCV(iLast - 1)
                    Fx_wedgePK = RXpassPK(iLast) - RXpassPK(iLast - 1)
                End If

                ' CV and PK coefficients come straight from CalcEquivalentK, which the log
                ' describes as force / (thickness × average vertical effective stress); 80 / (3 ×
                ' 10) gives 2.67. Only the main Kp goes through the spring iteration.
                KpEquivalentCV(iLast) = CalcEquivalentK(Fx_wedgeCV, ElTop - ElBot, SoilVerticalEffective_Average, ToleranceK)
                KpEquivalentPK(iLast) = CalcEquivalentK(Fx_wedgePK, ElTop - ElBot, SoilVerticalEffective_Average, ToleranceK)
                ' KpEquivalent and Cnew for this layer are written through ByRef by the iteration.
                ' Cnew receives the cohesion of the I-end spring at node iBOT.
                Call ReadjustKpToMatchFX(MyN, WTEMP, R_Side, iTOP, iBOT, Fx_wedge, KpEquivalent(iLast), Tolerance, Cnew(iLay), X, Xcrit(iLay), Zcrit(iLay), ZC)

            End If

        Next iLay

        ' The last layer always extends down to YB, and only this layer writes its coefficients to
        ' the log.
        iLay = NPoints
        iLast = iLast + 1
        If BoringEL(iLay) > YB Then

            ElTop = Math.Min(BoringEL(iLay), CrackDepth)
            ElBot = YB

            iTOP = Find_iAtEL(WTEMP, ElTop)
            iBOT = Find_iAtEL(WTEMP, ElBot)

            'usage of soil stress taking the average gives results comparable to simple handcalcs
            SoilVerticalEffective_Average = AverageSoilVerticalForceOnWallSide(WTEMP, MyN, iTOP, iBOT, False, R_Side, False, 0.0)

            If iLast = 1 Then
                Fx_wedge = RXpass(iLast)
                Fx_wedgeCV = RXpassCV(iLast)
                Fx_wedgePK = RXpassPK(iLast)
            Else
                Fx_wedge = RXpass(iLast) - RXpass(iLast - 1)
                Fx_wedgeCV = RXpassCV(iLast) - RXpassCV(iLast - 1)
                Fx_wedgePK = RXpassPK(iLast) - RXpassPK(iLast - 1)
            End If

            KpEquivalentCV(iLast) = CalcEquivalentK(Fx_wedgeCV, ElTop - ElBot, SoilVerticalEffective_Average, ToleranceK)
            tempECHO = tempECHO & myspace & "* Layer " & CStr(iLast) & " KpCV = DXFcv / [(ELtop - Elbot) x SVEaverage]= " & CStr(Math.Round(Fx_wedgeCV, 3)) & "/[" & CStr(Math.Round(ElTop, 3)) & " - " & CStr(Math.Round(ElBot, 3)) & ") x " & CStr(Math.Round(SoilVerticalEffective_Average, 3)) & "] = " & CStr(Math.Round(KpEquivalentCV(iLast), 4)) & vbCrLf
            KpEquivalentPK(iLast) = CalcEquivalentK(Fx_wedgePK, ElTop - ElBot, SoilVerticalEffective_Average, ToleranceK)
            tempECHO = tempECHO & myspace & "* Layer " & CStr(iLast) & " KpPK = DXFpk / [(ELtop - Elbot) x SVEaverage]= " & CStr(Math.Round(Fx_wedgePK, 3)) & "/[" & CStr(Math.Round(ElTop, 3)) & " - " & CStr(Math.Round(ElBot, 3)) & ") x " & CStr(Math.Round(SoilVerticalEffective_Average, 3)) & "] = " & CStr(Math.Round(KpEquivalentPK(iLast), 4)) & vbCrLf

            Call ReadjustKpToMatchFX(MyN, WTEMP, R_Side, iTOP, iBOT, Fx_wedge, KpEquivalent(iLast), Tolerance, Cnew(iLay), X, Xcrit(iLay), Zcrit(iLay), ZC)
            tempECHO = tempECHO & myspace & "* Layer " & CStr(iLast) & " equivalent Kp (used for non-clay layers), KpWedge = " & CStr(Math.Round(KpEquivalent(iLast), 4)) & vbCrLf

        End If

        tempECHO = tempECHO & vbCrLf

    End Sub

    ''' <summary>
    ''' FX is the target force for nodes iTOP to iBOT. KpNEW is written only on convergence, or
    ''' preset when the starting Rankine Kp is exactly 1. After 101 passes without convergence it
    ''' keeps the caller's value, which is -1 from GenerateEquivalentKp.
    ''' </summary>
    Public Sub ReadjustKpToMatchFX(ByRef MyN As Integer, ByRef MyW As Wall, ByRef MySide As Integer, ByRef iTOP As Integer, ByRef iBOT As Integer, ByRef FX As Double, ByRef KpNEW As Double, ByRef TOLERANCE As Double, ByRef CaNew As Double, ByRef MyX As Double, ByRef MyXwedge As Double, ByRef MyZwedge As Double, ByRef ZSurfaceAtMyX As Double)
        'Reads in location of MYX and gets the current soil spring strengths (either rankine or cv solution) and then adjusts Kp until sum of soil spring forces is equal to Fx (wedge)
        Dim iK As Integer
        Dim k As Integer
        Dim FxSoil As Double, FXerror As Double
        Dim Inc_KP As Double
        Dim TOLERANCEZ As Double
        Dim InitialKp As Double, InitialFx As Double
        Dim Unit_C As Double

        TOLERANCEZ = 0.01
        Inc_KP = 1
        ' Max keeps a negative iBOT from indexing the spring array. The starting Kp and cohesion
        ' come from the I-end spring at the bottom node.
        iK = Math.Max(iBOT, 0)
        k = 0

        If MySide = -1 Then
            InitialKp = Rankine_Kp(MyW.SpLI(iK).Fr(MyN), True)
            CaNew = MyW.SpLI(iK).c(MyN)

        Else
            InitialKp = Rankine_Kp(MyW.SpRI(iK).Fr(MyN), True)
            CaNew = MyW.SpRI(iK).c(MyN)

        End If

        ' InitialFx is used only for the test just below.
        InitialFx = InitialKp
        Unit_C = CaNew

        If InitialFx = 1 Then
            KpNEW = InitialKp
        End If

Search:
        'Get Force on selected Parameters of Kp
        k = k + 1

        ' Each pass reruns Resist_Kp for the node range and then sums the side's spring forces
        ' over the same nodes.
        Call Resist_Kp(MyN, MyW, MySide, iTOP, iBOT)

        FxSoil = SoilForceOnWallSide(MyW, MyN, iTOP, iBOT, False, MySide, False, 0.0)

        FXerror = FX - FxSoil
        ' Converged when FxSoil lies within ±|FX|·TOLERANCE of FX; with TOLERANCE 0.01 and FX 200,
        ' any FxSoil from 198 to 202 passes, and FX 0 needs an exact match. Inc_KP never changes
        ' from 1, so CaNew returns the starting cohesion.
        If FxSoil >= FX - Math.Abs(FX) * TOLERANCE And FxSoil <= FX + Math.Abs(FX) * TOLERANCE Then
            KpNEW = InitialKp
            CaNew = Inc_KP * Unit_C
            Exit Sub
        End If
        If k > 100 Then
            Exit Sub
        End If
        ' FXerror < 0 together with |FXerror| > FxSoil implies a negative target against a
        ' positive soil force, so Kp steps down by 0.01.
        If FxSoil > 0 And FXerror < 0 And Math.Abs(FXerror) > FxSoil Then
            InitialKp = InitialKp - TOLERANCEZ
        ElseIf FxSoil <= 0 Then
            If FX > FxSoil Then
                InitialKp = InitialKp + TOLERANCEZ
            Else
                InitialKp = InitialKp - TOLERANCEZ
            End If
        Else
            If FxSoil > 0 Then
                ' Proportional step: 1 + FXerror/FxSoil equals FX/FxSoil, so Kp 3 with FxSoil 100
                ' and FX 120 becomes 3.6.
                InitialKp = InitialKp * (1 + FXerror / FxSoil)
            End If
        End If
        ' Clamping at 0 keeps the square root in ResetKp real.
        InitialKp = Math.Max(InitialKp, 0)
        ' Writes the new strengths into the springs before the next pass sums them again.
        Call ResetKp(MyN, MyW, iTOP, iBOT, InitialKp, MySide, Inc_KP)

        GoTo Search

    End Sub
    ''' <summary>
    ''' Sets passive spring strength Sp = Kp·Sv + 2·c·√Kp·AlphaC for stage MyN over nodes iTop to
    ''' iBot on one side. Kp 4, Sv 50, c 10 and AlphaC 1 give 200 + 40 = 240.
    ''' </summary>
    Public Sub ResetKp(ByRef MyN As Integer, ByRef MyW As Wall, ByRef iTop As Integer, ByRef iBot As Integer, ByRef KpNEW As Double, ByRef SIDE As Integer, ByRef AlphaC As Double)

        Dim k As Integer
        If SIDE = -1 Then
            k = iTop
            MyW.SpLJ(k).Sp(MyN) = KpNEW * MyW.SvL(k, MyN) + 2 * MyW.SpLJ(k).c(MyN) * System.Math.Sqrt(KpNEW) * AlphaC
            For k = iTop + 1 To iBot - 1
                MyW.SpLI(k).Sp(MyN) = KpNEW * MyW.SvL(k, MyN) + 2 * MyW.SpLI(k).c(MyN) * System.Math.Sqrt(KpNEW) * AlphaC
                MyW.SpLJ(k).Sp(MyN) = KpNEW * MyW.SvL(k, MyN) + 2 * MyW.SpLJ(k).c(MyN) * System.Math.Sqrt(KpNEW) * AlphaC
            Next k
            k = iBot
            MyW.SpLI(k).Sp(MyN) = KpNEW * MyW.SvL(k, MyN) + 2 * MyW.SpLI(k).c(MyN) * System.Math.Sqrt(KpNEW) * AlphaC
        End If

        ' The right side mirrors the left, using the SpR springs and the SvR stresses.
        If SIDE = 1 Then
            k = iTop
            MyW.SpRJ(k).Sp(MyN) = KpNEW * MyW.SvR(k, MyN) + 2 * MyW.SpRJ(k).c(MyN) * System.Math.Sqrt(KpNEW) * AlphaC
            For k = iTop + 1 To iBot - 1
                MyW.SpRI(k).Sp(MyN) = KpNEW * MyW.SvR(k, MyN) + 2 * MyW.SpRI(k).c(MyN) * System.Math.Sqrt(KpNEW) * AlphaC
                MyW.SpRJ(k).Sp(MyN) = KpNEW * MyW.SvR(k, MyN) + 2 * MyW.SpRJ(k).c(MyN) * System.Math.Sqrt(KpNEW) * AlphaC
            Next k
            k = iBot
            MyW.SpRI(k).Sp(MyN) = KpNEW * MyW.SvR(k, MyN) + 2 * MyW.SpRI(k).c(MyN) * System.Math.Sqrt(KpNEW) * AlphaC
        End If

    End Sub

End Module
