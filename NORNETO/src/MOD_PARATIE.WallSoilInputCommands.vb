' Produces the text blocks of a wall-analysis input deck from a DesignSection: one "wall" line, a
' pair of "soil" side lines, and per-layer soil data blocks. PAR_ADD_SOILgeneral decides which
' side of the wall is treated as lower. It uses, in order, a user setting through
' PARATIE_DrivingSide, a forced sign, or a scan of stage ground surfaces and water levels. It then
' writes the chosen sign back through the ByRef DR_SideParatie. PAR_ADD_WALLgeneral writes the
' negation of such a sign, and PAR_RET_WALLgeneral repeats its elevation logic without producing
' text. PAR_ADD_LAYERS builds each layer block, calling PAR_ADD_SOILstrength for the strength line
' and PAR_ADD_SOILelastic for the elastic line.
Imports NORNETO.ModMain
Imports NORNETO.MODsoils

Partial Module MOD_PARATIE

    ''' <summary>
    ''' Returns DR_Side unchanged unless the section's UserDrivingSide flag is set. In that case
    ''' wall index 0 or 1, combined with one of four brace problem types, picks a fixed sign. For
    ''' example, D_Brace_Cant_Rctl gives 1 for index 0 and -1 for index 1. Any other index or
    ''' problem type keeps DR_Side.
    ''' </summary>
    Function PARATIE_DrivingSide(ByRef nWindex As Integer, ByRef DS As DesignSection, ByVal DR_Side As Integer) As Integer
        Dim DrSide As Integer

        'UserDrivingSide is something that the user chooses during input
        DrSide = DR_Side
        If DS.UserDrivingSide = True Then
            Select Case nWindex
                Case 0
                    Select Case DS.ProblemType
                        Case DesignTypes.D_Brace_Basal : DrSide = -1
                        Case DesignTypes.D_Brace_Cant_Rctl : DrSide = 1
                        Case DesignTypes.D_Brace_Cant_Simp : DrSide = 1
                        Case DesignTypes.D_Brace_Top_Only : DrSide = -1
                    End Select
                Case 1
                    Select Case DS.ProblemType
                        Case DesignTypes.D_Brace_Basal : DrSide = 1
                        Case DesignTypes.D_Brace_Cant_Rctl : DrSide = -1
                        Case DesignTypes.D_Brace_Cant_Simp : DrSide = 1
                        Case DesignTypes.D_Brace_Top_Only : DrSide = -1
                    End Select
            End Select
        End If
        PARATIE_DrivingSide = DrSide
    End Function

    ''' <summary>
    ''' Returns one "wall" line: name, X, bottom elevation, top elevation, side flag. The span is
    ''' the wall's own Top and Top-L, widened to cover the section's wall elements when they can be
    ''' read.
    ''' </summary>
    Function PAR_ADD_WALLgeneral(ByRef MyW As Wall, ByRef nW As Integer, ByVal Wname As String, ByRef DS As DesignSection, ByRef DR_Side As Integer) As String
        Dim Linia As String
        Dim XX As Double, tmpTop As Double
        Dim jj As Integer
        Dim topEL As Double
        Dim botEL As Double
        Dim topV As Boolean
        Dim DrSIDEw As Integer
        Dim bFIN As Integer
        Linia = Nothing
        topV = False
        DrSIDEw = 1
        ' The side flag is the opposite of DR_Side, so -1 writes 1 and 1 writes -1. A zero DR_Side
        ' leaves the default of 1.
        If DR_Side <> 0 Then DrSIDEw = -DR_Side

        XX = MyW.Top
        ' The bottom starts at the wall top minus its length; Top 10 with L 15 gives -5.
        tmpTop = MyW.Top - MyW.L

        ' Any exception from the element lookups lands in the Catch. That includes GetUpperBound
        ' on a Nothing array or index 0 of an empty one. The wall's own extents are then used
        ' unchanged.
        Try
            bFIN = DS.WallElements.GetUpperBound(0)
            topEL = DS.WallElements(0).WallElementsTopEL(MyW, DS.WallElements, nW)

            topEL = Math.Max(XX, topEL)   'MIN OF PARATIE BOUNDARY ELEMENT MUST COME FROM TOP OF WALL ELEMENT
            botEL = DS.WallElements(0).WallElementsBotEL(MyW, DS.WallElements, nW)

            topV = True
        Catch ex As Exception
            topEL = XX : topV = False
        End Try
        ' Only widens the span, never narrows it. A wall from 10 to -5 with elements from 12 to -8
        ' is written as 12 and -8.
        If topV = True Then
            XX = Math.Max(XX, topEL)
            tmpTop = Math.Min(tmpTop, botEL)
        End If

        ' jj is the number of decimals used to round X: 1 when UnitSystem is 1, otherwise 2. The
        ' elevations are concatenated unrounded.
        jj = 2                       'DEFAULT to m unless English system (PARATIE has ONLY ONE UNIT SYSTEM)
        If DS.ProjectInfo.UnitSystem = 1 Then jj = 1
        Linia = Linia & "wall " & Wname & " " & Math.Round(MyW.X, jj) & " " & tmpTop & " " & XX & " " & DrSIDEw & vbCrLf  'FORMAT FOR PARATIE
        PAR_ADD_WALLgeneral = Linia
    End Function
    ''' <summary>
    ''' Same top and bottom calculation as PAR_ADD_WALLgeneral, applied to DS.MyWall(nW) and
    ''' returned through MyWallTop and MyWallBot. Keep both routines in step when changing the
    ''' extent rules.
    ''' </summary>
    Sub PAR_RET_WALLgeneral(ByRef nW As Integer, ByRef DS As DesignSection, ByRef MyWallTop As Double, ByRef MyWallBot As Double)
        Dim XX As Double
        Dim tmpTop As Double
        Dim topEL As Double
        Dim botEL As Double
        Dim topV As Boolean
        topV = False

        XX = DS.MyWall(nW).Top
        tmpTop = DS.MyWall(nW).Top - DS.MyWall(nW).L
        Try
            Dim bFIN As Integer = DS.WallElements.GetUpperBound(0)
            topEL = DS.WallElements(0).WallElementsTopEL(DS.MyWall(nW), DS.WallElements, nW)
            topEL = Math.Max(XX, topEL)   'MIN OF PARATIE BOUNDARY ELEMENT MUST COME FROM TOP OF WALL ELEMENT

            botEL = DS.WallElements(0).WallElementsBotEL(DS.MyWall(nW), DS.WallElements, nW)
            topV = True
        Catch ex As Exception
            topEL = XX : topV = False
        End Try
        If topV = True Then
            XX = Math.Max(XX, topEL)
            tmpTop = Math.Min(tmpTop, botEL)
        End If

        MyWallTop = XX
        MyWallBot = tmpTop
    End Sub

    ''' <summary>
    ''' Sets LsideLow, derives DR_SideParatie from it, and writes two soil lines: snL with angle 0
    ''' and snR with angle 180. The side flagged by LsideLow gets code 1 and the other gets 2. Water
    ''' levels come from DS.Water(nW).
    ''' </summary>
    Function PAR_ADD_SOILgeneral(ByRef ST() As Stage, ByRef MyBottom As Double, ByRef MyTop As Double, ByVal Wname As String, ByRef nW As Integer, ByVal snL As String, ByVal snR As String, ByRef DR_SideParatie As Integer, ByRef DS As DesignSection, ByRef ForceDR_Side As Boolean) As String
        Dim Linea As String, jj As Integer, II As Integer, R_Bound As Integer
        Dim YlastL As Double, YlastR As Double, LsideLow As Boolean, DrSide1 As Integer
        Dim UserDrivSide As Integer
        UserDrivSide = 0
        ' R_Bound is the last stage index; the scan below treats the last stage differently from
        ' earlier ones.
        R_Bound = ST.GetUpperBound(0)                       'remember upper boundary of stage array
        If DS.UserDrivingSide = True Then
            UserDrivSide = PARATIE_DrivingSide(nW, DS, DR_SideParatie)
            DR_SideParatie = UserDrivSide
            ' A negative user sign means LsideLow is True.
            If UserDrivSide < 0 Then LsideLow = True Else LsideLow = False
        Else
            If ForceDR_Side = True Then
                UserDrivSide = DR_SideParatie
                If UserDrivSide < 0 Then LsideLow = True Else LsideLow = False
            Else
                ' Compares the last point of each stage's SurfaceL with the first point of its
                ' SurfaceR. The first stage where they differ decides: a larger left value sets
                ' LsideLow True, a smaller one sets it False.
                For II = 0 To ST.GetUpperBound(0)   'find which side is lower (L or R)
                    jj = ST(II).SurfaceL.GetUpperBound(0)
                    YlastL = ST(II).SurfaceL(jj).Y
                    YlastR = ST(II).SurfaceR(0).Y
                    ' With level surfaces on a non-last stage, the water levels decide instead. Z
                    ' above Zexc gives True and Z below gives False. A level at or below the
                    ' stage's WallBottomActive is ignored, and equal levels move on to the next
                    ' stage.
                    If ((YlastL = YlastR) And (II < R_Bound)) Then
                        If DS.Water(nW).Z(II) > DS.Water(nW).Zexc(II) Then
                            If DS.Water(nW).Z(II) <= ST(II).WallBottomActive Then Continue For
                            LsideLow = True : GoTo SideSet
                        End If
                        If DS.Water(nW).Z(II) < DS.Water(nW).Zexc(II) Then
                            If DS.Water(nW).Zexc(II) <= ST(II).WallBottomActive Then Continue For
                            LsideLow = False : GoTo SideSet
                        End If
                    ElseIf ((YlastL = YlastR) And (II = R_Bound)) Then
                        R_Bound = ST.GetUpperBound(0)
                        If R_Bound > 0 Then
                            Exit For
                        Else
                            GoTo SideSet
                        End If
                    ElseIf YlastL > YlastR Then
                        LsideLow = True : GoTo SideSet
                    ElseIf YlastL < YlastR Then
                        LsideLow = False : GoTo SideSet
                    End If
                Next II
                ' Repeats the comparison on the last stage; if the surfaces are still level,
                ' LsideLow defaults to True. For example, all stages level with equal water gives
                ' True and hence DR_SideParatie = -1.
                jj = ST(R_Bound).SurfaceL.GetUpperBound(0)
                YlastL = ST(R_Bound).SurfaceL(jj).Y
                YlastR = ST(R_Bound).SurfaceR(0).Y
                If YlastL = YlastR Then         'set default if still not set
                    LsideLow = True
                ElseIf YlastL > YlastR Then
                    LsideLow = True
                ElseIf YlastL < YlastR Then
                    LsideLow = False
                End If
            End If
        End If

SideSet:
        jj = ST(0).SurfaceL.GetUpperBound(0)
        YlastL = ST(0).SurfaceL(jj).Y
        ' DR_SideParatie is overwritten here on every path. A user or forced sign of 1 therefore
        ' comes back as 1, and any negative sign comes back as -1.
        If LsideLow = True Then          'set defaults for surface material code
            DrSide1 = 1
            DR_SideParatie = -1
        Else
            DrSide1 = 2
            DR_SideParatie = 1
        End If
        ' Line layout: soil, soil name, wall name, bottom, top, side code, angle.
        Linea = "soil " & snL & " " & Wname & " " & MyBottom & " " & MyTop & " " & DrSide1 & " 0" & vbCrLf
        If LsideLow = True Then          'set defaults for surface material code
            DrSide1 = 2
        Else
            DrSide1 = 1
        End If
        Linea = Linea & "soil " & snR & " " & Wname & " " & MyBottom & " " & MyTop & " " & DrSide1 & " 180" & vbCrLf
        PAR_ADD_SOILgeneral = Linea
    End Function

    ''' <summary>
    ''' Same decision and output as the other overload, with three differences in the stage scan.
    ''' Water comes from GWT. No WallBottomActive test is applied. When the last stage is still
    ''' level, the STL stages are consulted.
    ''' </summary>
    Function PAR_ADD_SOILgeneral(ByRef ST() As Stage, ByRef MyBottom As Double, ByRef MyTop As Double, ByVal Wname As String, ByRef nW As Integer, ByVal snL As String, ByVal snR As String, ByRef STL() As Stage, ByRef GWT As GroundWater, ByRef DR_SideParatie As Integer, ByRef DS As DesignSection, ByRef ForceDR_Side As Boolean) As String
        Dim Linea As String, jj As Integer, II As Integer, R_Bound As Integer
        Dim YlastL As Double, YlastR As Double, LsideLow As Boolean, DrSide1 As Integer, Lxfound As Boolean
        Dim UserDrivSide As Integer
        Dim YlastLL As Double, YlastRL As Double
        Lxfound = False
        UserDrivSide = 0
        If DS.UserDrivingSide = True Then
            UserDrivSide = PARATIE_DrivingSide(nW, DS, DR_SideParatie)
            DR_SideParatie = UserDrivSide
            If UserDrivSide < 0 Then LsideLow = True Else LsideLow = False
        Else
            If ForceDR_Side = True Then
                UserDrivSide = DR_SideParatie
                If UserDrivSide < 0 Then LsideLow = True Else LsideLow = False
            Else
                R_Bound = ST.GetUpperBound(0)
                For II = 0 To ST.GetUpperBound(0)   'find which side is lower (L or R)
                    jj = ST(II).SurfaceL.GetUpperBound(0)
                    YlastL = ST(II).SurfaceL(jj).Y
                    YlastR = ST(II).SurfaceR(0).Y
                    If ((YlastL = YlastR) And (II < R_Bound)) Then
                        ' Here the first non-last level stage with unequal water decides at once;
                        ' only equal water levels continue the scan.
                        If GWT.Z(II) > GWT.Zexc(II) Then
                            LsideLow = True : GoTo SideSet
                        End If
                        If GWT.Z(II) < GWT.Zexc(II) Then
                            LsideLow = False : GoTo SideSet
                        End If
                    ElseIf ((YlastL = YlastR) And (II = R_Bound)) Then
                        R_Bound = ST.GetUpperBound(0)
                        If R_Bound > 0 Then
                            Exit For
                        Else
                            GoTo SideSet
                        End If

                    ElseIf YlastL > YlastR Then
                        LsideLow = True : GoTo SideSet
                    ElseIf YlastL < YlastR Then
                        LsideLow = False : GoTo SideSet
                    End If
                Next II
                jj = ST(R_Bound).SurfaceL.GetUpperBound(0)
                YlastL = ST(R_Bound).SurfaceL(jj).Y
                YlastR = ST(R_Bound).SurfaceR(0).Y
                ' The STL scan takes the first stage whose surfaces differ; a larger left value
                ' sets Lxfound. If no STL stage settles it, LsideLow ends False, unlike the True
                ' default of the other overload.
                If YlastL = YlastR Then         'set default if still not set check removal stage
                    For II = 0 To STL.GetUpperBound(0)   'find which side is lower (L or R)
                        jj = STL(II).SurfaceL.GetUpperBound(0)
                        YlastLL = STL(II).SurfaceL(jj).Y
                        YlastRL = STL(II).SurfaceR(0).Y
                        ' A level STL stage stops the scan only when its index equals the last ST
                        ' index; other level STL stages are skipped.
                        If ((YlastLL = YlastRL) And (II = R_Bound)) Then
                            R_Bound = ST.GetUpperBound(0)
                            If R_Bound > 0 Then
                                Exit For
                            Else
                                Exit For
                            End If

                        ElseIf YlastLL > YlastRL Then
                            Lxfound = True : Exit For
                        ElseIf YlastLL < YlastRL Then
                            Lxfound = False : Exit For
                        End If
                    Next II
                    If Lxfound = True Then
                        LsideLow = True
                    Else
                        LsideLow = False
                    End If
                ElseIf YlastL > YlastR Then
                    LsideLow = True
                ElseIf YlastL < YlastR Then
                    LsideLow = False
                End If
            End If
        End If

SideSet:
        jj = ST(0).SurfaceL.GetUpperBound(0)
        YlastL = ST(0).SurfaceL(jj).Y
        ' The left line gets code 1 when LsideLow is True and 2 otherwise; the right line below
        ' gets the opposite code.
        If LsideLow = True Then          'set defaults for surface material code
            DrSide1 = 1
        Else
            DrSide1 = 2
        End If
        Linea = "soil " & snL & " " & Wname & " " & MyBottom & " " & MyTop & " " & DrSide1 & " 0" & vbCrLf
        ' DR_SideParatie is written back here, -1 for LsideLow True and 1 otherwise, matching the
        ' other overload.
        If LsideLow = True Then          'set defaults for surface material code
            DrSide1 = 2
            DR_SideParatie = -1
        Else
            DrSide1 = 1
            DR_SideParatie = 1
        End If
        Linea = Linea & "soil " & snR & " " & Wname & " " & MyBottom & " " & MyTop & " " & DrSide1 & " 180" & vbCrLf
        PAR_ADD_SOILgeneral = Linea
    End Function

    ''' <summary>
    ''' Writes a "* BORING" header, then one Ldata…Endl block for each layer from 1 to B.Nlayers.
    ''' Each block holds the weight, strength, atrest, elastic and permeability lines, taken from
    ''' the soil SL(B.Layers(ly)). LSi is filled with the soil number of each layer.
    ''' </summary>
    Function PAR_ADD_LAYERS(ByRef B As Boring, ByRef GW As Double, ByRef SL() As Soil, ByRef TOPlim As Double, ByRef BOTLim As Double, ByVal PREFIX As String, ByRef LSi() As Integer, ByVal MyU As Integer, ByRef tempCase0 As SoilCodeCase, ByRef useCase0 As Boolean, ByRef MyI As ProjectInformation, ByRef ReadjustKoBasedOnFR As Boolean, ByRef OptionIncludeWname As Boolean, ByRef Wname As String) As String
        Dim TesT As String                  'MyU=1 is Metric system, MyU=2 is English Units, MyU=3 is Metric system but with specific weight of water = 10kN/m3, friction angle in DEGREE
        Dim YLay As Double, YLAYprev As Double = B.EL(1)
        Dim ly As Integer, SOILi As Integer, DATA As String
        Dim NEV As Integer
        Dim gconv As Double = 1, dconv As Double = 1
        Dim phiradlocal As Double
        Dim ParatieKo As Double, newFR As Double
        NEV = B.Nlayers
        ' gconv divides the unit weights. MyU 1 divides by 1000, so gd 18000 is written as 18. MyU
        ' 2 leaves them as stored, and any other value multiplies by ConvG.
        If MyU = 1 Then                          'F
            gconv = 1000
            dconv = 1                    'MOLTIPLICARE PER LA CONVERSIONE Kz metric into FL/D see initial data
        ElseIf MyU = 2 Then
            gconv = 1
            dconv = 1
        Else
            ' MyU 3 multiplies unit weights by the project's ConvG (divides by 1 / ConvG).
            gconv = 1 / MyI.ConvG
            dconv = 1
        End If
        Dim SP As String = "       "
        TesT = TesT & "* BORING " & B.Name & vbCrLf
        For ly = 1 To B.Nlayers
            If ly = 1 Then
                ' Only the first layer's top elevation is raised to TOPlim; TOPlim 12 with EL(1)
                ' 10 gives 12. Deeper layers use their own EL values.
                YLay = Math.Max(TOPlim, B.EL(1))          'It is better to use B.ELTOP(ly) ANDn Correct the BOTTOM
            Else
                YLay = B.EL(ly)
            End If
            SOILi = B.Layers(ly)                                                                                                                        'post 3-2010 for flexibility always print soil number.
            TesT = TesT & SP & "*DATA FOR LAYER: " & ly & ", SOIL TYPE= " & SOILi & ", " & SL(SOILi).Name & vbCrLf
            If OptionIncludeWname = False Then
                ' The layer name is PREFIX followed by the layer number, so "B1L" and layer 3 give
                ' "B1L3". The wall name is appended only when OptionIncludeWname is set.
                TesT = TesT & SP & SP & "Ldata " & PREFIX & ly & " " & YLay & vbCrLf
            Else
                TesT = TesT & SP & SP & "Ldata " & PREFIX & ly & " " & YLay & " " & Wname & vbCrLf
            End If
            ' LSi grows by one element per layer, with layer ly stored at index ly-1. With zero
            ' layers the loop does not run and LSi is left as it was.
            ReDim Preserve LSi(ly - 1) : LSi(ly - 1) = SOILi

            'DATA UNITA' F=KIP/FT3,   t= F/FT3
            'DATA UNITA' (F = NEWTON/M3;    t= F/M2T   VEDI LAYERS (ISTx.DAT     t is kN/m3

            TesT = TesT & SP & SP & SP & "weight " & SL(SOILi).gd / gconv & " " & (SL(SOILi).gt - GW) / gconv & " " & GW / gconv & vbCrLf

            ' Appends the whole strength line; the clay or non-clay choice and any reduction
            ' factors are applied inside PAR_ADD_SOILstrength.
            TesT = TesT & SP & SP & SP & PAR_ADD_SOILstrength(SL(SOILi), MyU, tempCase0, useCase0, MyI)          'here we enter all strength parameters

            'New July 2020. Instruct that Atrest Ko  be recalculate here for Ko = 1-sin(FrMod) = 1-sin(atan(tan(phi)/F_Fr))
            If ReadjustKoBasedOnFR = True And tempCase0.F_Fr <> 1 Then
                ' Reduces the friction angle by atan(tan(FR)/F_Fr) and sets Ko = 1 - sin of the
                ' result. For example, FR 30 with F_Fr 1.25 gives about 24.79 deg and Ko about
                ' 0.5807. This happens only when F_Fr is not 1.
                newFR = SL(SOILi).FR
                phiradlocal = newFR * (System.Math.PI) / 180
                phiradlocal = System.Math.Atan(System.Math.Tan(phiradlocal) / tempCase0.F_Fr)
                newFR = phiradlocal * 180 / System.Math.PI
                ParatieKo = System.Math.Round(1 - Math.Sin(phiradlocal), 4)

                TesT = TesT & SP & SP & SP & "* User has selected to recalculate KoNC when the soil friction angle is modified, such as in Eurocode approach" & vbCrLf

                TesT = TesT & SP & SP & SP & "* KoNC will be recalculated based on new FRmod = ATAN(tan(" & Math.Round(SL(SOILi).FR, 3) & " deg)/" & Math.Round(tempCase0.F_Fr, 3) & ") = " & Math.Round(newFR, 3) & "deg" & vbCrLf
                TesT = TesT & SP & SP & SP & "* KoNC = (1-Sin(FRmod)) = (1 - sin(" & Math.Round(newFR, 3) & ") = " & Math.Round(ParatieKo, 4) & vbCrLf

                ' atrest fields: Ko, the soil's nOCR, then the boring's OCR for this layer.
                TesT = TesT & SP & SP & SP & "atrest " & System.Math.Round(ParatieKo, 5) & " " & SL(SOILi).nOCR & "  " & B.OCR(ly) & vbCrLf
            Else
                ' Without the readjustment, the soil's stored KoNC is written, rounded to 6
                ' places.
                TesT = TesT & SP & SP & SP & "atrest " & System.Math.Round(SL(SOILi).KoNC, 6) & " " & SL(SOILi).nOCR & "  " & B.OCR(ly) & vbCrLf
            End If

            DATA = PAR_ADD_SOILelastic(SL(SOILi))
            TesT = TesT & SP & SP & SP & DATA

            ' dconv is 1 in every unit branch, so Kz is written as stored.
            TesT = TesT & SP & SP & SP & "permeabil " & SL(SOILi).Kz / dconv & vbCrLf
            TesT = TesT & SP & SP & "Endl" & vbCrLf
            TesT = TesT & vbCrLf
        Next ly
        PAR_ADD_LAYERS = TesT
    End Function
    ''' <summary>
    ''' Non-clay soils get a single "Resistance" line. Clay soils get a "Clay" line, using base
    ''' values unless UseTempCode0 and the soil's UseInVariation are both set. In the factored case,
    ''' angles are reduced by atan(tan/F_Fr), Su is divided by F_Su, and Kp and Ka are rescaled.
    ''' Explanation lines starting with "*" precede the data.
    ''' </summary>
    Function PAR_ADD_SOILstrength(ByRef SL As Soil, ByVal MyU As Integer, ByVal tempCODE0 As SoilCodeCase, ByVal UseTempCode0 As Boolean, ByRef MyI As ProjectInformation) As String
        Dim TesT As String
        Dim tmpUN As Integer, PPPT As Double, M1 As Double, M2 As Double
        Dim eu As Double, kwu As Double
        Dim FRr As Double, KaCVr As Double, KpCVr As Double
        Dim O1 As Double, O2 As Double, O3 As Double, O4 As Double, O5 As Double, O6 As Double, O7 As Double, O8 As Double, O9 As Double
        Dim F_Fr As Double, F_Su As Double, F_gSTAB As Double, F_gDSTAB As Double, Su As Double, dispi As String, dispK As String
        Dim FRpeaktmp As Double, FRcvTMP As Double, KpPr As Double, KaPr As Double
        Dim F_RES As Double, F_DriveEarth As Double 'Added April 2020
        Dim KpTMP As Double, KaTMP As Double, FRTimeKoCoeff As Double

        TesT = Nothing
        tmpUN = -1             'Paratie metric  K/m'2  K/m2
        ' PPPT divides stresses (Su and c): 1000 when MyU is 1, the project's ConvC when MyU is 2
        ' or more. Su 50000 with MyU 1 is written as 50.
        PPPT = 1000
        If MyU >= 2 Then
            PPPT = MyI.ConvC
        End If
        If SL.IsClay = True Then
            ' tmpUN is 1 for undrained clay and 0 otherwise; the -1 set above is overwritten for
            ' clay and not used for non-clay.
            If SL.IsUndrained = True Then tmpUN = 1 Else tmpUN = 0     'UNDRAINED ANALYSIS FOR CLAY

            If UseTempCode0 = False Or SL.UseInVariation = False Then
                '#######################################
                eu = SL.Eu : kwu = SL.Kwu
                ' Modulus choice: SoilMSE clears kwu and falls back to E when Eu is 0, SoilSEC
                ' clears eu, and if both end up 0 eu takes E.
                If SL.SimpleClayType = SoilMechanicalCharacteristic.SoilMSE Then
                    kwu = 0
                    If eu = 0 Then eu = SL.E
                End If
                If SL.SimpleClayType = SoilMechanicalCharacteristic.SoilSEC Then eu = 0
                If eu = 0 And kwu = 0 Then eu = SL.E
                TesT = TesT & "*Set User Specified Default KaP, KpP for clay type soil" & vbCrLf
                TesT = TesT & "* Base parameters: UND=1 FRcv= " & Math.Round(SL.FRcv, 3) & ", KaCV= " & Math.Round(SL.KaCV, 3) & ", KpCV= " & Math.Round(SL.KpCV, 3) & ", FRpeak= " & Math.Round(SL.FRpeak, 3) & ", KaP= " & Math.Round(SL.KaP, 3) & ", KpP= " & Math.Round(SL.KpP, 3) & "Su= " & Math.Round(SL.Su / PPPT, 3) & vbCrLf
                ' Base clay fields: undrained flag, FRcv, KaCV, KpCV, FRpeak, KaP, KpP, Su/PPPT,
                ' eu, kwu. The angles are written unrounded.
                TesT = TesT & "Clay " & tmpUN & " " & SL.FRcv & " " & Math.Round(SL.KaCV, 3) & " " & Math.Round(SL.KpCV, 3) & " " & SL.FRpeak & " " & Math.Round(SL.KaP, 3) & " " & Math.Round(SL.KpP, 3) & " " & Math.Round(SL.Su / PPPT, 3) & " " & eu & " " & Math.Round(kwu, 3) & vbCrLf
                '#######################################
            Else
                '######  APPLY STRENGTH REDUCTION FACTORS  FROM DEFAULT STAGE:
                '######  for the clay diagram: THIS IS ONLY USEFUL IF USER CHOOSES A REDUCTION FROM VARIATION SHEET OTHERWISE
                '######            THESE ARE ALL EQUAL TO 1 DEPENDING ON THE DIAGRAM SELECTION: NO PROBLEM IN USING THE CODE FACTORS IN ANY CASE
                O1 = 1 : O2 = 1 : O3 = 1 : O4 = 1 : O5 = 1 : O6 = 1 : O7 = 1 : O8 = 1 : O9 = 1 : F_RES = 1 : F_DriveEarth = 1
                'SEE NOTES SAN0068.TXT  which explains why when using Paratie you cannnot modify Kp or Ka later
                F_Fr = tempCODE0.F_Fr
                F_Su = tempCODE0.F_Su
                F_gDSTAB = tempCODE0.F_gDSTAB
                F_gSTAB = tempCODE0.F_gSTAB
                ' M1 is the unreduced peak angle in radians; it is the reference for the Kp and Ka
                ' ratios below.
                M1 = SL.FRpeak * (System.Math.PI) / 180
                FRcvTMP = SL.FRcv * (System.Math.PI) / 180
                ' Reduced undrained strength: Su 60000 with F_Su 1.4 and MyU 1 gives about 42.857.
                Su = SL.Su / F_Su / PPPT
                ' Reduced peak angle in degrees: FRpeak 32 with F_Fr 1.25 gives atan(0.625/1.25),
                ' about 26.565.
                FRr = System.Math.Round(System.Math.Atan(Math.Tan(M1) / F_Fr) * 180 / System.Math.PI, 3)  'UPDATED NOV 2015 TO REDUCE PEAK STRENGTH WHEN USING UNDRAINED DIAGRAM.
                F_Su = tempCODE0.F_Su
                F_DriveEarth = tempCODE0.F_DriveEarth
                F_RES = tempCODE0.F_RES
                ' O2 is the divisor applied to every Kp value. When UseGlobalMultiplierInParatie
                ' is set, O2 and F_DriveEarth are reset to 1, so no earth factors reach Kp or Ka.
                O2 = tempCODE0.F_RES
                'Mar 2020
                If tempCODE0.UseGlobalMultiplierInParatie = True Then O2 = 1 : F_DriveEarth = 1

                '#######################################################################

                F_RES = 1 / tempCODE0.F_RES
                O3 = tempCODE0.F_gSTAB
                'Earth. Loads A M R earth loads like earth pres KaP KpP KaCV KpCV are interpreted
                'as unfavorable. Therefore F_dstab = FS_DriveEarth and Fres= FS_Resistance
                O5 = tempCODE0.F_LV : O6 = tempCODE0.F_LP : O7 = tempCODE0.F_EQ : O8 = tempCODE0.F_ANCH_T : O9 = tempCODE0.F_ANCH_P
                ' These "*" lines record in the output which factors were applied.
                dispi = "* Strength reduction code applied from default stage for Kp and Ka for this soil type. FS_Su = " & Math.Round(F_Su, 3) & vbCrLf
                dispi = dispi & "* Because Kp, Ka cannot be modified in future stages. FrCalc = ATAN(tan(FR)/FS)= ATAN[tan(FR)/" & Math.Round(F_Fr, 3) & "]" & vbCrLf
                dispi = dispi & "* FS_FR = " & F_Fr & ", FS_Su'= " & F_Su & vbCrLf
                dispi = dispi & "* Base Earth actions: Unfavorable FS_DriveEarth= " & Math.Round(tempCODE0.F_DriveEarth, 3) & ", Earth resistance Fearth.res= " & Math.Round(tempCODE0.F_RES, 3) & vbCrLf
                dispi = dispi & "* Base parameters: FRcv= " & Math.Round(SL.FRcv, 3) & ", KaCV= " & Math.Round(SL.KaCV, 3) & ", KpCV= " & Math.Round(SL.KpCV, 3) & ", FRpeak= " & Math.Round(SL.FRpeak, 3) & ", KaP= " & Math.Round(SL.KaP, 3) & ", KpP= " & Math.Round(SL.KpP, 3) & "Su= " & Math.Round(SL.Su / PPPT, 3) & vbCrLf
                dispi = dispi & "* Favorable Action Fgstab= " & Math.Round(F_gSTAB, 3) & ", Unfavorable Action FgDstab= " & Math.Round(F_gDSTAB, 3) & vbCrLf
                If tempCODE0.UseGlobalMultiplierInParatie = True Then
                    dispi = dispi & "*IMPORTANT: Strength adjustments FS_DriveEarth and FS_Resist not applied here because global results are multiplied at end by FS_DriveEarth" & vbCrLf
                    dispi = dispi & "* IMPORTANT: Used Unfavorable FS_DriveEarth= " & Math.Round(F_DriveEarth, 3) & ", Earth resistance Fearth.res= " & Math.Round(F_RES, 3) & vbCrLf
                End If
                M2 = FRr * (System.Math.PI) / 180
                FRTimeKoCoeff = System.Math.Round(SL.FRpeak, 3)

                ' KpTMP is the Rankine ratio Kp(reduced)/Kp(base), with Kp = (1+sin)/(1-sin). For
                ' 26.565 against 32 deg this is 2.618/3.2545, about 0.8044. A KpP of 3 then
                ' becomes about 2.413 before division by O2.
                If ModMain.Auto_SoilKP_Caquot = False Then
                    KpTMP = System.Math.Round((1 + Math.Sin(M2)) / (1 - Math.Sin(M2)) / ((1 + Math.Sin(M1)) / (1 - Math.Sin(M1))), 4)
                    KpPr = SL.KpP * KpTMP
                    KpPr *= 1 / O2
                    dispK = "*Calculate KpPcalc= (1/ Fres) x KpP x New Rankine Kp(" & FRr & " deg) / Base Rankine Kp(" & FRTimeKoCoeff & " deg) = " & Math.Round(KpPr, 3) & vbCrLf
                Else
                    ' With Auto_SoilKP_Caquot set, the soil's KpP is not used; Kp comes only from
                    ' Kp_ButteeTable at the reduced angle, divided by O2.
                    KpTMP = Kp_ButteeTable(0.0#, 0.0#, M2, True, True)
                    KpPr = KpTMP
                    KpPr *= 1 / O2
                    dispK = "*AutoCalculate KpPcalc= (1 / Fres) x KpP Caquot (" & FRr & " deg) = " & Math.Round(KpPr, 3) & vbCrLf
                End If

                '*** changed to this 7/1/2014
                '###########################################
                KpPr = Math.Round(KpPr, 4)

                ' The Ka ratio is the reciprocal of the Rankine Kp ratio, about 1.2432 in the
                ' example above. KaP 0.30 therefore becomes about 0.373, times F_DriveEarth.
                KaTMP = (1 - Math.Sin(M2)) / (1 + Math.Sin(M2)) / ((1 - Math.Sin(M1)) / (1 + Math.Sin(M1)))
                KaPr = SL.KaP * KaTMP * F_DriveEarth

                KaPr = Math.Round(KaPr, 4)
                dispK = dispK & "*Calculate KaPcalc=  FS_DriveEarth x KaP x New Rankine Ka(" & FRr & " deg) / Base Rankine Ka(" & FRTimeKoCoeff & " deg) = " & Math.Round(KaPr, 3) & vbCrLf
                ' The second pass repeats the rescaling for the constant-volume values. FRcv is
                ' the base angle, and FRpeaktmp holds the reduced FRcv despite its name.
                M1 = SL.FRcv * (System.Math.PI) / 180 'LAST PART WAS ADDED NOV 2015 TO CORRECT FD DIVISION BY TOG WHEN UNDRAINED. KEEP IN MIND MAY WANT TO UP[DATE TSOILS AS WELL]
                FRpeaktmp = System.Math.Round(System.Math.Atan(Math.Tan(SL.FRcv * (System.Math.PI) / 180) / F_Fr) * 180 / System.Math.PI, 3)

                M2 = FRpeaktmp * (System.Math.PI) / 180
                FRTimeKoCoeff = SL.FRcv
                If ModMain.Auto_SoilKP_Caquot = False Then
                    KpTMP = (1 + Math.Sin(M2)) / (1 - Math.Sin(M2)) / ((1 + Math.Sin(M1)) / (1 - Math.Sin(M1)))
                    ' The ratio is rounded to 4 places before multiplying here, whereas the peak
                    ' pass rounds the ratio itself inside the same expression.
                    KpCVr = SL.KpCV * System.Math.Round(KpTMP, 4)
                    KpCVr *= 1 / O2
                    dispK = dispK & "*Calculate KpCVcalc= (1/ Fres) x KpCV x New Rankine Kp(" & FRpeaktmp & " deg) / Base Rankine Kp(" & SL.FRcv & " deg) = " & Math.Round(KpCVr, 3) & vbCrLf
                Else
                    KpTMP = Kp_ButteeTable(0.0#, 0.0#, M2, True, True)
                    KpCVr = KpTMP
                    KpCVr *= 1 / O2
                    dispK = dispK & "*AutoCalculate KpCVcalc= (1 / Fres) x KpCV Caquot (" & M2 & " = " & Math.Round(KpCVr, 3) & vbCrLf

                End If
                KpCVr = Math.Round(KpCVr, 4)
                KaTMP = (1 - Math.Sin(M2)) / (1 + Math.Sin(M2)) / ((1 - Math.Sin(M1)) / (1 + Math.Sin(M1)))
                KaCVr = SL.KaCV * KaTMP * F_DriveEarth
                KaCVr = Math.Round(KaCVr, 4)
                dispK = dispK & "*Calculate KaCVcalc= FS_DriveEarth x KaCV x New Rankine Ka(" & FRpeaktmp & " deg) / Base Rankine Ka(" & FRTimeKoCoeff & " deg) = " & Math.Round(KaCVr, 3) & vbCrLf
                TesT = TesT & dispi
                TesT = TesT & dispK
                'MODIFIED OCT 2012 SO EU KWU USE DEFAULT IF NOT DEFINED
                eu = SL.Eu : kwu = SL.Kwu
                If SL.SimpleClayType = SoilMechanicalCharacteristic.SoilMSE Then
                    kwu = 0
                    If eu = 0 Then eu = SL.E
                End If
                If SL.SimpleClayType = SoilMechanicalCharacteristic.SoilSEC Then eu = 0
                TesT = TesT & "*Clay UND=1  FrCV  KaCV  KpCV   FRpeak KaPeak KpPeak  SU   EU   Kwu" & vbCrLf
                ' Factored clay fields, in the same order as the base line: reduced FRcv, KaCV,
                ' KpCV, reduced FRpeak, KaP, KpP, reduced Su, eu, kwu.
                TesT = TesT & "Clay " & tmpUN & " " & Math.Round(FRpeaktmp, 3) & " " & Math.Round(KaCVr, 4) & " " & Math.Round(KpCVr, 4) & " " & FRr & " " & Math.Round(KaPr, 4) & " " & Math.Round(KpPr, 4) & " " & Math.Round(Su, 4) & " " & Math.Round(eu, 4) & " " & Math.Round(kwu, 4) & vbCrLf
                '#######################################################################
            End If
            '####################################################################################################
        Else    'NOT CLAY
            ' Non-clay soils use no reduction factors here. c is divided by PPPT and FR is written
            ' in degrees. Zero Ka and Kp are written when UseParatieResistance is set, and the
            ' soil's KaP and KpP otherwise.
            If SL.UseParatieResistance = True Then
                TesT = TesT & "*Non-clay KaP & KpP set to zero designates that both Ka & Kp are calculated within Paratie" & vbCrLf
                TesT = TesT & "Resistance " & SL.c / PPPT & " " & SL.FR & " " & 0 & " " & 0 & vbCrLf          'SL.FR IN DEGREES
            Else
                TesT = TesT & "*Set User Specified Default KaP, KpP for non-clay layers" & vbCrLf
                TesT = TesT & "Resistance " & SL.c / PPPT & " " & SL.FR & " " & System.Math.Round(SL.KaP, 3) & " " & System.Math.Round(SL.KpP, 3) & vbCrLf          'SL.FR IN DEGREES
            End If
        End If
        PAR_ADD_SOILstrength = TesT
    End Function

End Module
