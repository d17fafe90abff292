' Draws the plan view of one wall line as a row of repeated wall units laid along a direction set
' by THETA, clipped to the graph window in MyG. It first turns the window limits into a signed
' range of unit indices from iRows to iColumns along the wall line. It then draws each visible
' unit: lagging boards, the wall sections with fill alternating unit by unit, and pairs of Berlin
' units. Last come annotations: a designation label near the middle unit, a dimension of the unit
' spacing, and an optional red design-section line. World coordinates map to pixels through xo, yo
' and SCLP, with Y flipped so that larger Y is drawn higher.
Imports CDeep
Partial Module MOD_Draw2DPlan
    ''' <summary>
    ''' DRAW PLAN OF ALL WALLS WITH ALL SPECIFIC POSITION
    ''' </summary>
    Public Sub DrawPlan_WallALL(ByRef g As Drawing.Graphics, ByRef MyW As ModMain.Wall, ByRef MyG As MODgraphs.GraphSetting, ByRef SCLP As Double, ByRef SCL As Double, ByRef yo As Integer, ByRef xo As Integer, ByRef FcolorIn As Drawing.Color, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef THETA As Double, ByRef OffSet As Double, ByRef MyWX As Double, ByRef MyWY As Double, ByRef ShowDSY As Boolean, ByRef iDim As Integer, ByRef iWallNote As Integer, ByRef MyF As Drawing.Font)
        Dim iColumns As Integer
        Dim iRows As Integer
        Dim MY_COL As Boolean
        Dim xc As Integer
        Dim yc As Integer
        Dim pX As Integer
        Dim pY As Integer
        Dim pY2 As Integer
        Dim pX2 As Integer
        Dim Aux As Double
        Dim MYSTR As String
        Dim k As Integer
        Dim BrushD As Drawing.SolidBrush = Nothing
        Dim UL As String
        Dim UD As String
        Dim UA As String
        ' Default labels are imperial; unit systems numbered 2 and above take their length,
        ' diameter and area labels from GeneralInfo.
        UL = " ft"
        UD = " in"
        UA = " in2"

        If MyI.UnitSystem >= 2 Then
            UL = " " + GeneralInfo.UnitL
            UD = " " + GeneralInfo.UnitD
            UA = " " + GeneralInfo.UnitA
        End If
        ' Skips the whole wall when its X extent [MyWX, MyWX + W] lies entirely left or right of
        ' the window.
        If MyWX > MyG.Xmax Then Exit Sub
        If MyWX + MyW.W < MyG.Xmin Then Exit Sub

        Dim MyTK As Double
        ' MyTK is the step between consecutive units along the wall line, and every
        ' index-to-position conversion below multiplies by it.
        MyTK = MyW.S

        Select Case MyW.WallType

            Case Is = WallTypes.Sheet
                ' Sheet units are spaced by the sheet section width, rescaled by SCL/SCLP into the
                ' plan's units.
                MyTK = MyW.Sheet.B * SCL / SCLP

            Case Is = WallTypes.Berlin
                ' Berlin units are spaced at half of S, so the two interleaved passes in the
                ' Berlin branch together cover every half-step.
                MyTK = MyW.S * 0.5

        End Select


        Dim ALPHA As Double
        Dim MyX As Double
        Dim MyY As Double
        Dim MyYT As Double

        Dim MySlope As Double
        Dim bWall As Integer

        Dim tp As Double


        ' With THETA zero the row runs straight along +Y (tp is 90 degrees) and ALPHA stays 0, so
        ' Cos(ALPHA)=1 and Sin(ALPHA)=0 in every later formula.
        If THETA = 0 Then
            '0....ZERO DEGREES
            tp = 90 * Math.PI / 180


            ' Index range from the wall origin to each Y limit; for example Ymin=-10, Ymax=10,
            ' MyWY=0 and MyTK=2 give iColumns=-5 and iRows=5, with Integer assignment rounding any
            ' fraction.
            iColumns = (MyG.Ymin - MyWY) / MyTK
            iRows = (MyG.Ymax - MyWY) / MyTK

        Else
            ' MySlope is the slope of the line running at THETA+90 degrees, used to intersect the
            ' wall line with the window edges.
            MySlope = ((90 + THETA))
            MySlope = Math.Tan(MySlope * Math.PI / 180)

            ALPHA = THETA * Math.PI / 180
            tp = (THETA + 90)
            tp = tp * (Math.PI / 180)

            '1....CALCULATE PROJECTION OF WALL INTO GRAPHIC LIMITS-----------------------------

            Dim MXt As Double
            Dim MYt As Double
            ' X at which the wall line meets the top edge Ymax; if that point lies within the X
            ' limits, the top edge bounds the row, otherwise the left edge Xmin does.
            MXt = MyWX + OffSet * Math.Cos(ALPHA) + (MyG.Ymax - MyWY) / MySlope
            If MXt >= MyG.Xmin And MXt <= MyG.Xmax Then
                iRows = Math.Sqrt(((MXt - MyW.X) ^ 2 + (MyG.Ymax - MyWY) ^ 2)) / MyTK
                Try
                    ' The distance is unsigned, so this multiplies by the sign of the offset; when
                    ' the offset is zero the 0/0 gives NaN, assigning it to an Integer throws, and
                    ' the Catch sets the index to 0.
                    iRows = iRows * (MyG.Ymax - MyWY) / Math.Abs(MyG.Ymax - MyWY)
                Catch ex As Exception
                    iRows = 0
                End Try

            Else
                MYt = MyWY + OffSet * Math.Sin(ALPHA) + MySlope * (MyG.Xmin - MyW.X)
                ' If the line misses the window on both the top edge and the left edge, nothing of
                ' the wall is visible and the routine ends.
                If MYt < MyG.Ymin Or MYt > MyG.Ymax Then Exit Sub

                iRows = Math.Sqrt(((MyG.Xmin - MyW.X) ^ 2 + (MYt - MyWY) ^ 2)) / MyTK
                Try
                    iRows = iRows * (MyG.Xmin - MyW.X) / Math.Abs(MyG.Xmin - MyW.X)
                Catch ex As Exception
                    iRows = 0
                End Try
            End If


            ' Same search for the other end of the range, trying the bottom edge Ymin first and
            ' then the right edge Xmax.
            MXt = MyWX + OffSet * Math.Cos(ALPHA) + (MyG.Ymin - MyWY) / MySlope
            If MXt >= MyG.Xmin And MXt <= MyG.Xmax Then
                iColumns = Math.Sqrt(((MXt - MyW.X) ^ 2 + (MyG.Ymin - MyWY) ^ 2)) / MyTK
                Try
                    iColumns = iColumns * (MyG.Ymin - MyWY) / Math.Abs(MyG.Ymin - MyWY)
                Catch ex As Exception
                    iColumns = 0
                End Try
            Else
                MYt = MyWY + OffSet * Math.Sin(ALPHA) + MySlope * (MyG.Xmax - MyW.X)
                iColumns = Math.Sqrt(((MyG.Xmax - MyW.X) ^ 2 + (MYt - MyWY) ^ 2)) / MyTK
                If MYt < MyG.Ymin Or MYt > MyG.Ymax Then Exit Sub
                Try
                    iColumns = iColumns * (MyG.Xmax - MyW.X) / Math.Abs(MyG.Xmax - MyW.X)
                Catch ex As Exception
                    iColumns = 0

                End Try
            End If

            '-----------------------------------------------------------------------

        End If


        ' Toggles the flag once for each index from 0 to iRows, so fill parity is tied to the unit
        ' index rather than to the first visible unit; iRows=2 ends True and iRows=1 ends False,
        ' while iRows=0 leaves it False.
        If iRows <> 0 Then
            MY_COL = False
            For bWall = 0 To iRows Step iRows / System.Math.Abs(iRows)
                If MY_COL = False Then
                    'IS TIME TO FILL OR NOT...
                    MY_COL = True
                Else
                    MY_COL = False
                End If
            Next
        End If


        ' Loop direction runs from iRows toward iColumns; when they are equal, k=-1 still gives a
        ' single pass.
        If iRows >= iColumns Then
            k = -1
        Else
            k = 1
        End If

        '2.U..START LOOP FOR EACH WALLS IN YOUR ROW(i) AND COLUMN (n)
        pX = xo + SCLP * (MyWX + MyW.W / 2 - MyG.Xmin)

        ' Every type except Berlin takes this branch: lagging is drawn first when it applies, then
        ' the wall units.
        If MyW.WallType <> WallTypes.Berlin Then
            'WALL TYPE IS NOT BERLIN (LOAD BEARING & RETAINING WALL...)
            'TEMPORARY MyU
            Dim MyU As Double = 0
            Dim tlag As Double

            'SELECT SECTIONS TO CALL
            If MyW.WallType = WallTypes.Timber_Lagged Then
                ' Lagging thickness comes from the timber or concrete lagging tables converted by
                ' ConvDX; concrete also supplies the arch angle passed on as MyU.
                If MyW.LagType = LagTypes.Timber Then
                    tlag = TimberLaggingSections(MyW.LagIndex_Timber).Thick * GeneralInfo.ConvDX
                ElseIf MyW.LagType = LagTypes.Concrete Then
                    tlag = ConcreteLaggingSections(MyW.LagIndex_Conc).MySlab.D * GeneralInfo.ConvDX
                    MyU = ConcreteLaggingSections(MyW.LagIndex_Conc).ArchAngle
                End If

                MyX = MyWX + OffSet * Math.Cos(ALPHA) + (MyW.Beam.D - MyW.Beam.tf) * SCL / SCLP
                ' Lagging length is the spacing S less two web thicknesses, scaled to plan units.
                MyYT = MyW.S - MyW.Beam.tw * 2 * SCL / SCLP

                'START LOOP
                For bWall = iRows To iColumns Step k

                    ' Y of each lagging bay is the middle of bay bWall along the row (S/2 +
                    ' bWall*S), shifted across the row by the beam depth minus flange thickness.
                    MyY = MyWY + OffSet * Math.Sin(ALPHA) + (MyW.S / 2 + bWall * MyW.S - MyW.Beam.tw * SCL / SCLP) * Math.Sin(tp) + (MyW.Beam.D - MyW.Beam.tf) * SCL / SCLP * Math.Sin(tp - Math.PI / 2)

                    ' Position across the row depends on where the lagging sits relative to the
                    ' beam flanges; a LagPosition outside these cases leaves MyX from the previous
                    ' bay or from the initial value above.
                    Select Case MyW.LagPosition
                        Case Is = LagPosType.INSIDE
                            MyX = MyWX + OffSet * Math.Cos(ALPHA) - 0 * Math.Cos(tp - Math.PI / 2) + (MyW.S / 2 + bWall * MyW.S) * Math.Cos(tp)
                        Case Is = LagPosType.INSIDE_BC : MyX = MyWX + OffSet * Math.Cos(ALPHA) + (tlag + MyW.Beam.tf * SCL / SCLP) * Math.Cos(tp - Math.PI / 2) + (MyW.S / 2 + bWall * MyW.S) * Math.Cos(tp)
                        Case Is = LagPosType.CENTER : MyX = MyWX + OffSet * Math.Cos(ALPHA) + (tlag * 0.5 + 0.5 * (MyW.Beam.D - MyW.Beam.tf) * SCL / SCLP) * Math.Cos(tp - Math.PI / 2) + (MyW.S / 2 + bWall * MyW.S) * Math.Cos(tp)
                        Case Is = LagPosType.OUTSIDE_BF : MyX = MyWX + OffSet * Math.Cos(ALPHA) + (MyW.Beam.D - MyW.Beam.tf) * SCL / SCLP * Math.Cos(tp - Math.PI / 2) + (MyW.S / 2 + bWall * MyW.S) * Math.Cos(tp)
                        Case Is = LagPosType.OUTSIDE_ON : MyX = MyWX + OffSet * Math.Cos(ALPHA) + (tlag + MyW.Beam.D * SCL / SCLP) * Math.Cos(tp - Math.PI / 2) + (MyW.S / 2 + bWall * MyW.S) * Math.Cos(tp)
                    End Select


                    ' Lagging is drawn only when its anchor point falls inside the window; the
                    ' pixel conversion is left to the lagging routines.
                    If MyY <= MyG.Ymax And MyY >= MyG.Ymin Then
                        If MyX >= MyG.Xmin And MyX <= MyG.Xmax Then

                            Select Case MyW.LagType
                                Case Is = LagTypes.Timber : DrawPlan_TimberLagging(g, MyG, tlag, MyX, MyY, MyYT, THETA, xo, yo, Drawing.Color.Brown, SCLP)
                                Case Is = LagTypes.Concrete : DrawPlan_ConcreteLagging(g, MyG, tlag, MyX, MyY, MyYT, THETA, xo, yo, Drawing.Color.Brown, SCLP, MyU)
                            End Select

                        End If
                    End If

                Next
            End If


            '3.U...DRAW WALLS...RC and STEEL PLATE WALLS
            If MyW.UsePileOffset Then
                If MyW.WallType = WallTypes.Timber_Lagged Or MyW.WallType = WallTypes.RC_Wall Then
                    ' When pile offset applies, tOffset alternates between 0 and PileOffset from
                    ' one index to the next, so the units are staggered in zigzag across the row.
                    Dim tOffset As Double
                    tOffset = 0

                    For bWall = iRows To iColumns Step k
                        '...CALCULATE PROJECTION OF BERLIN WALL IN SELECTED PLANE
                        '...NOTE: WALL CONSIDERED AS (S) METERS LONG, IN OTHER SECTIONS CONSIDER (W) meters long
                        MyY = MyWY + (OffSet + tOffset) * Math.Sin(ALPHA) + bWall * MyTK * Math.Sin(tp) + MyW.W / 2 * Math.Sin(tp - Math.PI / 2)
                        MyX = MyWX + (OffSet + tOffset) * Math.Cos(ALPHA) + (MyW.W * Math.Cos(tp - Math.PI / 2) + bWall * MyW.S * Math.Cos(tp))

                        'SET FIRST PIXEL TO DRAW==================================
                        pY = yo + ((MyG.Ymax - MyY) * SCLP)
                        ' Pixel X is xo plus SCLP times the distance from Xmin; for example
                        ' Xmin=0, X=3, SCLP=10 and xo=50 give 80.
                        pX = xo + SCLP * (MyWX + (OffSet + tOffset) * Math.Cos(ALPHA) + MyW.W / 2 * Math.Cos(tp - Math.PI / 2) + bWall * MyTK * Math.Cos(tp) - MyG.Xmin)

                        If MyY <= MyG.Ymax And MyY >= MyG.Ymin Then
                            If MyX >= MyG.Xmin And MyX <= MyG.Xmax Then
                                DrawPlan_WallSingle(g, MyW, THETA, pX, pY, MY_COL, SCL, SCLP, FcolorIn)

                                ' The fill flag flips only after a unit is actually drawn, so
                                ' visible units alternate filled and hollow.
                                If MY_COL = False Then
                                    MY_COL = True
                                Else
                                    MY_COL = False
                                End If
                            End If
                        End If


                        ' Flips the stagger for the next index, whether or not the current unit
                        ' was drawn.
                        If tOffset = 0 Then
                            tOffset = MyW.PileOffset
                        Else
                            tOffset = 0
                        End If


                    Next bWall


                End If
            Else
                '.....................DRAW TRADITIONAL WAY
                For bWall = iRows To iColumns Step k
                    '...CALCULATE PROJECTION OF BERLIN WALL IN SELECTED PLANE
                    '...NOTE: WALL CONSIDERED AS (S) METERS LONG, IN OTHER SECTIONS CONSIDER (W) meters long
                    MyY = MyWY + OffSet * Math.Sin(ALPHA) + bWall * MyTK * Math.Sin(tp) + MyW.W / 2 * Math.Sin(tp - Math.PI / 2)
                    ' Same placement as the offset branch with tOffset fixed at 0.
                    MyX = MyWX + OffSet * Math.Cos(ALPHA) + (MyW.W * Math.Cos(tp - Math.PI / 2) + bWall * MyW.S * Math.Cos(tp))


                    'SET FIRST PIXEL TO DRAW==================================
                    pY = yo + ((MyG.Ymax - MyY) * SCLP)
                    pX = xo + SCLP * (MyWX + OffSet * Math.Cos(ALPHA) + MyW.W / 2 * Math.Cos(tp - Math.PI / 2) + bWall * MyTK * Math.Cos(tp) - MyG.Xmin)

                    If MyY <= MyG.Ymax And MyY >= MyG.Ymin Then
                        If MyX >= MyG.Xmin And MyX <= MyG.Xmax Then
                            DrawPlan_WallSingle(g, MyW, THETA, pX, pY, MY_COL, SCL, SCLP, FcolorIn)

                            If MY_COL = False Then
                                MY_COL = True
                            Else
                                MY_COL = False
                            End If
                        End If
                    End If
                Next bWall
            End If

        Else
            'Berlin    WAS HERE..........................
            '...........................................
            If MY_COL Then
                '  Just SET TO COLOR
                For bWall = iRows - 1 To iColumns Step 2 * k
                    ' Berlin units are drawn in two passes of every second index: one pass starts
                    ' at iRows-1 and is hollow, the other starts at iRows and is filled, and
                    ' MY_COL decides which parity gets the fill.
                    MyY = MyWY + OffSet * Math.Sin(ALPHA) + bWall * MyTK * Math.Sin(tp)

                    If MyY <= MyG.Ymax And MyY >= MyG.Ymin Then
                        pY = yo + ((MyG.Ymax - MyY) * SCLP)
                        MyX = MyWX + OffSet * Math.Cos(ALPHA) + MyW.W / 2 * Math.Cos(tp - Math.PI / 2) + bWall * MyTK * Math.Cos(tp)
                        pX = xo + SCLP * (MyX - MyG.Xmin)
                        DrawPlan_WallSingle(g, MyW, THETA, pX, pY, False, SCL, SCLP, FcolorIn)
                    End If
                Next

                For bWall = iRows To iColumns Step 2 * k
                    MyY = MyWY + OffSet * Math.Sin(ALPHA) + bWall * MyTK * Math.Sin(tp)

                    If MyY <= MyG.Ymax And MyY >= MyG.Ymin Then
                        pY = yo + ((MyG.Ymax - MyY) * SCLP)
                        MyX = MyWX + OffSet * Math.Cos(ALPHA) + MyW.W / 2 * Math.Cos(tp - Math.PI / 2) + bWall * MyTK * Math.Cos(tp)
                        pX = xo + SCLP * (MyX - MyG.Xmin)
                        DrawPlan_WallSingle(g, MyW, THETA, pX, pY, True, SCL, SCLP, FcolorIn)
                    End If
                Next

            Else
                ' JUST SET COLOR
                For bWall = iRows To iColumns Step 2 * k
                    MyY = MyWY + OffSet * Math.Sin(ALPHA) + bWall * MyTK * Math.Sin(tp)

                    If MyY <= MyG.Ymax And MyY >= MyG.Ymin Then
                        pY = yo + ((MyG.Ymax - MyY) * SCLP)
                        MyX = MyWX + OffSet * Math.Cos(ALPHA) + MyW.W / 2 * Math.Cos(tp - Math.PI / 2) + bWall * MyTK * Math.Cos(tp)
                        pX = xo + SCLP * (MyX - MyG.Xmin)
                        DrawPlan_WallSingle(g, MyW, THETA, pX, pY, False, SCL, SCLP, FcolorIn)
                    End If
                Next

                ' Mirror of the branch above: when MY_COL is False, the indices from iRows are
                ' hollow and those from iRows-1 are filled.
                For bWall = iRows - 1 To iColumns Step 2 * k
                    MyY = MyWY + OffSet * Math.Sin(ALPHA) + bWall * MyTK * Math.Sin(tp)

                    If MyY <= MyG.Ymax And MyY >= MyG.Ymin Then
                        pY = yo + ((MyG.Ymax - MyY) * SCLP)
                        MyX = MyWX + OffSet * Math.Cos(ALPHA) + MyW.W / 2 * Math.Cos(tp - Math.PI / 2) + bWall * MyTK * Math.Cos(tp)
                        pX = xo + SCLP * (MyX - MyG.Xmin)
                        DrawPlan_WallSingle(g, MyW, THETA, pX, pY, True, SCL, SCLP, FcolorIn)
                    End If
                Next
            End If

        End If


        'DRAW TEXT OF BEAM DESIGNATION
        Try
            ' The label anchors near the middle of the index range, shifted by iWallNote; for
            ' iRows=5 and iColumns=-4 the midpoint 0.5 becomes 0 on Integer assignment.
            bWall = (iRows + iColumns) / 2 + iWallNote
            MyY = MyWY + OffSet * Math.Sin(ALPHA) + bWall * MyTK * Math.Sin(tp)

            'SET FIRST PIXEL TO DRAW==================================
            pY = yo + ((MyG.Ymax - MyY) * SCLP)
            pX = xo + SCLP * (MyWX + OffSet * Math.Cos(ALPHA) + MyW.W / 2 * Math.Cos(tp - Math.PI / 2) + bWall * MyTK * Math.Cos(tp) - MyG.Xmin)

            Select Case MyW.WallType
                Case Is = WallTypes.Timber_Lagged
                    'RC WALL
                    MYSTR = MyW.Beam.DES & ControlChars.CrLf & "Sx= " & Math.Round(MyW.Beam.sxx, 2)
                    ' With reinforcement the beam text is replaced by diameter, bar count and
                    ' name, and clear cover, computed as Ctop minus half the bar diameter.
                    If MyW.UseReinforcement = True Then
                        MYSTR = "Diam= " & Math.Round(MyW.W, 2) & UL & ControlChars.CrLf & "     Rebar: " & Math.Round(MyW.Diaphragm(0).NRtop(0), 2) & MyW.Diaphragm(0).RTop(0).Name & ControlChars.CrLf & "     Clear: " & Math.Round(MyW.Diaphragm(0).Ctop(0) - MyW.Diaphragm(0).RTop(0).D * 0.5, 2) & UD
                    End If


                Case Is = WallTypes.Sheet
                    MYSTR = MyW.Sheet.Designation & ControlChars.CrLf & "Sx= " & Math.Round(MyW.Sheet.sxx, 2)


                Case Is = WallTypes.Berlin
                    MYSTR = MyW.Beam.DES & ControlChars.CrLf & "Sx= " & Math.Round(MyW.Beam.sxx, 2)
                    If MyW.UseReinforcement = True Then
                        MYSTR = "Diam= " & Math.Round(MyW.W, 2) & UL & "," & ControlChars.CrLf & "     Rebar: " & Math.Round(MyW.Diaphragm(0).NRtop(0), 2) & MyW.Diaphragm(0).RTop(0).Name & ControlChars.CrLf & "    " & "  Clear: " & Math.Round(MyW.Diaphragm(0).Ctop(0) - MyW.Diaphragm(0).RTop(0).D * 0.5, 2) & UD
                    End If

                Case Is = WallTypes.RC_Wall
                    MYSTR = MyW.Beam.DES & ControlChars.CrLf & "Sx= " & Math.Round(MyW.Beam.sxx, 2)
                    If MyW.UseReinforcement = True Then
                        MYSTR = ControlChars.CrLf & "Diam= " & Math.Round(MyW.W, 2) & UL & "," & ControlChars.CrLf & "Rebar: " & Math.Round(MyW.Diaphragm(0).NRtop(0), 2) & MyW.Diaphragm(0).RTop(0).Name & ", Clear: " & Math.Round(MyW.Diaphragm(0).Ctop(0) - MyW.Diaphragm(0).RTop(0).D * 0.5, 2) & UD
                    End If

                Case Is = WallTypes.UTrench
                    ' Trench text reports the top and bottom bars over the width Bf; when
                    ' EnableOnlyTrench is True no text is built here.
                    If EnableOnlyTrench = False Then
                        MYSTR = ControlChars.CrLf & "Left R: " & Math.Round(MyW.Diaphragm(0).NRtop(0), 2) & MyW.Diaphragm(0).RTop(0).Name & ", Right R: " & Math.Round(MyW.Diaphragm(0).NRbot(0), 2) & MyW.Diaphragm(0).RBot(0).Name & " over " & Math.Round(MyW.Diaphragm(0).Bf, 2)
                    Else

                    End If


                Case Is = WallTypes.ONGradeU
                    'CORNER ANGULAR ARCH 
                    'SHOW SUMMARY INFO OF SECTION
                    MYSTR = MyW.Beam.DES & ControlChars.CrLf & "Sx= " & Math.Round(MyW.Beam.sxx, 2)


                Case Is = WallTypes.TimberBlock
                    ' Timber block text lists the top elevation and thickness of each user beam on
                    ' its own line; bWall is reused as the loop index here, after its use for the
                    ' anchor.
                    MYSTR = "EL= " & Math.Round(MyW.UserBeams(0).Ztop, 3) & ", t= " & Math.Round(MyW.UserBeams(0).t, 3) & GeneralInfo.UnitL & ControlChars.CrLf
                    For bWall = 1 To MyW.UserBeams.GetUpperBound(0)

                        MYSTR = MYSTR & "            EL= " & Math.Round(MyW.UserBeams(bWall).Ztop, 3) & ",t= " & Math.Round(MyW.UserBeams(bWall).t, 3) & GeneralInfo.UnitL & ControlChars.CrLf

                    Next


            End Select

            ' The section-modulus unit is appended only where an Sx value was printed, meaning
            ' types other than trench and timber block, and only without reinforcement.
            If MyW.WallType <> WallTypes.UTrench And MyW.WallType <> WallTypes.TimberBlock Then
                If MyW.UseReinforcement = False Then
                    MYSTR = MYSTR & " " & GeneralInfo.UnitSxx
                End If
            End If

            ' Leader arrow runs from 30 px up and to the right of the anchor down to the anchor.
            ' Any exception in this block ends it silently, so the dimension and design section
            ' are still attempted.
            Draw_Arrow_FromToGR(g, 2, 10, pX + 30, pY - 30, pX, pY, "WALL: " & MYSTR, True, Drawing.Color.Black, MyF)

            pX = pX - (2 + MyW.W * SCLP / 2)

        Catch ex As Exception

        End Try


        'DRAW THE WIDTH OF WALL
        Try
            ' The spacing dimension spans two adjacent indices below the midpoint, set by iDim,
            ' and is placed one wall width across the row.
            bWall = (iRows + iColumns) / 2 - iDim

            MyY = MyWY + OffSet * Math.Sin(ALPHA) + bWall * MyTK * Math.Sin(tp) + MyW.W * Math.Sin(tp - Math.PI / 2)
            MyX = MyWX + OffSet * Math.Cos(ALPHA) + MyW.W * Math.Cos(tp - Math.PI / 2) + bWall * MyTK * Math.Cos(tp)

            ' Each end is pushed a further 20 px across the row so the dimension line clears the
            ' wall outline.
            pY = yo + ((MyG.Ymax - MyY) * SCLP - 20 * Math.Sin(tp - Math.PI / 2))
            pX = xo + SCLP * (MyX - MyG.Xmin) + 20 * Math.Cos(tp - Math.PI / 2)

            bWall = (iRows + iColumns) / 2 - (iDim + 1)
            MyY = MyWY + OffSet * Math.Sin(ALPHA) + bWall * MyTK * Math.Sin(tp) + MyW.W * Math.Sin(tp - Math.PI / 2)
            MyX = MyWX + OffSet * Math.Cos(ALPHA) + MyW.W * Math.Cos(tp - Math.PI / 2) + bWall * MyTK * Math.Cos(tp)

            pY2 = yo + ((MyG.Ymax - MyY) * SCLP - 20 * Math.Sin(tp - Math.PI / 2))
            pX2 = xo + SCLP * (MyX - MyG.Xmin) + 20 * Math.Cos(tp - Math.PI / 2)


            ' Two arrows drawn in opposite directions over the same segment make one dimension
            ' line with a head at each end.
            Draw_Arrow_FromToGR(g, 2, 8, pX, pY, pX2, pY2, " ", False, Drawing.Color.Black, MyF)

            Draw_Arrow_FromToGR(g, 2, 8, pX2, pY2, pX, pY, " ", False, Drawing.Color.Black, MyF)

            ' The text reports the unit spacing MyTK, not the wall width W, in the project's
            ' length unit.
            MYSTR = Math.Round(MyTK, 2) & " " & MyI.UnitL

            pY2 = (pY2 + pY) / 2 - 10
            BrushD = New Drawing.SolidBrush(Drawing.Color.Black)
            g.DrawString(MYSTR, MyF, BrushD, pX2 + 5, pY2)
        Catch ex As Exception

        End Try
        ' Disposed outside the Try so the brush is released even when drawing the dimension
        ' throws.
        If BrushD IsNot Nothing Then BrushD.Dispose()

        'design section
        Try
            If ShowDSY Then

                ' The design section is a line across the row at the wall origin, running from 1.5
                ' wall widths on one side to 2 widths on the other.
                pX = xo + ((MyWX + OffSet * Math.Cos(ALPHA)) * SCLP) - 1.5 * MyW.W * SCLP * Math.Cos(tp - Math.PI / 2) - MyG.Xmin * SCLP
                MyY = MyWY + OffSet * Math.Sin(ALPHA) + -1.5 * MyW.W * Math.Sin(tp - Math.PI / 2)
                pY = yo + ((MyG.Ymax - MyY) * SCLP)
                pX2 = xo + ((MyWX + OffSet * Math.Cos(ALPHA)) * SCLP) + 2 * MyW.W * SCLP * Math.Cos(tp - Math.PI / 2) - MyG.Xmin * SCLP
                MyY = MyWY + OffSet * Math.Sin(ALPHA) + 2 * MyW.W * Math.Sin(tp - Math.PI / 2)
                pY2 = yo + ((MyG.Ymax - MyY) * SCLP)


                ' Red arrows 20 px long point along the row direction tp from each end of the
                ' section line.
                xc = pX + 20 * Math.Cos(tp)
                yc = pY - 20 * Math.Sin(tp)
                Draw_Arrow_FromToGR(g, 3, 8, pX, pY, xc, yc, " ", False, Drawing.Color.Red, MyF)


                xc = pX2 + 20 * Math.Cos(tp)
                yc = pY2 - 20 * Math.Sin(tp)
                Draw_Arrow_FromToGR(g, 3, 8, pX2, pY2, xc, yc, " ", False, Drawing.Color.Red, MyF)


                g.DrawLine(Drawing.Pens.Red, pX, pY, pX2, pY2)

                ' The label gives the wall origin Y, which is where the section is drawn.
                MYSTR = "Design Section at Y= " & Math.Round(MyWY, 2) & " " & MyI.UnitL


                g.DrawString(MYSTR, MyF, Drawing.Brushes.Red, pX2 + 5, pY2 - 10)

            End If
        Catch ex As Exception

        End Try


    End Sub

End Module
