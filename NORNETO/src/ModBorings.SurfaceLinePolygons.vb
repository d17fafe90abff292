' Clips soil layer lines against the ground surface, turns them into closed polygons and fills
' them to draw the soil regions of a cross-section. Points move from a SurfaceLine's PT array into
' separate X/Y Double arrays through PassToTwoPointArray, so the region builders never change the
' SurfaceLine itself. Each builder gets vertices inserted at given X values, is clipped with
' RemoveFromPolygonCutLine, and is closed by JointTwoLinesToPolygon or GeneratePolygonAndBottomEL.
' DrawRegionsFromLayers runs this chain once per region, top to bottom, and paints each result
' through FillRegion. The same PT array also feeds hit-test paths, interpolation and sorting.
Imports NORNETO.ModMain

Partial Module ModBorings

#Region "SurfaceLine"
    Partial Public Class SurfaceLine


        ''' <summary>
        ''' Builds a closed hit-test band two pixels tall around the line in screen space, stored in
        ''' DP.GRP, then refreshes one DetectionPath per point. Screen X is Xo + (x - Xmin) * ScaleX
        ''' and screen Y is Yo + (Ymax - y) * ScaleY, so Y is flipped. For example, Xo = 50, Xmin =
        ''' 0, ScaleX = 10 and x = 3 give X = 80.
        ''' </summary>
        Public Sub GenerateDetectionPaths(ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyG As GraphSetting, ByRef DP As DetectionPath, ByRef MyD As DataSeriesSettings, ByRef nDES As Integer, ByRef g As System.Drawing.Graphics)
            Dim N As Integer
            Dim I As Integer
            Dim J As Integer

            Dim ScaleX As Double = MyG.ScaleX
            Dim ScaleY As Double = MyG.ScaleY

            N = PT.GetUpperBound(0)

            ' The array holds N + 1 points for the forward pass and N + 1 for the return pass,
            ' which gives 2N + 2 elements.
            Dim Points(0 To N * 2 + 1) As Point
            Dim Xmin As Double = MyG.Xmin
            Dim Ymax As Double = MyG.Ymax

            For I = 0 To N
                Points(I).X = Xo + (PT(I).X - Xmin) * ScaleX
                ' The forward pass is offset one pixel down and the return pass one pixel up, so
                ' the closed figure has a non-zero area that a click can hit.
                Points(I).Y = Yo + (Ymax - PT(I).Y) * ScaleY + 1
            Next

            J = N

            ' The points are walked backwards so that the band's outline does not cross itself
            ' when CloseFigure joins the last point to the first.
            For I = N To 0 Step -1
                J = J + 1
                Points(J).X = Xo + (PT(I).X - Xmin) * ScaleX
                Points(J).Y = Yo + (Ymax - PT(I).Y) * ScaleY - 1
            Next

            ' The drag handle sits at the first point of the band, which is the line's first
            ' vertex shifted down one pixel.
            DP.Handle.X = Points(0).X
            DP.Handle.Y = Points(0).Y

            ' The path object is reused across redraws and Reset empties it, so no stale figures
            ' build up.
            If DP.GRP Is Nothing Then DP.GRP = New System.Drawing.Drawing2D.GraphicsPath
            DP.GRP.Reset()
            DP.GRP.AddLines(Points)
            DP.GRP.CloseFigure()

            ' Any exception leaves the rest of the per-point detection paths without a refresh,
            ' and the band built above stays valid.
            Try
                For I = 0 To N

                    If PT(I).DetectPath Is Nothing Then
                        ' A point's DetectionPath is created only the first time and carries the
                        ' point index I.
                        PT(I).DetectPath = New DetectionPath(nDES, 0, I, 0)
                    End If

                    PT(I).DetectPath.GenerateFromPoint(g, MyD, MyG, PT(I).X, PT(I).Y, Xo, Yo, PT(I).DetectPath)
                Next

            Catch ex As Exception

            End Try
        End Sub


        ''' <summary>
        ''' Gives the line's elevation at X by linear interpolation between neighbouring points,
        ''' clamped to the end values outside the range. It assumes PT is ascending in X. For
        ''' example, with (0,10) and (10,20), X = 4 gives m = 1 and Y = 14.
        ''' </summary>
        Public Function Y_Surface(ByRef X As Double) As Double
            Dim I As Integer
            Dim np As Integer

            np = PT.GetUpperBound(0)

            If X <= PT(0).X Then
                Y_Surface = PT(0).Y
            ElseIf X >= PT(np).X Then
                Y_Surface = PT(np).Y
            Else
                Y_Surface = PT(0).Y
                For I = 0 To np - 1
                    ' A segment whose two X values are equal can never match this test, so the
                    ' slope is never computed with a zero denominator. If no segment matches, the
                    ' first point's Y is returned.
                    If X > PT(I).X And X <= PT(I + 1).X Then
                        Dim m As Double = (PT(I + 1).Y - PT(I).Y) / (PT(I + 1).X - PT(I).X)
                        Y_Surface = PT(I).Y + m * (X - PT(I).X)
                        Exit Function
                    End If
                Next
            End If

        End Function

        ''' <summary>
        ''' An exchange sort by X in O(n²) time. Only the X and Y values are swapped, so any other
        ''' member of a PT element stays at its index.
        ''' </summary>
        Public Sub Sort()
            Dim Ndp As Integer
            Dim I As Integer
            Dim J As Integer

            Try
                Ndp = PT.GetUpperBound(0)
                For I = 0 To Ndp - 1
                    For J = I + 1 To Ndp
                        If PT(I).X > PT(J).X Then Mod_Math.SwapValues(PT(I).X, PT(J).X) : Mod_Math.SwapValues(PT(I).Y, PT(J).Y)
                    Next
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Flips the whole array, including every member of each element, when the first point lies
        ''' right of the last. Only the two end points are compared, so a line that is monotone but
        ''' descending becomes ascending in one pass.
        ''' </summary>
        Public Sub ReverseIfRequired()
            Dim E As Integer
            Try
                E = PT.GetUpperBound(0)
                ' An empty or Nothing PT makes GetUpperBound throw. The exception is swallowed and
                ' the line is left unchanged.
                If PT(0).X > PT(E).X Then Array.Reverse(PT)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Keeps the four parallel arrays at the same length, nST + 1 elements, without losing
        ''' existing entries. A negative nST clears all four.
        ''' </summary>
        Public Sub ResetPropertyNamesIndexST(ByRef nST As Integer)

            On Error Resume Next

            If nST < 0 Then
                Erase Property1
                Erase Property2
                Erase Property3
                Erase IndexST
            Else
                ReDim Preserve IndexST(nST)
                ReDim Preserve Property1(nST)
                ReDim Preserve Property2(nST)
                ReDim Preserve Property3(nST)
            End If


        End Sub

        ''' <summary>
        ''' Copies the point coordinates into plain arrays, offsets them with Mod_Math.Offset_Path,
        ''' and writes the result into NVF, which is resized to the same point count as NN.
        ''' </summary>
        Public Sub Offset_PathXY(ByRef NN() As Dpoint, ByRef NVF() As Dpoint, ByRef OffSetXYplane As Double, ByVal OpenPathB As Boolean)
            Dim I As Object
            Dim X() As Double
            Dim Y() As Double
            Dim vX() As Double
            Dim vY() As Double

            Try
                Dim n = NN.GetUpperBound(0)
                ReDim X(n), Y(n), vX(n), vY(n)

                For I = 0 To n
                    X(I) = NN(I).X
                    Y(I) = NN(I).Y
                Next

                Mod_Math.Offset_Path(X, Y, vX, vY, OffSetXYplane, OpenPathB)
                ReDim Preserve NVF(n)
                For I = 0 To n
                    NVF(I).X = vX(I)
                    NVF(I).Y = vY(I)
                Next

            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Produces a closed band outline: the original path forward, then the offset path
        ''' backwards, the same layout that GenerateDetectionPaths uses.
        ''' </summary>
        Public Sub Offset_PathXYandJoin(ByRef NN() As Dpoint, ByRef NVF() As Dpoint, ByRef OffSetXYplane As Double, ByVal OpenPathB As Boolean)
            Dim I As Object
            Dim J As Integer
            Dim X() As Double
            Dim Y() As Double
            Dim vX() As Double
            Dim vY() As Double

            Try
                Dim n = NN.GetUpperBound(0)
                ReDim X(n), Y(n), vX(n), vY(n)

                For I = 0 To n
                    X(I) = NN(I).X
                    Y(I) = NN(I).Y
                Next

                Mod_Math.Offset_Path(X, Y, vX, vY, OffSetXYplane, OpenPathB)
                ' With n = 2, indices 0–2 hold NN and indices 3–5 hold the offset points 2, 1 and
                ' 0 in that order.
                ReDim Preserve NVF(n * 2 + 1)
                For I = 0 To n
                    NVF(I).X = NN(I).X
                    NVF(I).Y = NN(I).Y
                Next
                J = n
                For I = n To 0 Step -1
                    J = J + 1
                    NVF(J).X = vX(I)
                    NVF(J).Y = vY(I)
                Next

            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Clips a layer polyline (XP/YP) so that it never rises above the cut polyline
        ''' (Xcut/Ycut), in four passes. The first pass inserts the crossing points, the second
        ''' removes near-duplicate vertices, the third adds cut vertices that lie under the layer,
        ''' and the fourth lowers every layer vertex that is above the cut. The arrays are resized
        ''' in place through ByRef.
        ''' </summary>
        Public Sub RemoveFromPolygonCutLine(ByRef Xcut() As Double, ByRef Ycut() As Double, ByRef XP() As Double, ByRef YP() As Double)

            Dim I As Integer
            Dim J As Integer
            Dim N As Integer
            Dim K As Integer
            Dim L As Integer
            Dim L1 As Integer
            Dim Xcl1 As Double
            Dim Ycl1 As Double
            Dim Xcl2 As Double
            Dim Ycl2 As Double
            Dim X1 As Double
            Dim Y1 As Double
            Dim X2 As Double
            Dim Y2 As Double
            Dim Xx As Double
            Dim Yy As Double
            Dim Found As Boolean
            Dim Val As Double

            N = Xcut.GetUpperBound(0)

            For I = 0 To N - 1
                Xcl1 = Xcut(I)
                Ycl1 = Ycut(I)
                Xcl2 = Xcut(I + 1)
                Ycl2 = Ycut(I + 1)
                ' Each cut segment is oriented left to right, so the X-range tests below can use
                ' Xcl1 <= Xcl2.
                If Xcl1 > Xcl2 Then
                    Xcl2 = Xcl1
                    Ycl2 = Ycl1
                    Xcl1 = Xcut(I + 1)
                    Ycl1 = Ycut(I + 1)
                End If

                L = 0
1:
                ' After an insertion the code jumps back here to refresh the upper bound and
                ' resume at L, which is just past the inserted vertex. This way a point is not
                ' inserted twice.
                L1 = XP.GetUpperBound(0)

                Do While L <= L1 - 1

                    If Xcl1 <> Xcl2 Then
                        For K = L To L1 - 1
                            X1 = XP(K)
                            Y1 = YP(K)
                            X2 = XP(K + 1)
                            Y2 = YP(K + 1)

                            ' This case handles collinear horizontal segments, where an
                            ' intersection is undefined. For example, cut (0,5)–(4,5) over layer
                            ' (2,5)–(8,5) inserts (4,5) between the two layer points.
                            If Ycl2 = Ycl1 And Y2 = Y1 And Ycl2 = Y1 Then
                                If Xcl2 < X2 And Xcl2 > X1 Then
                                    L1 = L1 + 1
                                    ReDim Preserve XP(L1), YP(L1)
                                    For J = L1 To K + 1 Step -1
                                        XP(J) = XP(J - 1)
                                        YP(J) = YP(J - 1)

                                    Next

                                    XP(K + 1) = Xcl2
                                    YP(K + 1) = Ycl1
                                    L = K + 2
                                    GoTo 1
                                End If

                            Else

                                ' An intersection within three decimals of either cut endpoint is
                                ' skipped, so a crossing at a shared vertex adds no vertex.
                                Found = LineSegmentsIntesect(X1, Y1, X2, Y2, Xcl1, Ycl1, Xcl2, Ycl2, Xx, Yy)
                                If Found Then
                                    If (Math.Round(Xx, 3) <> Math.Round(Xcl1, 3)) Then
                                        If (Math.Round(Xx, 3) <> Math.Round(Xcl2, 3)) Then
                                            L1 = L1 + 1
                                            ReDim Preserve XP(L1), YP(L1)

                                            For J = L1 To K + 1 Step -1
                                                XP(J) = XP(J - 1)
                                                YP(J) = YP(J - 1)

                                            Next

                                            XP(K + 1) = Xx
                                            YP(K + 1) = Yy
                                            L = K + 2
                                            GoTo 1

                                        End If

                                    End If

                                End If

                            End If

                        Next

                    End If

                    ' This line is reached only when a full scan inserts nothing, which ends the
                    ' work on the current cut segment.
                    Exit Do

                Loop
            Next I
            'Remove double points
2:          L1 = XP.GetUpperBound(0)
            ' When two vertices are equal to three decimals, the later ones shift left over index
            ' J and the array shrinks by one. The scan then restarts at label 2, because the
            ' indices have moved.
            For I = 0 To L1
                For J = 1 To L1
                    If J <> I Then
                        If Math.Round(XP(I), 3) = Math.Round(XP(J), 3) And Math.Round(YP(I), 3) = Math.Round(YP(J), 3) Then
                            If J < L1 Then
                                For K = J To L1 - 1
                                    XP(K) = XP(K + 1)
                                    YP(K) = YP(K + 1)
                                Next
                            End If

                            ReDim Preserve XP(L1 - 1), YP(L1 - 1)
                            GoTo 2

                        End If


                    End If

                Next
            Next
            ' This pass inserts each cut vertex into the layer segment that spans its X strictly,
            ' but only where the layer there is higher than the cut. This way the clamped outline
            ' keeps the surface's break points.
            For I = 0 To N

                Xcl1 = Xcut(I)
                Ycl1 = Ycut(I)
                L1 = XP.GetUpperBound(0)
                For J = 0 To L1 - 1
                    X1 = XP(J)
                    Y1 = YP(J)
                    X2 = XP(J + 1)
                    Y2 = YP(J + 1)
                    If Xcl1 > X1 And Xcl1 < X2 Then
                        Val = Find_VALinBetweenX(Xcl1, X1, Y1, X2, Y2)
                        If Val > Ycl1 Then

                            L1 = L1 + 1
                            ReDim Preserve XP(L1), YP(L1)
                            For K = L1 To J + 1 Step -1
                                XP(K) = XP(K - 1)
                                YP(K) = YP(K - 1)
                            Next

                            XP(J + 1) = Xcl1
                            YP(J + 1) = Ycl1

                        End If
                    End If
                Next

            Next I

            ' The final clamp: for each non-vertical cut segment, every layer vertex within its X
            ' range that lies above the value Find_VALinBetweenX gives on that segment is lowered
            ' to that value.
            For I = 0 To N - 1
                Xcl1 = Xcut(I)
                Ycl1 = Ycut(I)
                Xcl2 = Xcut(I + 1)
                Ycl2 = Ycut(I + 1)
                If Xcl1 > Xcl2 Then
                    Xcl2 = Xcl1
                    Ycl2 = Ycl1
                    Xcl1 = Xcut(I + 1)
                    Ycl1 = Ycut(I + 1)
                End If
                If Xcl1 <> Xcl2 Then

                    L1 = XP.GetUpperBound(0)
                    For J = 0 To L1
                        X1 = XP(J)
                        Y1 = YP(J)
                        If (Xcl1 <= X1 And X1 <= Xcl2) Then
                            Val = Find_VALinBetweenX(X1, Xcl1, Ycl1, Xcl2, Ycl2)
                            If Y1 > Val Then YP(J) = Val
                        End If
                    Next
                Else
                End If
            Next I



        End Sub

        ''' <summary>
        ''' Fills XP/YP with fresh copies of SL's point coordinates. ReDim without Preserve discards
        ''' whatever the arrays held before.
        ''' </summary>
        Public Sub PassToTwoPointArray(ByRef SL As SurfaceLine, ByRef XP() As Double, ByRef YP() As Double)
            Dim N As Integer
            Dim I As Integer

            N = SL.PT.GetUpperBound(0)
            ReDim XP(N), YP(N)
            For I = 0 To N
                XP(I) = SL.PT(I).X
                YP(I) = SL.PT(I).Y
            Next I
        End Sub
        Public Sub JointTwoLinesToPolygon(ByRef XP1() As Double, ByRef YP1() As Double, ByRef XP2() As Double, ByRef YP2() As Double, ByRef XP() As Double, ByRef YP() As Double)
            Dim N1 As Integer
            Dim N2 As Integer
            Dim I As Integer
            Dim Ind As Integer
            Dim N As Integer
            N1 = XP1.GetUpperBound(0)
            N2 = XP2.GetUpperBound(0)
            N = N1 + 1 + N2 + 1
            ReDim XP(N), YP(N)
            'Assign XP and YP
            For I = 0 To N1
                XP(I) = XP1(I)
                YP(I) = YP1(I)
            Next I
            Ind = N1
            For I = N2 To 0 Step -1
                Ind = Ind + 1
                XP(Ind) = XP2(I)
                YP(Ind) = YP2(I)
            Next I
            XP(N) = XP(0)
            YP(N) = YP(0)
        End Sub

        ''' <summary>
        ''' Builds the polygon between two layer lines. It works on copies, adds vertices at each
        ''' Xinsert X, clips both copies to the surface, and then joins them.
        ''' </summary>
        Public Sub GenerateRegionPolygon(ByRef ToplIne As SurfaceLine, ByRef BotLine As SurfaceLine, ByRef Xs() As Double, ByRef Ys() As Double, ByRef XP() As Double, ByRef YP() As Double, ByRef Xinsert() As Double)

            Dim XT1() As Double
            Dim YT1() As Double
            Dim XT2() As Double
            Dim YT2() As Double
            Dim I As Integer

            PassToTwoPointArray(ToplIne, XT1, YT1)
            PassToTwoPointArray(BotLine, XT2, YT2)
            ' A Nothing Xinsert skips the vertex insertion, and the lines are clipped as they are.
            If Xinsert Is Nothing Then
            Else
                For I = 0 To Xinsert.GetUpperBound(0)
                    Path_Insert_Xintersect(XT1, YT1, Xinsert(I))
                    Path_Insert_Xintersect(XT2, YT2, Xinsert(I))
                Next

            End If

            ' Both boundaries are clipped against the same surface, so where the surface cuts down
            ' through the layers the top and bottom collapse together.
            RemoveFromPolygonCutLine(Xs, Ys, XT1, YT1)
            RemoveFromPolygonCutLine(Xs, Ys, XT2, YT2)
            JointTwoLinesToPolygon(XT1, YT1, XT2, YT2, XP, YP)
        End Sub

        ''' <summary>
        ''' Same as GenerateRegionPolygon, but the lower boundary is a flat two-point line at BotEL.
        ''' </summary>
        Public Sub GenerateRegionPolygonOneLineWithEL(ByRef ToplIne As SurfaceLine, ByRef BotEL As Double, ByRef Xs() As Double, ByRef Ys() As Double, ByRef XP() As Double, ByRef YP() As Double, ByRef Xinsert() As Double)
            Dim Ind As Integer
            Dim XT1() As Double
            Dim YT1() As Double
            Dim XT2(0 To 1) As Double
            Dim YT2(0 To 1) As Double
            Dim I As Integer
            PassToTwoPointArray(ToplIne, XT1, YT1)
            If Xinsert Is Nothing Then
            Else
                For I = 0 To Xinsert.GetUpperBound(0)
                    Path_Insert_Xintersect(XT1, YT1, Xinsert(I))
                Next
            End If
            Ind = XT1.GetUpperBound(0)
            ' The flat bottom spans from the top line's first X to its last X, taken after the
            ' insertions.
            XT2(0) = XT1(0) : YT2(0) = BotEL
            XT2(1) = XT1(Ind) : YT2(1) = BotEL
            RemoveFromPolygonCutLine(Xs, Ys, XT1, YT1)
            RemoveFromPolygonCutLine(Xs, Ys, XT2, YT2)
            JointTwoLinesToPolygon(XT1, YT1, XT2, YT2, XP, YP)


        End Sub
        ''' <summary>
        ''' Closes the surface down to the elevation ELbot: right end, down, across, up, and back to
        ''' the start, with no clipping. For example, (0,10),(20,12) with ELbot = -5 gives
        ''' (0,10),(20,12),(20,-5),(0,-5),(0,10).
        ''' </summary>
        Public Sub GeneratePolygonAndBottomEL(ByRef Xs() As Double, ByRef Ys() As Double, ByRef XP() As Double, ByRef YP() As Double, ByRef ELbot As Double)
            Dim N As Integer
            Dim I As Integer

            N = Xs.GetUpperBound(0)
            ' The array holds the N + 1 surface points plus three closing points.
            ReDim XP(N + 3), YP(N + 3)
            For I = 0 To N
                XP(I) = Xs(I)
                YP(I) = Ys(I)
            Next

            XP(N + 1) = XP(N)
            YP(N + 1) = ELbot
            XP(N + 2) = XP(0)
            YP(N + 2) = ELbot
            XP(N + 3) = XP(0)
            YP(N + 3) = YP(0)

        End Sub

        ''' <summary>
        ''' Builds the top region: the surface itself is the upper boundary, and the first layer
        ''' line clipped to it is the lower boundary.
        ''' </summary>
        Public Sub GeneratePolygonSurfaceAndBotSurfaceLine(ByRef Xs() As Double, ByRef Ys() As Double, ByRef BotLine As SurfaceLine, ByRef XP() As Double, ByRef YP() As Double, ByRef Xinsert() As Double)
            Dim XT2() As Double
            Dim YT2() As Double
            Dim I As Integer

            PassToTwoPointArray(BotLine, XT2, YT2)
            If Xinsert Is Nothing Then
            Else
                For I = 0 To Xinsert.GetUpperBound(0)
                    Path_Insert_Xintersect(XT2, YT2, Xinsert(I))
                Next
            End If

            RemoveFromPolygonCutLine(Xs, Ys, XT2, YT2)
            JointTwoLinesToPolygon(Xs, Ys, XT2, YT2, XP, YP)

        End Sub

        ''' <summary>
        ''' Paints each soil region of stage MyN from top to bottom. The top region is colored by
        ''' LayerLines(0) and bounded below by LayerLines(1). Each middle region takes the color of
        ''' its upper line. The last region runs from LayerLines(NHL) down to the project bottom.
        ''' </summary>
        Public Sub DrawRegionsFromLayers(ByRef g As System.Drawing.Graphics, ByRef MyN As Integer, ByRef MyG As GraphSetting, ByRef Xo As Integer, ByRef Zo As Integer, ByRef DS As DesignSection, ByRef MySoils() As Soil, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer)
            Dim XS() As Double
            Dim YS() As Double
            Dim XP() As Double
            Dim YP() As Double
            Dim BrushFill As New SolidBrush(Color.Orange)
            Dim ELbot As Double = DS.ProjectInfo.Bottom
            Dim I As Integer
            Dim J As Integer
            Dim NHL As Integer
            Dim Xstar() As Double

            ' XS/YS receive the ground surface for this stage, and it serves as the cut line for
            ' every region.
            SetGroundSurfaceArray(MyN, DS, XS, YS, False)
            NHL = DS.LayerLines.GetUpperBound(0)
            ' With a single layer line, the whole area from the surface down to ELbot is one soil.
            If NHL = 0 Then
                GeneratePolygonAndBottomEL(XS, YS, XP, YP, ELbot)
                ' ReturnMyIndex is always called on LayerLines(0), with the line of interest
                ' passed in. The index it returns selects the entry in MySoils.
                J = DS.LayerLines(0).ReturnMyIndex(DS.LayerLines(0), MyN)
                BrushFill.Color = MySoils(J).Color
                ' Transparency replaces only the alpha channel with TranLevel and keeps the soil's
                ' RGB values.
                If ShowTransparentB Then BrushFill.Color = Color.FromArgb(TranLevel, CInt(BrushFill.Color.R), CInt(BrushFill.Color.G), CInt(BrushFill.Color.B))
                FillRegion(g, BrushFill, XP, YP, MyG, Xo, Zo)
            Else
                ' The X values of the wall and of the first right-surface point are inserted as
                ' vertices in every layer line, so the clipped outlines have corners there. A
                ' right wall adds a second pair.
                If Not DS.UseRightWall Then
                    ReDim Xstar(0 To 1)
                    Xstar(0) = DS.MyWall(0).X
                    Xstar(1) = DS.Stages(MyN).SurfaceR(0).X
                Else
                    ReDim Xstar(0 To 3)
                    Xstar(0) = DS.MyWall(0).X
                    Xstar(1) = DS.Stages(MyN).SurfaceR(0).X
                    Xstar(2) = DS.MyWall(1).X
                    Xstar(3) = DS.StagesR(MyN).SurfaceR(0).X
                End If
                GeneratePolygonSurfaceAndBotSurfaceLine(XS, YS, DS.LayerLines(1), XP, YP, Xstar)
                J = DS.LayerLines(0).ReturnMyIndex(DS.LayerLines(0), MyN)
                BrushFill.Color = MySoils(J).Color
                If ShowTransparentB Then BrushFill.Color = Color.FromArgb(TranLevel, CInt(BrushFill.Color.R), CInt(BrushFill.Color.G), CInt(BrushFill.Color.B))
                FillRegion(g, BrushFill, XP, YP, MyG, Xo, Zo)

                If NHL > 1 Then
                    For I = 1 To NHL - 1
                        GenerateRegionPolygon(DS.LayerLines(I), DS.LayerLines(I + 1), XS, YS, XP, YP, Xstar)
                        J = DS.LayerLines(0).ReturnMyIndex(DS.LayerLines(I), MyN)
                        BrushFill.Color = MySoils(J).Color
                        If ShowTransparentB Then BrushFill.Color = Color.FromArgb(TranLevel, CInt(BrushFill.Color.R), CInt(BrushFill.Color.G), CInt(BrushFill.Color.B))
                        FillRegion(g, BrushFill, XP, YP, MyG, Xo, Zo)
                    Next
                End If

                GenerateRegionPolygonOneLineWithEL(DS.LayerLines(NHL), ELbot, XS, YS, XP, YP, Xstar)
                J = DS.LayerLines(0).ReturnMyIndex(DS.LayerLines(NHL), MyN)
                BrushFill.Color = MySoils(J).Color
                If ShowTransparentB Then BrushFill.Color = Color.FromArgb(TranLevel, CInt(BrushFill.Color.R), CInt(BrushFill.Color.G), CInt(BrushFill.Color.B))
                FillRegion(g, BrushFill, XP, YP, MyG, Xo, Zo)
            End If
            ' A single brush is recolored for every region and disposed once here.
            BrushFill.Dispose()

        End Sub
        ''' <summary>
        ''' Maps each world vertex to pixels with the same flipped-Y transform as
        ''' GenerateDetectionPaths. Assigning to Integer rounds each coordinate. Consecutive
        ''' vertices are chained into line segments, and the closed path is filled.
        ''' </summary>
        Public Sub FillRegion(ByRef g As System.Drawing.Graphics, ByRef MyBrush As System.Drawing.Brush, ByRef XP() As Double, ByRef YP() As Double, ByRef MyG As GraphSetting, ByRef Xo As Double, ByRef Yo As Double)
            Dim I As Integer
            Dim N As Integer
            N = XP.GetUpperBound(0)
            Dim xx1 As Integer = Xo + (XP(0) - MyG.Xmin) * MyG.ScaleX
            Dim yy1 As Integer = Yo + (MyG.Ymax - YP(0)) * MyG.ScaleY
            Dim xx2 As Integer
            Dim yy2 As Integer

            Dim MyPath As New System.Drawing.Drawing2D.GraphicsPath

            For I = 1 To N
                xx2 = Xo + (XP(I) - MyG.Xmin) * MyG.ScaleX
                yy2 = Yo + (MyG.Ymax - YP(I)) * MyG.ScaleY
                MyPath.AddLine(xx1, yy1, xx2, yy2)
                xx1 = xx2
                yy1 = yy2
            Next

            ' CloseFigure makes the fill correct even when the last point does not repeat the
            ' first, as with Offset_PathXYandJoin output.
            MyPath.CloseFigure()
            g.FillPath(MyBrush, MyPath)
            MyPath.Dispose()

        End Sub
    End Class
#End Region

End Module
