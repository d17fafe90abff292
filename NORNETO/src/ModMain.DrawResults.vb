' Draws the calculated results of one design section for stage MyN onto a Graphics surface. The
' axis calls run first and fill two arrays of graph settings, one per wall, plus hdrawF, which
' holds a code for the result kind in each graph slot; each result block then looks up its slot by
' that code. Each result kind is switched on by a fixed index into MyDrawMyResults and drawn for
' the left wall, then for the right wall when one is used, then for the active wall elements.
' Right-wall graphs take their horizontal scale from the matching left-wall graph, so both walls
' share one scale. Slope stability, supports, soil nails, reinforcements and cost estimation
' follow, and stage time and the legend are drawn last whether or not the stage was calculated.
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MODgraphs
Imports NORNETO.ModMain
Imports NORNETO.MODreports
Imports NORNETO.MOD_WallElements
Imports NORNETO.MODbracing


Partial Module ModMain


    ''' <summary>
    ''' MyN is the stage index and is used both for DS.Stages and for the per-stage arrays of
    ''' supports, nails and wall elements; MyXo and MyYo are the drawing origin, and MyDrawMyResults
    ''' is indexed by fixed positions, each switching one result kind on. DSindex is passed on to
    ''' the axis and slurry trench drawing only. Display options such as Show_Envelopes,
    ''' Show_GlobalEnvelopes, Show_MinMax, the Show_Ratio_* flags, MyFontSmall and WallSections are
    ''' read from module-level state rather than from parameters.
    ''' </summary>
    Public Sub Draw_MyResults(ByVal MyN As Integer, ByRef g As Graphics, ByVal MyXo As Double, ByVal MyYo As Double, ByRef MyWidth As Integer, ByRef MyHeight As Integer, ByRef DS As DesignSection, ByRef DrawLegendHereB As Boolean,
                              ByRef MyFontTitle As Font, ByRef MyFont As Font, ByRef ShowSlopeVALSB1 As Boolean, ByRef ShowSlopeSelectedSlicesB1 As Boolean, ByRef MyDrawMyResults() As Boolean, ByRef DSindex As Integer)
        'this function draws the results for a design section

        Dim ShowSpringsMaxMin As Boolean = True

        ' Both the section and stage MyN must be calculated, or every result diagram is skipped;
        ' the stage time and legend blocks after this If still run. Or evaluates both sides, so
        ' MyN must be a valid stage index even when DS.IsCalculated is False.
        If DS.Stages(MyN).IsCalculated = False Or DS.IsCalculated = False Then
        Else

            'Draw results for DS proper
            Dim hGrapha() As GraphSetting '<--------- this array stores the graph settings along the x-axis for the left wall
            ' hGrapha and hGraphaW are declared without a size and are passed to the axis calls
            ' below, which are expected to fill them; every later block reads hGrapha(slot).ScaleX
            ' and passes hGrapha or hGraphaW to the drawing routines.
            Dim hGraphaW() As GraphSetting '<--------- this array stores the graph settings along the x-axis for the right wall
            ' Each position of hdrawF matches a slot in the graph arrays and holds a code for the
            ' result kind placed there: 1 moment, 2 shear, 3 deflection, 4 axial force, 5
            ' hydraulic gradient, 6 ratio diagrams, 7 slurry trench. The code blocks below find
            ' their slot by scanning for that code.
            Dim hdrawF() As Integer '<-------array containing the indices of the different results drawn
            ' These keep the moment and shear horizontal scales for Draw_SupportR further down;
            ' they stay 0 when those diagrams are switched off.
            Dim h1scaleX As Double = 0, h2scaleX As Double = 0

            Try
                Dim RightWallB As Boolean = False
                ' There is a right wall only when MyWall has more than one entry and the section
                ' asks for it; the same two-part test guards most right-wall drawing below.
                If DS.MyWall.GetUpperBound(0) > 0 And DS.UseRightWall = True Then RightWallB = True

                '3] draw the x-axis for wall
                If DS.MyWall(0).WallType <> 7 And DS.MyWall(DS.MyWall.GetUpperBound(0)).WallType <> 7 Then


                    ' A wall type of 7 at either end of MyWall sends the axis drawing to the
                    ' _RT_Wall variant instead; the standard path uses the left stacking type
                    ' StackDiagramsTypeL and wall index 0.
                    Draw_MyXaxis(g, MyN, DS.MyWall, hGrapha, DS.GlobalXY, hdrawF, CInt(MyXo), CInt(MyYo), RightWallB, 0, DS.MyInfo, DS.StackDiagramsTypeL, MyFontTitle, MyFont, DS, DSindex)

                Else

                    ' The _RT_Wall variant gets DS.ProjectInfo in place of DS.MyInfo and takes no
                    ' stacking type or DSindex.
                    Draw_MyXaxis_RT_Wall(g, MyN, DS.MyWall, hGrapha, DS.GlobalXY, hdrawF, CInt(MyXo), CInt(MyYo), RightWallB, 0, DS.ProjectInfo, DS, MyFontTitle, MyFont)

                End If

                If DS.MyWall.GetUpperBound(0) > 0 And DS.UseRightWall = True Then
                    If DS.MyWall(1).WallType <> 7 And DS.MyWall(DS.MyWall.GetUpperBound(0)).WallType <> 7 Then

                        ' The right wall fills its own settings array, hGraphaW, but writes into
                        ' the same hdrawF, so the slot lookups below see whatever this second call
                        ' leaves there.
                        Draw_MyXaxis(g, MyN, DS.MyWall, hGraphaW, DS.GlobalXY, hdrawF, CInt(MyXo), CInt(MyYo), RightWallB, 1, DS.MyInfo, DS.StackDiagramsTypeR, MyFontTitle, MyFont, DS, DSindex)

                    Else

                        ' Same _RT_Wall choice for the right wall, tested on MyWall(1) and the
                        ' last wall entry, with wall index 1.
                        Draw_MyXaxis_RT_Wall(g, MyN, DS.MyWall, hGraphaW, DS.GlobalXY, hdrawF, CInt(MyXo), CInt(MyYo), RightWallB, 1, DS.ProjectInfo, DS, MyFontTitle, MyFont)

                    End If

                    'gives the right wall axes the same scale as the left wall axes


                    Try

                        Dim kk As Integer
                        ' Copies each left slot's ScaleX into the right slot with the same index,
                        ' so a value of 2 on the left becomes 2 on the right. If hGraphaW has more
                        ' slots than hGrapha, the index error ends the copy and the empty Catch
                        ' ignores it.
                        For kk = 0 To hGraphaW.GetUpperBound(0)
                            If hGraphaW(kk).ScaleX <> hGrapha(kk).ScaleX Then
                                hGraphaW(kk).ScaleX = hGrapha(kk).ScaleX
                            End If
                        Next

                    Catch ex As Exception
                    End Try

                End If

            Catch ex As Exception

            End Try

            ' The stress diagrams in positions 0 to 7 and 23 all draw into slot 0 of the graph
            ' arrays, whatever hdrawF holds there.
            If MyDrawMyResults(0) = True Then
                '1]                     draw lateral earth stresses
                'DESCRIPTION
                '           draws the natural earth pressures (IsActive & Passive) and
                '           the at rest earth pressures of the wall moving away from the soil
                '        in a graph scaled according to hGrapha(ll).scaleX And hGrapha(ll).scaleY

                If DS.MyWall(0).WallType <> 7 Then

                    ' Setting ScaleY from GlobalXY keeps the vertical axis of the graph in step
                    ' with the depth scale of the section drawing.
                    hGrapha(0).ScaleY = DS.GlobalXY.ScaleY

                    ' The left slot's ScaleX is passed in explicitly as well as the graph setting
                    ' itself.
                    Draw_LateralStresses(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo, hGrapha(0), MyFont)

                ElseIf DS.MyWall(0).WallType = 7 Then

                    ' Type 7 walls use their own routine and their RT_Wal entry at the same index,
                    ' and take no graph setting or font.
                    Draw_LateralStresses_RT_Wall(g, MyN, DS.MyWall(0), DS.RT_Wal(0), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo)

                End If


                ' The right wall is drawn only when it is enabled and MyWall really has a second
                ' entry, so MyWall(1) below is in range.
                If DS.UseRightWall = True And DS.MyWall.GetUpperBound(0) > 0 Then

                    If DS.MyWall(1).WallType <> 7 Then

                        hGrapha(0).ScaleY = DS.GlobalXY.ScaleY
                        ' The right slot is forced to the left ScaleX before drawing, so equal
                        ' stresses on both walls plot at equal widths.
                        hGraphaW(0).ScaleX = hGrapha(0).ScaleX

                        ' Right-wall stresses go into hGraphaW(0) but are scaled by the left
                        ' slot's ScaleX.
                        Draw_LateralStresses(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo, hGraphaW(0), MyFont)

                    ElseIf DS.MyWall(1).WallType = 7 Then

                        Draw_LateralStresses_RT_Wall(g, MyN, DS.MyWall(1), DS.RT_Wal(1), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo)

                    End If

                End If

            End If

            ' Total vertical stresses have no type 7 branch; every wall type uses
            ' Draw_TotalVerticalStresses.
            If MyDrawMyResults(1) = True Then

                '2]                     draw Total Vertical Stresses
                '       'DESCRIPTION
                '        draws TotalVstresses(i) in a graph scaled according to hGrapha(ll).scaleX And hGrapha(ll).scaleY
                hGrapha(0).ScaleY = DS.GlobalXY.ScaleY


                Draw_TotalVerticalStresses(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo, hGrapha(0), MyFont)

                If DS.UseRightWall = True And DS.MyWall.GetUpperBound(0) > 0 Then


                    hGrapha(0).ScaleY = DS.GlobalXY.ScaleY


                    ' The left ScaleX and the right graph slot are paired here in the same way as
                    ' for the lateral stresses.
                    Draw_TotalVerticalStresses(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo, hGraphaW(0), MyFont)

                End If

            End If

            ' Effective vertical stresses follow the same left, then optional right, pattern, with
            ' type 7 walls drawn by Draw_VerticalStresses_RT_Wall.
            If MyDrawMyResults(2) = True Then
                '3]                     draw effective Vertical Stresses
                '       'DESCRIPTION
                '        draws effVstresses(i) in a graph scaled according to hGrapha(ll).scaleX And hGrapha(ll).scaleY


                If DS.MyWall(0).WallType <> 7 Then

                    hGrapha(0).ScaleY = DS.GlobalXY.ScaleY

                    Draw_EffectiveVerticalStresses(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo, hGrapha(0), MyFont)

                ElseIf DS.MyWall(0).WallType = 7 Then

                    Draw_VerticalStresses_RT_Wall(g, MyN, DS.MyWall(0), DS.RT_Wal(0), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo)

                End If

                If DS.UseRightWall = True And DS.MyWall.GetUpperBound(0) > 0 Then

                    If DS.MyWall(1).WallType <> 7 Then

                        hGrapha(0).ScaleY = DS.GlobalXY.ScaleY

                        ' Left scale with right slot, as in the other stress blocks.
                        Draw_EffectiveVerticalStresses(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo, hGraphaW(0), MyFont)

                    ElseIf DS.MyWall(1).WallType = 7 Then

                        Draw_VerticalStresses_RT_Wall(g, MyN, DS.MyWall(1), DS.RT_Wal(1), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo)

                    End If

                End If

            End If


            ' Net line load has no type 7 branch, and the right-wall call below checks only
            ' UseRightWall.
            If MyDrawMyResults(3) = True Then

                'lq]                     draw NetLineLoadonWall Stresses
                '       'DESCRIPTION
                '        draws NetLineLoadonWall(i) in a graph scaled according to hGrapha(ll).scaleX And hGrapha(ll).scaleY

                Try
                    Draw_NetLineLoadonWall(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo, hGrapha(0), MyFont)
                    ' Without the upper-bound test used elsewhere, a missing MyWall(1) raises an
                    ' error; the surrounding Try then ends this block without stopping later
                    ' diagrams.
                    If DS.UseRightWall = True Then Draw_NetLineLoadonWall(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo, hGraphaW(0), MyFont)
                Catch ex As Exception
                End Try

            End If

            ' Net water stresses use slot 0 for both walls and have no type 7 branch.
            If MyDrawMyResults(4) = True Then

                'lr]                     draw Net Water effective Vertical Stresses
                '       'DESCRIPTION
                'draws NetWaterA(i),NetWaterP(i) in a graph scaled according to hGrapha(ll).scaleX And hGrapha(ll).scaleY
                Draw_NetWaterStresses(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo, hGrapha(0), MyFont)


                If DS.UseRightWall = True And DS.MyWall.GetUpperBound(0) > 0 Then

                    Draw_NetWaterStresses(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo, hGraphaW(0), MyFont)

                End If

            End If

            If MyDrawMyResults(5) = True Then


            End If

            ' Water stresses switch to Draw_WaterStresses_RT_Wall for any type 7 wall, taken here
            ' as the Else of the type test.
            If MyDrawMyResults(6) = True Then

                '5]                     draw Water Stresses
                '       'DESCRIPTION
                '        draws WaterA(i) And WaterP(i) in a graph scaled according to hGrapha(ll).scaleX And hGrapha(ll).scaleY

                If DS.MyWall(0).WallType <> 7 Then

                    hGrapha(0).ScaleY = DS.GlobalXY.ScaleY

                    Draw_WaterStresses(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo, hGrapha(0), MyFont)

                Else

                    Draw_WaterStresses_RT_Wall(g, MyN, DS.MyWall(0), DS.RT_Wal(0), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo)

                End If

                If DS.UseRightWall = True And DS.MyWall.GetUpperBound(0) > 0 Then

                    If DS.MyWall(1).WallType <> 7 Then

                        hGrapha(0).ScaleY = DS.GlobalXY.ScaleY

                        Draw_WaterStresses(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo, hGraphaW(0), MyFont)

                    Else

                        Draw_WaterStresses_RT_Wall(g, MyN, DS.MyWall(1), DS.RT_Wal(1), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo)

                    End If

                End If

            End If

            ' The surcharge position draws Draw_SurchargeStresses for standard walls and
            ' Draw_VerticalQy_RT_Wall for type 7 walls.
            If MyDrawMyResults(7) = True Then

                '6]                     draw Local SurchargeStresses
                '       'DESCRIPTION
                'draws qh(i) in a graph scaled according to hGrapha(ll).scaleX And hGrapha(ll).scaleY


                If DS.MyWall(0).WallType <> 7 Then

                    hGrapha(0).ScaleY = DS.GlobalXY.ScaleY

                    Draw_SurchargeStresses(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo, hGrapha(0), MyFont)

                Else

                    Draw_VerticalQy_RT_Wall(g, MyN, DS.MyWall(0), DS.RT_Wal(0), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo)

                End If

                If DS.UseRightWall = True And DS.MyWall.GetUpperBound(0) > 0 Then


                    If DS.MyWall(1).WallType <> 7 Then

                        hGrapha(0).ScaleY = DS.GlobalXY.ScaleY

                        Draw_SurchargeStresses(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo, hGraphaW(0), MyFont)

                    Else

                        Draw_VerticalQy_RT_Wall(g, MyN, DS.MyWall(1), DS.RT_Wal(1), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo)

                    End If

                End If


            End If

            ' Seismic stresses sit at position 23 of the flags but still use graph slot 0, like
            ' the other stresses.
            If MyDrawMyResults(23) = True Then

                '23]                     draw Seismic Stresses
                '       'DESCRIPTION
                'draws the seismic stresses in a graph scaled according to hGrapha(ll).scaleX And hGrapha(ll).scaleY
                hGrapha(0).ScaleY = DS.GlobalXY.ScaleY

                Draw_SeismicStresses(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo, hGrapha(0), MyFont)

                If DS.UseRightWall = True And DS.MyWall.GetUpperBound(0) > 0 Then

                    hGrapha(0).ScaleY = DS.GlobalXY.ScaleY

                    Draw_SeismicStresses(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(0).ScaleX, MyXo, MyYo, hGraphaW(0), MyFont)

                End If

            End If

            ' The slot index found for the moment lookup is stored in SpringMemLocIndex, and the
            ' one for shear in BraceMemLoc.
            Dim SpringMemLocIndex As Integer = 0, BraceMemLoc As Integer = 0

            If MyDrawMyResults(8) = True Then

                '7] draw Moment Diagram

                '______________________________________________
                Dim jj1 As Integer
                ' Finds the moment slot. When hdrawF is {1, 2, 3}, the loop exits at jj1 = 0, and
                ' shear and deflection later land in slots 1 and 2. If no entry holds 1, jj1 ends
                ' at the upper bound plus one.
                Dim jj = hdrawF.GetUpperBound(0)
                For jj1 = 0 To jj
                    If hdrawF(jj1) = 1 Then
                        SpringMemLocIndex = jj1
                        Exit For
                    End If
                Next

                ' The left moment graph is left on autoscale, while the right graph below is
                ' switched off it and given the left ScaleX, so the left wall sets the moment
                ' scale for both.
                hGrapha(jj1).UseAutoScale = True

                hGrapha(jj1).ScaleY = DS.GlobalXY.ScaleY


                ' Global envelope first, stage envelope next, current stage last, so the current
                ' diagram is painted over the envelopes.
                If Show_GlobalEnvelopes = True Then Draw_MomentEnvelopeGlobal(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, True, hGrapha(jj1), MyFont)
                If Show_Envelopes = True Then Draw_MomentEnvelope(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, True, hGrapha(jj1), MyFont)
                Draw_Moment(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, False, hGrapha(jj1), MyFont)
                ' Read after the left drawing calls, so it picks up any ScaleX those calls leave
                ' in the graph setting; Draw_SupportR uses it when moments are shown.
                h1scaleX = hGrapha(jj1).ScaleX
                If DS.UseRightWall = True And DS.MyWall.GetUpperBound(0) > 0 Then
                    hGraphaW(jj1).UseAutoScale = False
                    ' The copy comes before the right-wall calls so they draw with the scale the
                    ' left wall has just set.
                    hGraphaW(jj1).ScaleX = hGrapha(jj1).ScaleX

                    If Show_GlobalEnvelopes = True Then Draw_MomentEnvelopeGlobal(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, True, hGraphaW(jj1), MyFont)
                    If Show_Envelopes = True Then Draw_MomentEnvelope(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, True, hGraphaW(jj1), MyFont)

                    Draw_Moment(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, False, hGraphaW(jj1), MyFont)
                End If

                Try

                    Dim kkw As Integer

                    ' Wall elements are drawn after the walls, each on the graph of the wall it
                    ' belongs to, and always with the left ScaleX.
                    For kkw = 0 To DS.WallElements.GetUpperBound(0)

                        ' Elements that are inactive at stage MyN are skipped by every element
                        ' loop in this routine.
                        If Not DS.WallElements(kkw).IsActive(MyN) Then Continue For 'If the section is set as inactive at run time we do not have to draw results

                        ' WallIndex 0 uses the left graph and 1 the right; an element with any
                        ' other index is not drawn here.
                        If DS.WallElements(kkw).WallIndex = 0 Then

                            If Show_GlobalEnvelopes = True Then DS.WallElements(kkw).Draw_MomentEnvelopeGlobal(g, MyN, DS.WallElements(kkw), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, True, hGrapha(jj1), MyFont, WallSections)
                            If Show_Envelopes = True Then DS.WallElements(kkw).Draw_MomentEnvelope(g, MyN, DS.WallElements(kkw), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, True, hGrapha(jj1), MyFont, WallSections)
                            DS.WallElements(kkw).Draw_Moment(g, MyN, DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, False, hGrapha(jj1), MyFont)

                        ElseIf DS.WallElements(kkw).WallIndex = 1 Then

                            If Show_GlobalEnvelopes = True Then DS.WallElements(kkw).Draw_MomentEnvelopeGlobal(g, MyN, DS.WallElements(kkw), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, True, hGraphaW(jj1), MyFont, WallSections)
                            If Show_Envelopes = True Then DS.WallElements(kkw).Draw_MomentEnvelope(g, MyN, DS.WallElements(kkw), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, True, hGraphaW(jj1), MyFont, WallSections)
                            DS.WallElements(kkw).Draw_Moment(g, MyN, DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, False, hGraphaW(jj1), MyFont)

                        End If

                    Next
                Catch ex As Exception

                End Try

            End If

            If MyDrawMyResults(9) = True Then


                '8] draw Shear Diagram
                '______________________________________________

                Dim jj1 As Integer
                Dim jj = hdrawF.GetUpperBound(0)
                For jj1 = 0 To jj
                    ' Finds the shear slot by code 2; the same one-past-the-end result applies
                    ' when the code is missing.
                    If hdrawF(jj1) = 2 Then Exit For
                Next
                BraceMemLoc = jj1

                ' ShowSpringsMaxMin starts True and is replaced by Show_MinMax only when stage 0
                ' uses springs; the flag comes from stage 0, not from stage MyN.
                If DS.Stages(0).UseSprings = True Then
                    ShowSpringsMaxMin = Show_MinMax
                End If

                hGrapha(jj1).ScaleY = DS.GlobalXY.ScaleY

                ' Shear envelope routines take no stage index; the global envelope gets the whole
                ' section and the stage envelope and current shear get DS.Stages(0).
                If Show_GlobalEnvelopes = True Then Draw_ShearEnvelopeGlobal(g, DS.MyWall(0), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGrapha(jj1), MyFont, ShowSpringsMaxMin, DS)
                If Show_Envelopes = True Then Draw_ShearEnvelope(g, DS.MyWall(0), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGrapha(jj1), MyFont, ShowSpringsMaxMin, DS.Stages(0))
                Draw_Shear(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGrapha(jj1), MyFont, DS.Stages(0))

                ' Saved for Draw_SupportR, which gets it together with the shear flag
                ' MyDrawMyResults(9).
                h2scaleX = hGrapha(jj1).ScaleX
                If DS.UseRightWall = True And DS.MyWall.GetUpperBound(0) > 0 Then
                    hGrapha(0).ScaleY = DS.GlobalXY.ScaleY
                    ' The right wall draws into hGraphaW(jj1) at the left ScaleX, which is passed
                    ' as an argument; the right setting's own ScaleX is not changed here.
                    If Show_GlobalEnvelopes = True Then Draw_ShearEnvelopeGlobal(g, DS.MyWall(1), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGraphaW(jj1), MyFont, ShowSpringsMaxMin, DS)
                    If Show_Envelopes = True Then Draw_ShearEnvelope(g, DS.MyWall(1), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGraphaW(jj1), MyFont, ShowSpringsMaxMin, DS.Stages(0))
                    Draw_Shear(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGraphaW(jj1), MyFont, DS.Stages(0))
                End If
                '---------------------------------------------

                Try

                    Dim kkw As Integer

                    For kkw = 0 To DS.WallElements.GetUpperBound(0)

                        If Not DS.WallElements(kkw).IsActive(MyN) Then Continue For 'If the section is set as inactive at run time we do not have to draw results

                        If DS.WallElements(kkw).WallIndex = 0 Then

                            ' Element shear routines also receive WallSections and MyN, and follow
                            ' the same order as the walls: global envelope, stage envelope, then
                            ' current shear.
                            If Show_GlobalEnvelopes = True Then DS.WallElements(kkw).Draw_ShearEnvelopeGlobal(g, DS.WallElements(kkw), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGrapha(jj1), MyFont, ShowSpringsMaxMin, DS, WallSections, MyN)
                            If Show_Envelopes = True Then DS.WallElements(kkw).Draw_ShearEnvelope(g, DS.WallElements(kkw), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGrapha(jj1), MyFont, ShowSpringsMaxMin, DS.Stages(0), WallSections, MyN)
                            DS.WallElements(kkw).Draw_Shear(g, MyN, DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGrapha(jj1), MyFont, DS.Stages(0))

                        ElseIf DS.WallElements(kkw).WallIndex = 1 Then

                            If Show_GlobalEnvelopes = True Then DS.WallElements(kkw).Draw_ShearEnvelopeGlobal(g, DS.WallElements(kkw), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGraphaW(jj1), MyFont, ShowSpringsMaxMin, DS, WallSections, MyN)
                            If Show_Envelopes = True Then DS.WallElements(kkw).Draw_ShearEnvelope(g, DS.WallElements(kkw), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGraphaW(jj1), MyFont, ShowSpringsMaxMin, DS.Stages(0), WallSections, MyN)
                            DS.WallElements(kkw).Draw_Shear(g, MyN, DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGraphaW(jj1), MyFont, DS.Stages(0))

                        End If

                    Next
                Catch ex As Exception

                End Try


            End If

            ' Axial force sits at position 28 of the flags and looks up graph code 4.
            If MyDrawMyResults(28) = True Then
                '9] draw Axial Force Diagram
                Dim jj1 As Integer
                Dim jj = hdrawF.GetUpperBound(0)
                For jj1 = 0 To jj
                    If hdrawF(jj1) = 4 Then Exit For
                Next

                ' Repeats the spring check from the shear block so the flag is set even when shear
                ' is switched off; it is not passed to any axial routine below.
                If DS.Stages(0).UseSprings = True Then
                    ShowSpringsMaxMin = Show_MinMax
                End If

                hGrapha(jj1).UseAutoScale = True
                hGrapha(jj1).ScaleY = DS.GlobalXY.ScaleY

                ' The geotechnical capacity line is drawn only once that stage's capacity is
                ' calculated, and before the force diagram so the force is painted on top.
                If DS.Stages(MyN).AxialGeoIsCalculated Then Draw_WallAxialGeoCap(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, False, hGrapha(jj1), MyFont)
                Draw_WallAxialForce(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, False, hGrapha(jj1), MyFont)


                If DS.UseRightWall = True And DS.MyWall.GetUpperBound(0) > 0 Then
                    ' Autoscale is switched off on the right graph but its ScaleX is not copied
                    ' here; the left ScaleX reaches the right-wall calls as an argument.
                    hGraphaW(jj1).UseAutoScale = False


                    ' The right wall's capacity flag is read from StagesR, the right-wall stage
                    ' list, rather than from Stages.
                    If DS.StagesR(MyN).AxialGeoIsCalculated Then Draw_WallAxialGeoCap(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, False, hGraphaW(jj1), MyFont)
                    Draw_WallAxialForce(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, False, hGraphaW(jj1), MyFont)

                End If


                Try

                    Dim kkw As Integer

                    ' Element axial force diagrams have no envelope variants; only the current
                    ' stage is drawn.
                    For kkw = 0 To DS.WallElements.GetUpperBound(0)

                        If Not DS.WallElements(kkw).IsActive(MyN) Then Continue For 'If the section is set as inactive at run time we do not have to draw results

                        If DS.WallElements(kkw).WallIndex = 0 Then

                            DS.WallElements(kkw).Draw_AxialForce(g, MyN, DS.WallElements(kkw), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, False, hGrapha(jj1), MyFont)


                        ElseIf DS.WallElements(kkw).WallIndex = 1 Then


                            DS.WallElements(kkw).Draw_AxialForce(g, MyN, DS.WallElements(kkw), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, False, hGraphaW(jj1), MyFont)

                        End If

                    Next
                Catch ex As Exception

                End Try


            End If

            '-------------------------------------------------------------------------------------------------

            'draw combined ratio
            If Show_Ratio_Combined = True Then

                Try

                    ' Ratio bars are drawn against GlobalXY only, without a graph slot or scale,
                    ' and use the module-level small font. Each call has its own Try, so one
                    ' failure does not stop the others.
                    Draw_CombinedRatio(g, MyN, DS.MyWall(0), DS.GlobalXY, MyXo, MyYo, MyFontSmall)
                Catch ex As Exception

                End Try





                Try

                    Dim kkw As Integer

                    ' Element ratio loops draw every active element whatever its WallIndex, unlike
                    ' the diagram loops above, which split elements by wall.
                    For kkw = 0 To DS.WallElements.GetUpperBound(0)

                        If Not DS.WallElements(kkw).IsActive(MyN) Then Continue For 'If the section is set as inactive at run time we do not have to draw results

                        DS.WallElements(kkw).Draw_CombinedRatio(g, MyN, DS.WallElements(kkw), DS.GlobalXY, MyXo, MyYo, MyFontSmall)

                    Next
                Catch ex As Exception

                End Try
            End If

            'draw moment ratio
            If Show_Ratio_Moment = True Then

                Try
                    ' The moment ratio follows the same wall-then-elements order as the combined
                    ' ratio.
                    Draw_MomentRatio(g, MyN, DS.MyWall(0), DS.GlobalXY, MyXo, MyYo, MyFontSmall)
                Catch ex As Exception

                End Try


                Try

                    Dim kkw As Integer

                    For kkw = 0 To DS.WallElements.GetUpperBound(0)

                        If Not DS.WallElements(kkw).IsActive(MyN) Then Continue For 'If the section is set as inactive at run time we do not have to draw results

                        DS.WallElements(kkw).Draw_MomentRatio(g, MyN, DS.WallElements(kkw), DS.GlobalXY, MyXo, MyYo, MyFontSmall)

                    Next
                Catch ex As Exception

                End Try

            End If

            'draw shear ratio
            If Show_Ratio_Shear = True Then

                Try

                    ' The shear ratio for the left wall; the right wall's ratios are drawn
                    ' together after all three left-wall blocks.
                    Draw_ShearRatio(g, MyN, DS.MyWall(0), DS.GlobalXY, MyXo, MyYo, MyFontSmall)
                Catch ex As Exception

                End Try


                Try

                    Dim kkw As Integer

                    For kkw = 0 To DS.WallElements.GetUpperBound(0)

                        If Not DS.WallElements(kkw).IsActive(MyN) Then Continue For 'If the section is set as inactive at run time we do not have to draw results

                        DS.WallElements(kkw).Draw_ShearRatio(g, MyN, DS.WallElements(kkw), DS.GlobalXY, MyXo, MyYo, MyFontSmall)

                    Next
                Catch ex As Exception

                End Try

            End If
            ' Right-wall ratios depend only on UseRightWall and the three ratio flags; there is no
            ' check on the MyWall upper bound, so a missing MyWall(1) is caught by each Try.
            If DS.UseRightWall = True Then
                If Show_Ratio_Combined = True Then
                    Try

                        Draw_CombinedRatio(g, MyN, DS.MyWall(1), DS.GlobalXY, MyXo, MyYo, MyFontSmall)
                    Catch ex As Exception

                    End Try
                End If

                If Show_Ratio_Moment = True Then
                    Try
                        Draw_MomentRatio(g, MyN, DS.MyWall(1), DS.GlobalXY, MyXo, MyYo, MyFontSmall)
                    Catch ex As Exception

                    End Try
                End If

                If Show_Ratio_Shear = True Then

                    Try

                        Draw_ShearRatio(g, MyN, DS.MyWall(1), DS.GlobalXY, MyXo, MyYo, MyFontSmall)
                    Catch ex As Exception

                    End Try
                End If
            End If

            ' Starts at -1 and becomes the deflection ScaleX only when deflections are drawn; the
            ' settlement diagram receives whatever value it holds.
            Dim hXoRes As Double = -1
            If MyDrawMyResults(10) = True Then

                '10] draw Deflection Diagram

                Dim jj1 As Integer
                Dim jj = hdrawF.GetUpperBound(0)
                For jj1 = 0 To jj
                    ' Finds the deflection slot by code 3.
                    If hdrawF(jj1) = 3 Then Exit For
                Next

                ' Deflection order matches moment and shear: global envelope, stage envelope,
                ' current stage, then user-entered deflections, which are drawn for the left wall
                ' only.
                If Show_GlobalEnvelopes = True Then Draw_DeflectionsGlobal(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGrapha(jj1), MyFont)
                If Show_Envelopes = True Then Draw_DeflectionsEnvelope(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGrapha(jj1), MyFont)
                Draw_Deflections(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGrapha(jj1), MyFont)
                Draw_UserDeflections(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGrapha(jj1), MyFont, 0, 0)
                If DS.UseRightWall = True And DS.MyWall.GetUpperBound(0) > 0 Then
                    hGrapha(0).ScaleY = DS.GlobalXY.ScaleY

                    If Show_GlobalEnvelopes = True Then Draw_DeflectionsGlobal(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGraphaW(jj1), MyFont)
                    If Show_Envelopes = True Then Draw_DeflectionsEnvelope(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGraphaW(jj1), MyFont)
                    Draw_Deflections(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGraphaW(jj1), MyFont)

                End If

                ' Taken from the left slot after drawing, so settlements share the left deflection
                ' scale.
                hXoRes = hGrapha(jj1).ScaleX

            End If

            Try
                If MyDrawMyResults(24) = True Then

                    '11] draw Settlement Diagram
                    If hXoRes < 0 Then
                    End If

                    ' Settlements are read from the stage objects rather than from the walls; the
                    ' right wall's come from StagesR(MyN).
                    Draw_Settlements(g, MyN, DS.Stages(MyN), DS.GlobalXY, hXoRes, MyXo, MyYo)
                    If DS.UseRightWall = True Then Draw_Settlements(g, MyN, DS.StagesR(MyN), DS.GlobalXY, hXoRes, MyXo, MyYo)


                End If
            Catch ex As Exception

            End Try

            If MyDrawMyResults(29) = True Then
                Try

                    'HydraulicGradient
                    Dim jj1 As Integer
                    Dim jj = hdrawF.GetUpperBound(0)
                    For jj1 = 0 To jj
                        ' Hydraulic gradient uses code 5. The right-wall call below checks only
                        ' UseRightWall; the Try covers failures.
                        If hdrawF(jj1) = 5 Then Exit For
                    Next

                    Draw_HydraulicGradient(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGrapha(jj1), MyFont)

                    If DS.UseRightWall = True Then Draw_HydraulicGradient(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGraphaW(jj1), MyFont)

                Catch ex As Exception
                End Try
            End If

            ' The three ratio diagrams (positions 32, 31 and 30) all look up code 6, so they share
            ' one graph slot and overlay one another.
            If MyDrawMyResults(32) = True Then
                Try

                    'draw shear ratio diagrams

                    Dim jj1 As Integer
                    Dim jj = hdrawF.GetUpperBound(0)
                    For jj1 = 0 To jj
                        If hdrawF(jj1) = 6 Then Exit For
                    Next


                    Draw_WallShearRatioDiagram(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, True, hGrapha(jj1), MyFont)
                    If DS.UseRightWall = True Then Draw_WallShearRatioDiagram(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, True, hGraphaW(jj1), MyFont)


                    Dim kkw As Integer

                    For kkw = 0 To DS.WallElements.GetUpperBound(0)

                        If Not DS.WallElements(kkw).IsActive(MyN) Then Continue For 'If the section is set as inactive at run time we do not have to draw results

                        If DS.WallElements(kkw).WallIndex = 0 Then

                            ' For ratio diagrams, any element whose WallIndex is not 0 goes to the
                            ' right graph, not only index 1.
                            DS.WallElements(kkw).Draw_WallShearRatioDiagram(g, MyN, DS.WallElements(kkw), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, True, hGrapha(jj1), MyFont)

                        Else

                            DS.WallElements(kkw).Draw_WallShearRatioDiagram(g, MyN, DS.WallElements(kkw), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, True, hGraphaW(jj1), MyFont)

                        End If

                    Next

                Catch ex As Exception
                End Try
            End If

            If MyDrawMyResults(31) = True Then
                Try

                    'draw moment ratio diagrams

                    Dim jj1 As Integer
                    Dim jj = hdrawF.GetUpperBound(0)
                    For jj1 = 0 To jj
                        If hdrawF(jj1) = 6 Then Exit For
                    Next


                    ' The moment ratio diagram is drawn into the same slot as the shear ratio
                    ' diagram above it.
                    Draw_WallMomentRatioDiagram(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, True, hGrapha(jj1), MyFont)
                    If DS.UseRightWall = True Then Draw_WallMomentRatioDiagram(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, True, hGraphaW(jj1), MyFont)


                    Dim kkw As Integer

                    For kkw = 0 To DS.WallElements.GetUpperBound(0)

                        If Not DS.WallElements(kkw).IsActive(MyN) Then Continue For 'If the section is set as inactive at run time we do not have to draw results

                        If DS.WallElements(kkw).WallIndex = 0 Then

                            DS.WallElements(kkw).Draw_WallMomentRatioDiagram(g, MyN, DS.WallElements(kkw), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, True, hGrapha(jj1), MyFont)

                        Else

                            DS.WallElements(kkw).Draw_WallMomentRatioDiagram(g, MyN, DS.WallElements(kkw), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, True, hGraphaW(jj1), MyFont)

                        End If

                    Next


                Catch ex As Exception
                End Try
            End If

            If MyDrawMyResults(30) = True Then
                Try

                    'draw combined ratio diagrams

                    Dim jj1 As Integer
                    Dim jj = hdrawF.GetUpperBound(0)
                    For jj1 = 0 To jj
                        If hdrawF(jj1) = 6 Then Exit For
                    Next


                    ' The combined ratio diagram goes into the same code 6 slot and is drawn last
                    ' of the three.
                    Draw_WallCombinedRatioDiagram(g, MyN, DS.MyWall(0), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, True, hGrapha(jj1), MyFont)
                    If DS.UseRightWall = True Then Draw_WallCombinedRatioDiagram(g, MyN, DS.MyWall(1), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, True, hGraphaW(jj1), MyFont)


                    Dim kkw As Integer

                    For kkw = 0 To DS.WallElements.GetUpperBound(0)

                        If Not DS.WallElements(kkw).IsActive(MyN) Then Continue For 'If the section is set as inactive at run time we do not have to draw results

                        If DS.WallElements(kkw).WallIndex = 0 Then

                            DS.WallElements(kkw).Draw_WallCombinedRatioDiagram(g, MyN, DS.WallElements(kkw), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, True, hGrapha(jj1), MyFont)

                        Else

                            DS.WallElements(kkw).Draw_WallCombinedRatioDiagram(g, MyN, DS.WallElements(kkw), DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, True, hGraphaW(jj1), MyFont)

                        End If

                    Next


                Catch ex As Exception
                End Try
            End If

            '----------17a----SlurryTrenches -----------------------------------------------------------------

            If MyDrawMyResults(35) = True Or MyDrawMyResults(36) = True Then
                ' The slurry trench combinations come from module-level state in MOD_SlurryTrench
                ' rather than from DS, and nothing is drawn when that array is Nothing.
                If Not MOD_SlurryTrench.SLcomb Is Nothing Then

                    Dim jj1 As Integer
                    Dim jj = hdrawF.GetUpperBound(0)
                    For jj1 = 0 To jj
                        ' Code 7 marks the slurry trench slot; only the left-wall graph is used
                        ' for it.
                        If hdrawF(jj1) = 7 Then Exit For
                    Next


                    For i = 0 To MOD_SlurryTrench.SLcomb.GetUpperBound(0)
                        ' Positions 35 and 36 are passed through, so each combination decides for
                        ' itself which of the two outputs to draw for this section.
                        MOD_SlurryTrench.SLcomb(i).Draw_FS(g, MyN, DS.GlobalXY, hGrapha(jj1).ScaleX, MyXo, MyYo, hGrapha(jj1), MyFont, MyDrawMyResults(35), MyDrawMyResults(36), DSindex)
                    Next


                End If
            End If

            '---------------------------------------------------------------------------------
            '-------------draw results concerning DS.Stages(MyN) ------------------------------------------------------------------------
            '---------------------------------------------------------------------------------

            If DS.Stages(MyN).SlopeStabIsCalculated Then
                ' Intermediate slip surfaces are drawn before the final results so that later
                ' drawing lies on top of them; they need both the module flag and stored
                ' intermediate data.
                If Show_IntermediateSliceResults Then
                    If DS.Stages(MyN).SlopeSurfaceIntermediate IsNot Nothing Then
                        ' A new SlidingSurface serves only to call the drawing method; the
                        ' surfaces themselves come from the stage.
                        Dim MySS As New SlidingSurface
                        Try
                            MySS.Draw_SlipSurfaceIntermediateLines(g, DS.Stages(MyN).SlopeSurfaceIntermediate, DS.GlobalXY, MyXo, MyYo)
                        Catch ex As Exception

                        End Try
                    End If
                End If

                ' Position 19 draws the critical slip surface, optionally its slices, then the
                ' shaded factor-of-safety values of the stage's grid points (SLP) and the grid
                ' itself.
                If MyDrawMyResults(19) = True Then
                    Try
                        '14] draw Stabilty Diagram

                        DS.Stages(MyN).SlopeSur.Draw_SlipSurface(g, DS.Stages(MyN).SlopeSur, DS.GlobalXY, MyXo, MyYo)


                        If Show_SliceResults = True Then

                            ' The slice display options come from module flags plus the two
                            ' parameters for selected slices and slice values.
                            DS.Stages(MyN).SlopeSur.Draw_SlipSlices(g, DS.Stages(MyN).SlopeSur, DS.GlobalXY, MyXo, MyYo, Show_SlopeArrows, Show_SlopeNormal, Show_SlopeWater, Show_SlopeShear, ShowSlopeSelectedSlicesB1, ShowSlopeVALSB1)

                        End If


                        ' This shading routine takes the left wall, MyInfo and the whole section,
                        ' with the origin rounded to whole pixels.
                        MOD_SlopeStabl.Draw_SlopePointsFSShades(g, DS.MyWall(0), DS.Stages(MyN).SLP, DS.GlobalXY, DS.MyInfo, CInt(MyXo), CInt(MyYo), DS)

                        Draw_SlopeFSGrid(g, DS.Stages(MyN).SLP, DS.GlobalXY, DS.ProjectInfo, CInt(MyXo), CInt(MyYo))


                    Catch ex As Exception

                    End Try
                End If

                ' Position 18 draws the same surface and slices but marks only the critical point
                ' SLPcrit instead of the full grid; with both flags on, the surface is drawn
                ' twice.
                If MyDrawMyResults(18) = True Then
                    '14] draw Stabilty Diagram
                    Try

                        DS.Stages(MyN).SlopeSur.Draw_SlipSurface(g, DS.Stages(MyN).SlopeSur, DS.GlobalXY, MyXo, MyYo)


                        If Show_SliceResults = True Then

                            DS.Stages(MyN).SlopeSur.Draw_SlipSlices(g, DS.Stages(MyN).SlopeSur, DS.GlobalXY, MyXo, MyYo, Show_SlopeArrows, Show_SlopeNormal, Show_SlopeWater, Show_SlopeShear, ShowSlopeSelectedSlicesB1, ShowSlopeVALSB1)

                        End If
                        MOD_SlopeStabl.Draw_SlopePointFS(g, DS.Stages(MyN).SLPcrit, DS.GlobalXY, DS.MyInfo, CInt(MyXo), CInt(MyYo))

                    Catch ex As Exception

                    End Try

                End If

                ' The critical assumptions are drawn once if either stability view is on, using
                ' the first entry of DS.SlopeSR.
                If MyDrawMyResults(18) = True Or MyDrawMyResults(19) = True Then

                    If Show_SlopeCriticalAssume = True Then
                        DrawSlopeCriticalAssumptions(g, DS.Stages(MyN).SLPcrit, DS.SlopeSR(0), DS.Stages(MyN).SlopeSur, DS, 0, DS.GlobalXY, MyFontSmall, MyXo, MyYo, MyN)
                    End If
                End If

            End If

            '------------------------------------------------------------------------------------------------
            '9] Draw_Supports
            '10] Draw_SoilNails

            '------------------------------------------------------------------------------------------------
            Dim FFsup As Double = 0
            ' FFsup collects the largest absolute value of Fx/S over every active support, nail
            ' and reinforcement at this stage, so one scale fits all of them.
            If DS.Supports Is Nothing Then
            Else

                Dim ht As Integer
                ht = DS.Supports.GetUpperBound(0)
                For i = 0 To ht
                    If DS.Supports(i).IsActive(MyN) = True Then
                        ' Supports always use the current stage force Fx, whatever the envelope
                        ' setting.
                        FFsup = Math.Max(FFsup, Math.Abs(DS.Supports(i).Fx(MyN) / DS.Supports(i).S))
                    End If
                Next
            End If

            Dim SoilNailResultMAXm As Double = 0
            If DS.SoilNails Is Nothing Then
            Else

                Dim ht As Integer
                ht = DS.SoilNails.GetUpperBound(0)
                ' With envelopes off, nails add their current Fx to FFsup; with envelopes on they
                ' add FxMAX. SoilNailResultMAXm always tracks FxMAX/S, and it sizes the nail
                ' distribution drawing.
                If Show_Envelopes = False Then



                    For i = 0 To ht
                        If DS.SoilNails(i).IsActive(MyN) = True Then
                            FFsup = Math.Max(FFsup, Math.Abs(DS.SoilNails(i).Fx(MyN) / DS.SoilNails(i).S))
                            SoilNailResultMAXm = Math.Max(SoilNailResultMAXm, Math.Abs(DS.SoilNails(i).FxMAX(MyN) / DS.SoilNails(i).S))
                        End If
                    Next
                Else
                    For i = 0 To ht
                        If DS.SoilNails(i).IsActive(MyN) = True Then
                            FFsup = Math.Max(FFsup, Math.Abs(DS.SoilNails(i).FxMAX(MyN) / DS.SoilNails(i).S))
                            SoilNailResultMAXm = Math.Max(SoilNailResultMAXm, Math.Abs(DS.SoilNails(i).FxMAX(MyN) / DS.SoilNails(i).S))
                        End If
                    Next
                End If
            End If

            If DS.SoilReinforcements Is Nothing Then
            Else

                Dim ht As Integer
                ht = DS.SoilReinforcements.GetUpperBound(0)
                ' Reinforcements follow the same rule as nails: Fx/S without envelopes, FxMAX/S
                ' with them.
                If Show_Envelopes = False Then
                    For i = 0 To ht
                        If DS.SoilReinforcements(i).IsActive(MyN) = True Then
                            FFsup = Math.Max(FFsup, Math.Abs(DS.SoilReinforcements(i).Fx(MyN) / DS.SoilReinforcements(i).S))
                        End If
                    Next
                Else
                    For i = 0 To ht
                        If DS.SoilReinforcements(i).IsActive(MyN) = True Then
                            FFsup = Math.Max(FFsup, Math.Abs(DS.SoilReinforcements(i).FxMAX(MyN) / DS.SoilReinforcements(i).S))
                        End If

                    Next
                End If

            End If

            ' With no active items, or all forces zero, FFsup stays 0 and all support, nail and
            ' reinforcement drawing is skipped, which also avoids dividing by zero on the next
            ' line.
            If FFsup = 0 Then
            Else

                ' Turns the largest value into a scale factor that draws it 40 units long: a
                ' maximum of 200 gives FFsup = 0.2, so 200 draws 40 and 100 draws 20.
                FFsup = 40 / FFsup

                Try
                    If MyDrawMyResults(13) Then

                        ' Supports receive the moment and shear flags with the scales saved from
                        ' those diagrams (0 when a diagram was off), so their results can be
                        ' placed against those graphs.
                        Draw_SupportR(g, DS.MyWall, MyN, DS.Supports, DS.GlobalXY, FFsup, MyXo, MyYo, DS, MyFont, MyDrawMyResults(8), h1scaleX, True, ShowTransparentLevel, MyDrawMyResults(9), h2scaleX)


                    End If
                Catch ex As Exception

                End Try

                Try

                    Dim ht As Integer
                    ' When DS.SoilNails is Nothing this call throws, and the Try skips the whole
                    ' nail block.
                    ht = DS.SoilNails.GetUpperBound(0)
                    If MyDrawMyResults(13) Then


                        If SoilNailResultMAXm <> 0 Then

                            ' The nail spacing of entry 0 is used for all nails. With S = 1.5, a
                            ' maximum of 100 and ScaleY = 20, this gives 1.5 / 100 * 0.75 * 20 =
                            ' 0.225, which the next line caps at FFsup.
                            SoilNailResultMAXm = DS.SoilNails(0).S / SoilNailResultMAXm * 0.75 * DS.GlobalXY.ScaleY 'pUT THE ~75% OF FFSUP

                            SoilNailResultMAXm = Math.Min(FFsup, SoilNailResultMAXm)
                        End If

                        For i = 0 To ht
                            If DS.SoilNails(i).IsActive(MyN) = True Then
                                ' Each active nail draws its force distribution with the capped
                                ' SoilNailResultMAXm and its result arrow with FFsup.
                                DS.SoilNails(i).DrawDistribution(g, MyN, CInt(MyXo), CInt(MyYo), DS.GlobalXY, DS.MyInfo, MyFont, SoilNailResultMAXm, ShowTransparentLevel)
                                DS.SoilNails(i).DrawResult(g, MyN, CInt(MyXo), CInt(MyYo), DS.GlobalXY, DS.MyInfo, MyFont, FFsup)
                            End If

                        Next
                    End If

                Catch ex As Exception

                End Try

                Try

                    Dim ht As Integer
                    ' As with nails, a Nothing reinforcement array throws here and the Try skips
                    ' the block.
                    ht = DS.SoilReinforcements.GetUpperBound(0)
                    If MyDrawMyResults(13) Then
                        For i = 0 To ht
                            If DS.SoilReinforcements(i).IsActive(MyN) = True Then

                                ' Reinforcements draw only their result, scaled by the shared
                                ' FFsup.
                                DS.SoilReinforcements(i).DrawResult(g, MyN, CInt(MyXo), CInt(MyYo), DS.GlobalXY, DS.MyInfo, MyFont, FFsup)

                            End If
                        Next
                    End If

                Catch ex As Exception

                End Try

            End If


            '----------------------------------------------
            '11] draw Cost estimation
            '----------------------------------------------
            Try
                If MyDrawMyResults(21) = True Then


                    If DS.Stages(MyN).CostIsCalculated = True Then
                        ' The cost table is placed 200 units left of the right edge of the drawing
                        ' area and 40 below its top, and only once that stage's cost has been
                        ' calculated.
                        Call DRAW_COST_ESTIMATION(DS.Stages(MyN), g, CInt(MyXo + MyWidth - 200), CInt(MyYo + 40))
                    End If

                End If
            Catch ex As Exception

            End Try

        End If


        '----------------------------------------------
        '12] draw stage time
        '----------------------------------------------
        Try

            ' Runs even when the stage or section is not calculated, so the stage time still
            ' shows.
            If MyDrawMyResults(22) = True Then
                Draw_StageTime(g, DS.Stages(MyN), MyXo, MyYo)
            End If
        Catch ex As Exception

        End Try
        '----------------------------------------------
        'draw the results legend ---------------------------------------------------------------------
        '----------------------------------------------
        Try

            ' The legend is drawn only when the module flag allows it and the caller asks for it
            ' here.
            If ShowResultLegend = True And DrawLegendHereB = True Then

                ' The legend reads the module-level DrawMyResults and DrawResultsSettings, not the
                ' MyDrawMyResults argument, so it follows the global selection.
                DrawDesignSectionResultLegend(g, DS.GlobalXY, MyXo, MyYo, MyWidth, DrawMyResults, DrawResultsSettings, True, MyFont, False)
            End If
        Catch ex As Exception

        End Try

        Try

        Catch ex As Exception

        End Try

    End Sub


End Module
