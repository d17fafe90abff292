' Computes, for one stage and one wall (left or right), the cumulative active wedge force down to
' the bottom of each soil layer, then turns each layer's share of that force into equivalent earth
' pressure coefficients. A layered boring is generated at the wall position. A working copy MyW of
' the wall is then loaded with springs, soil strengths, water pressures and vertical stresses for
' that stage before any wedge is analysed. The first pass fills RXact, RXactCV and RXactPK and the
' critical wedge coordinates. The second pass takes differences of these cumulative forces layer
' by layer to get KaEquivalentCV, KaEquivalentPK and KaEquivalent, falling back to Rankine values
' for the soil at mid-layer when an increment is not positive or the adjusted Ka is negative. Each
' step appends a readable trace to tempECHO.
Imports System.Math
Imports NORNETO.ModMain
Partial Module MOD_PARATIE

  ''' <summary>
  ''' Every array argument is re-dimensioned here, so the caller's arrays are replaced and layer
  ''' results sit at indices 1 to the layer count. iW picks the left (0) or right (1) wall data set.
  ''' DR_Side is passed on to the driving and wedge routines; when it equals 1 it also moves X and
  ''' the zone top to the right-hand surface.
  ''' </summary>
  Public Sub GenerateEquivalentKa(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef DR_Side As Integer, ByRef MyWactual As Wall, ByRef iW As Integer,
      ByRef KaEquivalent() As Double, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef RXact() As Double, ByRef Xcrit() As Double, ByRef Zcrit() As Double,
      ByRef Cnew() As Double,
      ByRef OptionLimitNegativeB As Boolean, ByRef UseClayCB As Boolean,
      ByRef RXactCV() As Double, ByRef RXactPK() As Double, ByRef KaEquivalentCV() As Double, ByRef KaEquivalentPK() As Double,
      ByRef tempECHO As String, ByRef tempSpace As String)
    'DR_Side = 0 original passive wedge
    'iW = 0 left, 1 right
    Dim TAB As String = tempSpace & tempSpace

    '1   SET UP VARIABLES
    '    First copy original wall into MyW then set it up by
    '    - adding stress from stage and active spring
    '    - adding water pressures at DEEP EL if undrained Clay layers present including factors
    '    - setting and adding force from passive spring with nonzero pu
    'RXact activewedgeforce

    Dim MyB As Boring

    'wall from BORING WITH EQUIVALENT LAYER
    Call DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, DS.MyWall(iW).X, DS, MyB, MySoils)
    ' The boring's EL array is read as layer top elevations from index 1, so ELt(i+1) is the
    ' bottom of layer i and elevations fall with depth.
    Dim NLayers As Integer = MyB.EL.GetUpperBound(0)
    Dim ELt(NLayers) As Double
    'equivALENT THICKNESSES Of EACH LAYER
    ReDim RXact(NLayers)
    ' ReDim without Preserve gives fresh zero-filled arrays, so a layer the wedge pass skips keeps
    ' RXact = 0, and that zero enters the force differences below.
    ReDim RXactCV(NLayers)
    ReDim RXactPK(NLayers)
    ReDim KaEquivalent(NLayers)
    ReDim KaEquivalentCV(NLayers)
    ReDim KaEquivalentPK(NLayers)
    ReDim Xcrit(NLayers)
    ReDim Zcrit(NLayers)
    ReDim Cnew(NLayers)  'To store results of analysis
    ' eps is the tolerance handed to ReadjustKaToMatchFX. EL_eps lifts each wedge base just above
    ' the layer's lower interface, which places it inside layer i rather than on the boundary.
    Dim eps As Double = 0.01
    Dim EL_eps As Double = 0.0000001
    Dim AH2() As Double, WT2() As Double, iATAH2() As Double
    Dim AH() As Double, WT() As Double
    Dim SVacAV As Double

    '2   CALC VARIABLES
    Dim i As Integer
    ' -1 marks a coefficient not yet found. Layers outside the active zone keep it, and the
    ' negative-Ka checks after ReadjustKaToMatchFX use the same sign convention.
    For i = 1 To NLayers
      ELt(i) = MyB.EL(i)
      KaEquivalent(i) = -1
      KaEquivalentCV(i) = -1
      KaEquivalentPK(i) = -1
    Next i

    Dim WallTopActive As Double, WallBottomActive As Double, X As Double
    ' The zone limits come from the chosen wall's stage. The top is then lowered to the ground
    ' surface when the surface is lower.
    Select Case iW
      Case 0
        WallTopActive = DS.Stages(MyN).WallTopActive
        WallBottomActive = DS.Stages(MyN).WallBottomActive
        X = DS.MyWall(0).X
        ' With DR_Side = 1, the wedge origin moves to the first right-surface point and its
        ' elevation caps the zone top. Otherwise X stays at the wall and the last left-surface
        ' point caps it. Example: a stage wall top of 10 with surface Y 8.5 gives a zone top of
        ' 8.5.
        If DR_Side = 1 Then
          X = DS.Stages(MyN).SurfaceR(0).X
          WallTopActive = System.Math.Min(WallTopActive, DS.Stages(MyN).SurfaceR(0).Y)

        Else
          WallTopActive = System.Math.Min(WallTopActive, DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).Y)
        End If
      Case 1
        WallTopActive = DS.StagesR(MyN).WallTopActive
        WallBottomActive = DS.StagesR(MyN).WallBottomActive
        X = DS.MyWall(1).X
        If DR_Side = 1 Then
          X = DS.StagesR(MyN).SurfaceR(0).X
          WallTopActive = System.Math.Min(WallTopActive, DS.StagesR(MyN).SurfaceR(0).Y)

        Else
          WallTopActive = System.Math.Min(WallTopActive, DS.StagesR(MyN).SurfaceL(DS.StagesR(MyN).SurfaceL.GetUpperBound(0)).Y)
        End If
    End Select
    Dim DrSide As String = ""

    ' A zero DR_Side leaves the suffix empty, so the log line ends with no side note.
    If DR_Side < 0 Then
      DrSide = " with wedges formed on left side."
    ElseIf DR_Side > 0 Then
      DrSide = " with wedges formed on right side."
    End If
    If iW = 0 Then
      tempECHO = tempECHO & tempSpace & "* Active wedge analysis is performed " &
            "for left wall stage " & MyN & " at x= " & X & " " & DS.ProjectInfo.UnitL & DrSide & vbCrLf
    ElseIf iW = 1 Then
      tempECHO = tempECHO & tempSpace & "* Active wedge analysis is performed " &
             "for right wall stage " & MyN & " at x= " & X & " " & DS.ProjectInfo.UnitL & DrSide & vbCrLf
    End If
    tempECHO = tempECHO & TAB &
        "* Ka parameters here do not include modifications for design approach Driving earth and " &
        "Passive resistance factors (will be applied later)" & vbCrLf
    Dim ELw As Double
    ' ELw, the surface elevation at X, is only used as an input to ReadjustKaToMatchFX.
    ELw = Y_SurfaceGeneral(MyN, X, DS)

    'MyWactual is without factors. MyW is with factors
    Dim AtSupport As Double = -1
    Dim MyW As Wall
    ' J is the last index of the left stage list and is the stage argument to CopyWall for either
    ' wall.
    Dim J As Integer = DS.Stages.GetUpperBound(0)
    Try
      ' If setting up elevations with supports throws, the version without supports is used on
      ' MyWactual. The result is copied into MyW, and the three S factors on the copy are reset to
      ' 1.
      If MyW.EL Is Nothing Then
        Try
          Call SetUpWallElevations(MyWactual, DS.Supports, DS.Stages, MyB, iW, DS, True)
        Catch ex As Exception
          Call SetUpWallElevationsNoSupports(MyWactual, DS.Stages, MyB, DS, iW, True)
        End Try
      End If
      Call CopyWall(MyWactual, MyW, J, True, True, True, True, True, DS, False, 0, True, True, True, iW, True)
      MyW.S = 1
      MyW.Sact = 1
      MyW.Spass = 1
    Catch ex As Exception
      ' A failure here only shows a message box; execution carries on with whatever MyW holds.
      MsgBox(ex.ToString)
    End Try

    ' For wall types other than 7, BL and BR are sized to M and set to Asin(1), that is pi/2
    ' radians (90 degrees), for points 0 to Nd.
    If MyW.WallType <> 7 Then
      ReDim MyW.BL(MyW.M.GetUpperBound(0))
      ReDim MyW.BR(MyW.M.GetUpperBound(0))
      For i = 0 To MyW.Nd
        MyW.BL(i) = Asin(1)
        MyW.BR(i) = Asin(1)
      Next i
    End If

    ' Both wall branches run the same sequence: springs activated, spring strengths set, water
    ' pressures (skipped in water mode 3), vertical stresses, spring vertical stresses, spring
    ' pressures, then Drive_Ka. The right wall uses StagesR and Water(1) in place of Stages and
    ' Water(0).
    If iW = 0 Then
      Call Activate_Springs(MyN, MyW, DS.Stages(MyN), DS, iW)
      Call SetUp_SoilSpringStrengthsOneStage(MyN, MyB, MyW, DS.Stages(MyN), DS.Water(0), MySoils, tempUserCode, DS, iW, False)
      If DS.Water(0).Mode(MyN) <> 3 Then
        Call Calculate_WaterPressures(MyN, MyW, DS.Stages(MyN),
                                                DS.Water(0), MyB, DS.ProjectInfo, MySoils, tempUserCode, DS, False)
      End If
      Call Calculate_VerticalStresses_Soil(MyN, MyW, MyB, DS.Stages(MyN),
                                        DS.Water(0), DS.ProjectInfo.UnitSystem, MySoils, DS.ProjectInfo, DS, iW, False, tempUserCode, True)
      Call SV_Springs(MyN, MyW)
      Call SetUp_SPRpressures(MyN, MyW, DS.Stages(MyN))
      Call Drive_Ka(MyN, MyW, DR_Side)
    ElseIf iW = 1 Then
      Call Activate_Springs(MyN, MyW, DS.StagesR(MyN), DS, iW)
      Call SetUp_SoilSpringStrengthsOneStage(MyN, MyB, MyW, DS.StagesR(MyN), DS.Water(1), MySoils, tempUserCode, DS, iW, False)
      If DS.Water(1).Mode(MyN) <> 3 Then
        Call Calculate_WaterPressures(MyN, MyW, DS.StagesR(MyN),
                                                DS.Water(1), MyB, DS.ProjectInfo, MySoils, tempUserCode, DS, False)
      End If
      Call Calculate_VerticalStresses_Soil(MyN, MyW, MyB, DS.StagesR(MyN),
                                        DS.Water(1), DS.ProjectInfo.UnitSystem, MySoils, DS.ProjectInfo, DS, iW, False, tempUserCode, True)
      Call SV_Springs(MyN, MyW)
      Call SetUp_SPRpressures(MyN, MyW, DS.StagesR(MyN))
      Call Drive_Ka(MyN, MyW, DR_Side)
    End If

    Dim xwo As Double
    Dim xwoCV As Double
    Dim xwoPK As Double
    Dim dXFcv As Double
    Dim dXFpk As Double
    Dim dXF As Double
    Dim B As Boolean
    Dim SoilAtMid As Soil

    If iW = 0 Then
      ' Each wedge runs from the zone top down to one layer's bottom, so RXact(i) is the total
      ' force to that depth and grows with i.
      For i = 1 To NLayers - 1

        ' The wedge base is the layer bottom clipped to the zone bottom. Example: tops 10, 6 and 2
        ' with a zone from 9 to 3 give base 6 for layer 1 and max(3, 2) = 3 for layer 2. Layer 3
        ' is skipped because its top, 2, is not above 3.
        Dim firstDR As Double = System.Math.Max(WallBottomActive, ELt(i + 1))
        ' Layers wholly below the zone bottom, or whose clipped bottom is not below the zone top,
        ' are skipped and keep zero forces.
        If ELt(i) > WallBottomActive And firstDR < WallTopActive Then
          tempECHO = tempECHO & tempSpace & tempSpace & "*Start active wedge analysis Layer " & i _
            & ": Top elevation= " & WallTopActive _
            & ", Layer top Elevation= " & ELt(i) _
            & ", Bottom Elevation= " & firstDR & vbCrLf
          ' AH2, WT2, iATAH2, AH and WT are working arrays reused by every call. The CV and PK
          ' forces return through xwoCV and xwoPK, and the critical wedge position returns through
          ' Xcrit(i) and Zcrit(i).
          xwo = ActiveWedgeForce_AtXZ(MyN, MyW, DR_Side, DS.Water(iW), X, firstDR + EL_eps, DS.Stages(MyN), DS.Stages(MyN), DS, MySoils, tempUserCode, AH2, WT2, iATAH2,
                              Xcrit(i), Zcrit(i), OptionLimitNegativeB, UseClayCB, AH, WT,
                              xwoCV, xwoPK)
          RXact(i) = xwo
          RXactCV(i) = xwoCV
          RXactPK(i) = xwoPK
          tempECHO = tempECHO & tempSpace & tempSpace & "*End active wedge Layer " & i _
            & ". Total wedge forces with factors RXact = " & Round(RXact(i), 2) _
            & ", RXactCV = " & Round(RXactCV(i), 2) _
            & ", RXactPK = " & Round(RXactPK(i), 2) & vbCrLf
        End If
      Next i
      ' The deepest layer has no lower interface, so its wedge base is the zone bottom itself.
      If ELt(NLayers) > WallBottomActive Then
        i = NLayers
        tempECHO = tempECHO & tempSpace & tempSpace & "*Start active wedge analysis Layer " & i _
          & ": Top elevation= " & WallTopActive _
          & ", Layer top Elevation= " & ELt(i) _
          & ", Bottom Elevation= " & WallBottomActive & vbCrLf
        xwo = ActiveWedgeForce_AtXZ(MyN, MyW, DR_Side, DS.Water(iW), X, WallBottomActive + EL_eps, DS.Stages(MyN), DS.Stages(MyN), DS, MySoils, tempUserCode, AH2, WT2, iATAH2,
                              Xcrit(i), Zcrit(i), OptionLimitNegativeB, UseClayCB, AH, WT,
                              xwoCV, xwoPK)
        RXact(i) = xwo
        RXactCV(i) = xwoCV
        RXactPK(i) = xwoPK
        tempECHO = tempECHO & tempSpace & tempSpace & "*End active wedge Layer " & i _
            & ". Total wedge forces with factors RXact = " & Round(RXact(i), 2) _
            & ", RXactCV = " & Round(RXactCV(i), 2) _
            & ", RXactPK = " & Round(RXactPK(i), 2) & vbCrLf

      End If
    End If
    ' Same as the left-wall pass, except the right stage goes in as the first stage argument while
    ' the left stage list still supplies the second.
    If iW = 1 Then
      For i = 1 To NLayers - 1

        Dim firstDR As Double = System.Math.Max(WallBottomActive, ELt(i + 1))
        If ELt(i) > WallBottomActive And firstDR < WallTopActive Then
          tempECHO = tempECHO & tempSpace & tempSpace & "*Start active wedge analysis Layer " & i _
            & ": Top elevation= " & WallTopActive _
            & ", Layer top Elevation= " & ELt(i) _
            & ", Bottom Elevation= " & firstDR & vbCrLf
          xwo = ActiveWedgeForce_AtXZ(MyN, MyW, DR_Side, DS.Water(iW), X, firstDR + EL_eps, DS.StagesR(MyN), DS.Stages(MyN), DS, MySoils, tempUserCode, AH2, WT2, iATAH2,
                               Xcrit(i), Zcrit(i), OptionLimitNegativeB, UseClayCB, AH, WT,
                               xwoCV, xwoPK)
          RXact(i) = xwo
          RXactCV(i) = xwoCV
          RXactPK(i) = xwoPK
          tempECHO = tempECHO & tempSpace & tempSpace & "*End wedge Layer " & i _
            & ". Total wedge forces with factors RXact = " & Round(RXact(i), 2) _
            & ", RXactCV = " & Round(RXactCV(i), 2) _
            & ", RXactPK = " & Round(RXactPK(i), 2) & vbCrLf

        End If
      Next i

      If ELt(NLayers) > WallBottomActive Then
        i = NLayers
        tempECHO = tempECHO & tempSpace & tempSpace & "*Start active wedge analysis Layer " & i _
          & ": Top elevation= " & WallTopActive _
          & ", Layer top Elevation= " & ELt(i) _
          & ", Bottom Elevation= " & WallBottomActive & vbCrLf
        xwo = ActiveWedgeForce_AtXZ(MyN, MyW, DR_Side, DS.Water(iW), X, WallBottomActive + EL_eps, DS.StagesR(MyN), DS.Stages(MyN), DS, MySoils, tempUserCode, AH2, WT2, iATAH2,
                             Xcrit(i), Zcrit(i), OptionLimitNegativeB, UseClayCB, AH, WT,
                             xwoCV, xwoPK)
        RXact(i) = xwo
        RXactCV(i) = xwoCV
        RXactPK(i) = xwoPK
        tempECHO = tempECHO & tempSpace & tempSpace & "*End wedge Layer " & i _
          & ". Total wedge forces with factors RXact = " & Round(RXact(i), 2) _
          & ", RXactCV = " & Round(RXactCV(i), 2) _
          & ", RXactPK = " & Round(RXactPK(i), 2) & vbCrLf

      End If
    End If

    'Now calculate equivalent Ka for non clay layers to duplicate RXact
    Dim addoneKa As Double = 0.1
    Dim minKa As Double = 0.05
    Dim iATDRTOP As Integer
    Dim iATDRBOT As Integer
    Dim ActiveLayerDR As Integer = 0
    ' ActiveLayerDR is incremented on every pass, skipped layers included, so it always equals i
    ' here and again after the loop.
    For i = 1 To NLayers - 1

      ActiveLayerDR += 1
      ' DRTOP and DRBOT clip the layer to the zone. Example: a layer from 10 to 6 in a zone from 9
      ' to 3 gives DRTOP 9, DRBOT 6 and a thickness of 3.
      If ELt(i) > WallBottomActive And ELt(i + 1) <= WallTopActive Then

        '*** Now define DRTOP and BOT for DR section inside stage
        '*** in which equivalent Ka is to be found
        Dim DRTOP As Double = System.Math.Min(ELt(i), WallTopActive)
        Dim DRBOT As Double = System.Math.Max(ELt(i + 1), WallBottomActive)
        'section from dr top to dr bot
        'need drtop ATELa and drbot ATELb for the DR section
        iATDRTOP = Find_iAtEL(MyW, DRTOP)
        iATDRBOT = Find_iAtEL(MyW, DRBOT)
        ' SVacAV is the average vertical soil value on the driving side between the wall points at
        ' DRTOP and DRBOT. It is the stress in the denominator of the log's Ka formula
        ' (SVEaverage).
        SVacAV = AverageSoilVerticalForceOnWallSide(MyW, MyN, iATDRTOP, iATDRBOT, False, DR_Side, False, 0)

        ' The first layer takes its force whole, and deeper layers take the rise over the layer
        ' above. Example: RXact(1) = 30 and RXact(2) = 75 give dXF = 45 for layer 2. A skipped
        ' upper layer contributes 0.
        If ActiveLayerDR = 1 Then
          'wedge analysis for first driving region always based on sets of wedges
          dXF = RXact(ActiveLayerDR)
          dXFcv = RXactCV(ActiveLayerDR)
          dXFpk = RXactPK(ActiveLayerDR)

        Else
          dXF = RXact(ActiveLayerDR) - RXact(ActiveLayerDR - 1)
          dXFcv = RXactCV(ActiveLayerDR) - RXactCV(ActiveLayerDR - 1)
          dXFpk = RXactPK(ActiveLayerDR) - RXactPK(ActiveLayerDR - 1)

        End If
        ' The log records the coefficient as the increment divided by thickness times SVacAV.
        ' Example: dXFcv 45 over thickness 3 with SVacAV 100 gives 45 / 300 = 0.15. A zero or
        ' negative increment goes to the Rankine fallback instead.
        If dXFcv > 0 Then
          KaEquivalentCV(ActiveLayerDR) = CalcEquivalentK(dXFcv, DRTOP - DRBOT, SVacAV, addoneKa)
          tempECHO = tempECHO & TAB & "* " & "Layer " & ActiveLayerDR _
          & " KaCV = DXFcv / [(ELtop - Elbot) x SVEaverage]= " & Round(dXFcv, 3) & "/[" & Round(DRTOP, 3) & " - " & Round(DRBOT, 3) & ") x " & Round(SVacAV, 3) & "] = " & Round(KaEquivalentCV(ActiveLayerDR), 4) & vbCrLf

        Else
          tempECHO = tempECHO & TAB & "* " & "Layer " & ActiveLayerDR _
           & " wedge analysis resulted in negative KaCV. "

          ' The fallback soil is probed at mid-height of the full layer, not the clipped span:
          ' tops 10 and 6 probe at 8. Clays use the CV friction angle; other soils use FR, which
          ' the log marks as not used.
          Dim MID As Double = 0.5 * (ELt(i) + ELt(i + 1))
          SoilAtMid = SoilAt_XYZ_BASE(MyN, X, MID, DS, MyB, MySoils, tempUserCode, True, False, False)
          If SoilAtMid.IsClay Then
            KaEquivalentCV(ActiveLayerDR) = Rankine_Ka(SoilAtMid.FRcv, True)
            ' Friction angles are held in radians and are converted to degrees only for the log.
            tempECHO = tempECHO & " Use clay FRcv = " & Round(SoilAtMid.FRcv * 180 / PI, 3) & " deg, Rankine KaCV= " & Round(KaEquivalentCV(ActiveLayerDR), 4) & vbCrLf
          Else
            KaEquivalentCV(ActiveLayerDR) = Rankine_Ka(SoilAtMid.FR, True)
            tempECHO = tempECHO & " Replace sand type FR = " & Round(SoilAtMid.FR * 180 / PI, 3) & " deg, Rankine n KaCV= " & Round(KaEquivalentCV(ActiveLayerDR), 4) & " (not used)" & vbCrLf

          End If

        End If
        ' Peak values follow the same rule using the PK increment. The clay fallback here uses the
        ' peak friction angle.
        If dXFpk > 0 Then
          KaEquivalentPK(ActiveLayerDR) = CalcEquivalentK(dXFpk, DRTOP - DRBOT, SVacAV, addoneKa)
          tempECHO = tempECHO & TAB & "* " & "Layer " & ActiveLayerDR _
          & " KaPK = DXFpk / [(ELtop - Elbot) x SVEaverage]= " & Round(dXFpk, 3) & "/[" & Round(DRTOP, 3) & " - " & Round(DRBOT, 3) & ") x " & Round(SVacAV, 3) & "] = " & Round(KaEquivalentPK(ActiveLayerDR), 4) & vbCrLf

        Else
          tempECHO = tempECHO & TAB & "* " & "Layer " & ActiveLayerDR _
           & " wedge analysis resulted in negative KaPK. "

          Dim MID As Double = 0.5 * (ELt(i) + ELt(i + 1))
          SoilAtMid = SoilAt_XYZ_BASE(MyN, X, MID, DS, MyB, MySoils, tempUserCode, True, False, False)
          If SoilAtMid.IsClay Then
            KaEquivalentPK(ActiveLayerDR) = Rankine_Ka(SoilAtMid.FRpeak, True)
            tempECHO = tempECHO & " Use clay FRpk = " & Round(SoilAtMid.FRpeak * 180 / PI, 3) & " deg, Rankine KaPK= " & Round(KaEquivalentPK(ActiveLayerDR), 4) & vbCrLf
          Else
            KaEquivalentPK(ActiveLayerDR) = Rankine_Ka(SoilAtMid.FR, True)
            tempECHO = tempECHO & " Replace sand type FR = " & Round(SoilAtMid.FR * 180 / PI, 3) & " deg, Rankine n KaPK= " & Round(KaEquivalentPK(ActiveLayerDR), 4) & " (not used)" & vbCrLf

          End If

        End If


        'readjust Ke so that forces are correct
        Call ReadjustKaToMatchFX(MyN, MyW, DR_Side, iATDRTOP, iATDRBOT, dXF, KaEquivalent(ActiveLayerDR), eps,
                          Cnew(i), B, X, Xcrit(i), Zcrit(i), ELw)
        ' KaEquivalent comes back from ReadjustKaToMatchFX, which is given dXF, the wall span and
        ' eps and also writes Cnew(i). A negative result is replaced by the Rankine Ka of the
        ' mid-layer FR, whatever the soil type.
        If KaEquivalent(ActiveLayerDR) < 0 Then
          tempECHO = tempECHO & TAB & "* " & "Layer " & ActiveLayerDR _
           & " equivalent Ka (used for non-clay layers), could not determine the proper " &
           "value of Ka most likely due to high cohesion. " & vbCrLf
          Dim MID As Double = 0.5 * (ELt(i) + ELt(i + 1))
          SoilAtMid = SoilAt_XYZ_BASE(MyN, X, MID, DS, MyB, MySoils, tempUserCode, True, False, False)
          KaEquivalent(ActiveLayerDR) = Rankine_Ka(SoilAtMid.FR, True)
          tempECHO = tempECHO & TAB & "*        Replace sand type FR = " & Round(SoilAtMid.FR * 180 / PI, 3) & " deg, Rankine Ka= " & Round(KaEquivalent(ActiveLayerDR), 4) & vbCrLf

        Else
          tempECHO = tempECHO & TAB & "* " & "Layer " & ActiveLayerDR _
           & " equivalent Ka (used for non-clay layers), KaWedge = " & Round(KaEquivalent(ActiveLayerDR), 4) & vbCrLf
        End If


      End If
    Next i
    ' The deepest layer is handled after the loop because it has no ELt(i+1). Its span runs from
    ' the clipped top down to the zone bottom, and ActiveLayerDR becomes NLayers.
    i = NLayers

    ActiveLayerDR += 1
    If ELt(i) > WallBottomActive Then
      '*** Now define DRTOP and BOT for DR section inside stage
      '*** in which equivalent Ka is to be found
      Dim DRTOP As Double = System.Math.Min(ELt(i), WallTopActive)
      ' Unlike the loop, the bottom is always the zone bottom, because this layer is open below.
      Dim DRBOT As Double = WallBottomActive

      'section from dr top to dr bot
      'need drtop ATELa and drbot ATELb for the DR section
      iATDRTOP = Find_iAtEL(MyW, DRTOP)
      iATDRBOT = Find_iAtEL(MyW, DRBOT)
      SVacAV = AverageSoilVerticalForceOnWallSide(MyW, MyN, iATDRTOP, iATDRBOT, False, DR_Side, False, 0)
      ' Same differencing as in the loop: the whole force for a single-layer boring, otherwise the
      ' increase over RXact of the layer above.
      If ActiveLayerDR = 1 Then
        'wedge analysis for first driving region always based on sets of wedges, 
        'work off change in RX
        dXF = RXact(ActiveLayerDR)
        dXFcv = RXactCV(ActiveLayerDR)
        dXFpk = RXactPK(ActiveLayerDR)

      Else
        dXF = RXact(ActiveLayerDR) - RXact(ActiveLayerDR - 1)
        dXFcv = RXactCV(ActiveLayerDR) - RXactCV(ActiveLayerDR - 1)
        dXFpk = RXactPK(ActiveLayerDR) - RXactPK(ActiveLayerDR - 1)

      End If
      If dXFcv > 0 Then
        KaEquivalentCV(ActiveLayerDR) = CalcEquivalentK(dXFcv, DRTOP - DRBOT, SVacAV, addoneKa)

        tempECHO = tempECHO & TAB & "* " & "Layer " & ActiveLayerDR _
        & " KaCV = DXFcv / [(ELtop - Elbot) x SVEaverage]= " & Round(dXFcv, 3) & "/[" & Round(DRTOP, 3) & " - " & Round(DRBOT, 3) & ") x " & Round(SVacAV, 3) & "] = " & Round(KaEquivalentCV(ActiveLayerDR), 4) & vbCrLf


      Else
        tempECHO = tempECHO & TAB & "* " & "Layer " & ActiveLayerDR _
         & " wedge analysis resulted in negative KaCV. "

        ' Here the fallback probe sits midway between the layer top and the zone bottom. Example:
        ' a top of 2 and a bottom of -4 probe at -1.
        Dim MID As Double = 0.5 * (ELt(i) + WallBottomActive)
        SoilAtMid = SoilAt_XYZ_BASE(MyN, X, MID, DS, MyB, MySoils, tempUserCode, True, False, False)
        If SoilAtMid.IsClay Then
          KaEquivalentCV(ActiveLayerDR) = Rankine_Ka(SoilAtMid.FRcv, True)
          tempECHO = tempECHO & " Use clay FRcv = " & Round(SoilAtMid.FRcv * 180 / PI, 3) & " deg, Rankine KaCV= " & Round(KaEquivalentCV(ActiveLayerDR), 4) & vbCrLf
        Else
          KaEquivalentCV(ActiveLayerDR) = Rankine_Ka(SoilAtMid.FR, True)
          tempECHO = tempECHO & " Replace sand type FR = " & Round(SoilAtMid.FR * 180 / PI, 3) & " deg, Rankine n KaCV= " & Round(KaEquivalentCV(ActiveLayerDR), 4) & " (not used)" & vbCrLf

        End If

      End If
      If dXFpk > 0 Then
        KaEquivalentPK(ActiveLayerDR) = CalcEquivalentK(dXFpk, DRTOP - DRBOT, SVacAV, addoneKa)
        tempECHO = tempECHO & TAB & "* " & "Layer " & ActiveLayerDR _
        & " KaPK = DXFpk / [(ELtop - Elbot) x SVEaverage]= " & Round(dXFpk, 3) & "/[" & Round(DRTOP, 3) & " - " & Round(DRBOT, 3) & ") x " & Round(SVacAV, 3) & "] = " & Round(KaEquivalentPK(ActiveLayerDR), 4) & vbCrLf

      Else
        tempECHO = tempECHO & TAB & "* " & "Layer " & ActiveLayerDR _
         & " wedge analysis resulted in negative KaPK. "

        Dim MID As Double = 0.5 * (ELt(i) + WallBottomActive)
        SoilAtMid = SoilAt_XYZ_BASE(MyN, X, MID, DS, MyB, MySoils, tempUserCode, True, False, False)
        If SoilAtMid.IsClay Then
          KaEquivalentPK(ActiveLayerDR) = Rankine_Ka(SoilAtMid.FRpeak, True)
          tempECHO = tempECHO & " Use clay FRpk = " & Round(SoilAtMid.FRpeak * 180 / PI, 3) & " deg, Rankine KaPK= " & Round(KaEquivalentPK(ActiveLayerDR), 4) & vbCrLf
        Else
          KaEquivalentPK(ActiveLayerDR) = Rankine_Ka(SoilAtMid.FR, True)
          tempECHO = tempECHO & " Replace sand type FR = " & Round(SoilAtMid.FR * 180 / PI, 3) & " deg, Rankine n KaPK= " & Round(KaEquivalentPK(ActiveLayerDR), 4) & " (not used)" & vbCrLf

        End If

      End If


      'readjust Ke so that forces are correct
      Call ReadjustKaToMatchFX(MyN, MyW, DR_Side, iATDRTOP, iATDRBOT, dXF, KaEquivalent(ActiveLayerDR), eps,
                        Cnew(i), B, X, Xcrit(i), Zcrit(i), ELw)
      ' A negative adjusted Ka again falls back to the Rankine Ka of the mid-span FR.
      If KaEquivalent(ActiveLayerDR) < 0 Then
        tempECHO = tempECHO & TAB & "* " & "Layer " & ActiveLayerDR _
         & " equivalent Ka (used for non-clay layers), could not determine the proper " &
         "value of Ka most likely due to high cohesion. " & vbCrLf
        Dim MID As Double = 0.5 * (ELt(i) + WallBottomActive)
        SoilAtMid = SoilAt_XYZ_BASE(MyN, X, MID, DS, MyB, MySoils, tempUserCode, True, False, False)
        KaEquivalent(ActiveLayerDR) = Rankine_Ka(SoilAtMid.FR, True)
        tempECHO = tempECHO & TAB & "*        Replace sand type FR = " & Round(SoilAtMid.FR * 180 / PI, 3) & " deg, Rankine n Ka= " & Round(KaEquivalent(ActiveLayerDR), 4) & vbCrLf

      Else
        ' Below addoneKa (0.1) a note is written to the log. The KaWedge printed next is the value
        ' returned by ReadjustKaToMatchFX.
        If KaEquivalent(ActiveLayerDR) < addoneKa Then
          tempECHO = tempECHO & TAB & "* " & "Layer " & ActiveLayerDR _
         & " wedge Ka too small = " & Round(KaEquivalent(ActiveLayerDR), 3) & " set minKa= " & addoneKa & vbCrLf
        End If

        tempECHO = tempECHO & TAB & "* " & "Layer " & ActiveLayerDR _
           & " equivalent Ka (used for non-clay layers), KaWedge = " & Round(KaEquivalent(ActiveLayerDR), 4) & vbCrLf
      End If

    End If
    ' A blank line closes this wall's block in the trace.
    tempECHO = tempECHO & vbCrLf

  End Sub

End Module
