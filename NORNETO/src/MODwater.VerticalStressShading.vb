' Draws colour-banded maps of the vertical stress values stored on a groundwater grid, for two
' properties: SVE and SVT. Each routine follows the same steps. It finds the ground surface above
' each grid column and gets the value range from the nodes at or below it. It picks a band width
' and a colour ramp. It finds the grid columns and rows at the wall edges and toe. It then shades
' each grid cell region by region and draws a legend. The SVE routine also shades the body of a
' second, right-hand wall and marks certain nodes; the SVT routine does neither.
Partial Module MODwater

    ''' <summary>
    ''' Shades the SVE value of every submerged grid cell into bands from vmin to vmax. Pw is
    ''' indexed (column, row). The caller's Graphics and the legend position are used as given;
    ''' nothing in the grid is modified.
    ''' </summary>
    Public Sub DrawGWTshades_SVE(ByRef g As System.Drawing.Graphics, ByRef myW As Wall, ByRef Pw(,) As GroundWaterPoint, ByRef MyG As GraphSetting,
                                 ByVal MyI As ProjectInformation, ByVal Xo As Integer, ByVal Yo As Integer, ByVal MyN As Integer, ByVal MyST As Stage,
                                 ByRef DS As DesignSection, ByRef x1Legend As Integer, ByRef y1Legend As Integer)

        Dim iMax As Integer = Pw.GetUpperBound(0)
        Dim jMax As Integer = Pw.GetUpperBound(1)

        Dim i, j, r, g1, b1, n, Nint, y1, y2, i0, j0, iwmax, jwmax, p As Integer
        Dim iw, iwmaxR, j0R As Integer
        Dim iEnd As Integer
        Dim Dx As Double = 0.5
        Dim Ddy As Double = 10
        ' d is the wall length divided by its number of divisions. It is used as the ± tolerance
        ' when no grid node falls exactly on a wall edge or toe.
        Dim d As Double = myW.L / myW.Nd
        Dim d2 As Double = d
        Dim Offset As Double

        Dim W As Integer

        ' In VB, And binds tighter than Or. So WallType 3 always takes PileOffset, while WallType
        ' 0 takes it only when UsePileOffset is set. In every other case Offset stays 0.
        If myW.UsePileOffset = True And myW.WallType = 0 Or myW.WallType = 3 Then Offset = myW.PileOffset

        ' ySurface(i) is the surface elevation over column i. A node counts as being in the ground
        ' only when its Y is at or below this value.
        Dim ySurface(iMax) As Double
        For i = 0 To iMax
            If DS.UseRightWall = False Then
                ' j has not been assigned yet and is 0, so each column's surface is taken at the X
                ' of its row-0 node.
                ySurface(i) = Y_Surface(MyN, Pw(i, j).X, MyST, myW)
            Else
                ' With a right wall, columns at or left of its X use the main wall and stage.
                ' Columns past it use the right wall and its stage for the same step MyN.
                If Pw(i, 0).X <= DS.MyWall(1).X Then
                    ySurface(i) = Y_Surface(MyN, Pw(i, j).X, MyST, myW)
                Else
                    ySurface(i) = Y_Surface(MyN, Pw(i, j).X, DS.StagesR(MyN), DS.MyWall(1))
                End If
            End If
        Next

        ' Starting band width: 0.5 by default, 20 for unit system 2, and for higher systems 20
        ' divided by that unit's conversion factor, rounded to a whole number.
        If DS.MyInfo.UnitSystem = 2 Then Dx = 20
        If DS.MyInfo.UnitSystem > 2 Then Dx = System.Math.Round(20 / UnitConvert(DS.MyInfo.UnitSystem - 1).S, 0)

        Dim v1, v2 As Double
        Dim vmax, vmin As Double
        ' The extremes start far outside any expected stress so that the first in-ground node
        ' replaces both.
        vmax = -10000000000.0
        vmin = 10000000000.0

        'find the color shades
        For i = 0 To iMax
            For j = 0 To jMax
                ' Only nodes in the ground contribute to the range, so nodes above the surface
                ' cannot stretch the colour scale.
                If Pw(i, j).Y <= ySurface(i) Then
                    If Pw(i, j).SVE > vmax Then vmax = Pw(i, j).SVE
                    If Pw(i, j).SVE < vmin Then vmin = Pw(i, j).SVE
                End If
            Next j
        Next i

        ' Doubles Dx until the range spans at most 20 bands. Example: range 0 to 100 with Dx 0.5
        ' gives 200, then 100, 50 and 25 bands, and it stops at Dx = 8 with 12.5 bands.
        Do
            v1 = (vmax - vmin) / Dx
            If Not v1 > 20 Then Exit Do
            Dx = Dx * 2
        Loop


        'arrotondo al multiplo di Dx 
        vmin = Int(vmin / Dx) * Dx - Dx
        ' Int floors, so the line above pushes vmin one full step below its multiple of Dx, and
        ' this line pushes vmax one step above. With Dx = 8, 0 becomes -8 and 100 becomes 12*8+8 =
        ' 104.
        vmax = Int(vmax / Dx) * Dx + Dx
        ' Nint counts band intervals, one less than the number of steps from vmin to vmax. From -8
        ' to 104 by 8 there are 15 values, so Nint = 14.
        Nint = -1
        For v1 = vmin To vmax Step Dx
            Nint = Nint + 1
        Next

        ' The green channel falls by Ddy per band, so Ddy shrinks when needed to keep 255 -
        ' Nint*Ddy at or above 0. With Nint = 14, Ddy stays 10. With Nint = 30, it becomes 8.5.
        If Ddy * Nint > 255 Then Ddy = 255 / Nint

        For i = 0 To iMax
            ' An exact match to two decimals wins, and the last matching column is kept. iwmax is
            ' the column at the wall's far face, including any pile offset.
            If System.Math.Round(Pw(i, 0).X, 2) = System.Math.Round(myW.X, 2) Then i0 = i
            If System.Math.Round(Pw(i, 0).X, 2) = System.Math.Round(myW.X + (myW.W + Offset), 2) Then iwmax = i
        Next i

        'trova nodi più vicini a estremi muro
        If i0 = 0 Then
            ' An index of 0 is read as "not found", so this runs even if column 0 matched exactly.
            ' It takes the first column within ±d of the wall face. If none qualifies, i0 stays 0.
            For i = 0 To iMax
                If Pw(i, 0).X >= myW.X - d And Pw(i, 0).X <= myW.X + d Then
                    i0 = i
                    Exit For
                End If
            Next i
        End If

        If iwmax = 0 Then
            For i = 0 To iMax
                If Pw(i, 0).X >= myW.X + (myW.W + Offset) - d And Pw(i, 0).X <= myW.X + (myW.W + Offset) + d Then
                    iwmax = i
                    Exit For
                End If
            Next i
        End If

        ' j0 is the row, in wall column i0, whose Y equals the wall toe (Top - L). The fallback
        ' below takes the first row within ±d.
        For j = 0 To jMax
            If Pw(i0, j).Y = myW.Top - myW.L Then j0 = j
        Next

        If j0 = 0 Then
            For j = 0 To jMax
                If DS.MyInfo.UnitSystem = 1 Then
                    If Pw(i0, j).Y >= myW.Top - myW.L - d And Pw(i0, j).Y <= myW.Top - myW.L + d Then
                        j0 = j
                        Exit For
                    End If
                Else
                    If Pw(i0, j).Y >= myW.Top - myW.L - d And Pw(i0, j).Y <= myW.Top - myW.L + d Then
                        j0 = j
                        Exit For
                    End If
                End If
            Next j
        End If

        ' The same edge and toe search is repeated for the right wall, giving iw, iwmaxR and j0R.
        If DS.UseRightWall = True Then
            For i = 0 To iMax
                If System.Math.Round(Pw(i, 0).X, 2) = System.Math.Round(DS.MyWall(1).X, 2) Then iw = i
                If System.Math.Round(Pw(i, 0).X, 2) = System.Math.Round(DS.MyWall(1).X + DS.MyWall(1).W, 2) Then iwmaxR = i
            Next

            If iw = 0 Then
                For i = 0 To iMax
                    If Pw(i, 0).X >= DS.MyWall(1).X - d And Pw(i, 0).X <= DS.MyWall(1).X + d Then
                        iw = i
                        Exit For
                    End If
                Next i
            End If

            If iwmaxR = 0 Then
                For i = 0 To iMax
                    If Pw(i, 0).X >= DS.MyWall(1).X + DS.MyWall(1).W - d And Pw(i, 0).X <= DS.MyWall(1).X + DS.MyWall(1).W + d Then
                        iwmaxR = i
                        Exit For
                    End If
                Next i
            End If

            For j = 0 To jMax
                If Pw(iw, j).Y = DS.MyWall(1).Top - DS.MyWall(1).L Then j0R = j
            Next j

            If j0R = 0 Then
                For j = 0 To jMax
                    If DS.MyInfo.UnitSystem = 1 Then
                        If Pw(iw, j).Y >= DS.MyWall(1).Top - DS.MyWall(1).L - d And Pw(iw, j).Y <= DS.MyWall(1).Top - DS.MyWall(1).L + d Then
                            j0R = j
                            Exit For
                        End If
                    Else
                        If Pw(iw, j).Y >= DS.MyWall(1).Top - DS.MyWall(1).L - d And Pw(iw, j).Y <= DS.MyWall(1).Top - DS.MyWall(1).L + d Then
                            j0R = j
                            Exit For
                        End If
                    End If
                Next j
            End If
        End If

        Dim nx(3) As Integer
        Dim ny(3) As Integer
        Dim nPt As Integer
        Dim X(), Y(), V() As Double
        Dim col As System.Drawing.Color
        ' Region left of the wall: every row and every column before i0.
        For j = 0 To jMax - 1
            For i = 0 To i0 - 1
                nPt = -1
                ' Corners are listed around the cell in order: (i,j), (i,j+1), (i+1,j+1), (i+1,j).
                nx(0) = i : ny(0) = j
                nx(1) = i : ny(1) = j + 1
                nx(2) = i + 1 : ny(2) = j + 1
                nx(3) = i + 1 : ny(3) = j

                For W = 0 To 3
                    ' Corners above the surface are left out, so a cell the surface crosses
                    ' becomes a triangle or smaller polygon.
                    If Pw(nx(W), ny(W)).Y <= ySurface(nx(W)) Then
                        nPt = nPt + 1
                        ' ReDim Preserve to nPt resizes the arrays to exactly this cell's accepted
                        ' corners; the first accepted corner cuts them back to one element. If no
                        ' corner is accepted, the previous cell's data remain, but nPt stays -1
                        ' and nothing is drawn.
                        ReDim Preserve X(nPt)
                        ReDim Preserve Y(nPt)
                        ReDim Preserve V(nPt)

                        X(nPt) = Pw(nx(W), ny(W)).X
                        Y(nPt) = Pw(nx(W), ny(W)).Y
                        V(nPt) = Pw(nx(W), ny(W)).SVE
                    End If
                Next W

                ' At least three corners are needed to form a polygon, so cells with fewer
                ' in-ground corners are skipped.
                If nPt >= 2 Then
                    For n = 0 To Nint
                        ' Band n covers vmin + n*Dx up to the next step. Every band is passed for
                        ' every cell, and Draw_GridShade receives the band bounds along with the
                        ' cell's values.
                        v1 = vmin + n * Dx : v2 = v1 + Dx
                        ' Red stays 255. Green falls by Ddy per band and blue rises by half that.
                        ' With Ddy = 10, band 0 is (255,255,0) and band 14 is (255,115,70).
                        g1 = CInt(255 - n * Ddy)
                        b1 = CInt(Ddy * n / 2)
                        col = Color.FromArgb(255, g1, b1)
                        Draw_GridShade(g, v1, v2, X, Y, V, Xo, Yo, MyG, col)
                    Next n
                End If
            Next i
        Next j

        'PARTE DI DESTRA DEL MURO
        For j = j0 To jMax - 1
            ' Region under the wall: columns i0 to iwmax-1, starting from the toe row j0. Rows
            ' before j0 in these columns are left unshaded.
            For i = i0 To iwmax - 1
                nPt = -1
                nx(0) = i : ny(0) = j
                nx(1) = i : ny(1) = j + 1
                nx(2) = i + 1 : ny(2) = j + 1
                nx(3) = i + 1 : ny(3) = j

                For W = 0 To 3
                    If Pw(nx(W), ny(W)).Y <= ySurface(nx(W)) Then
                        nPt = nPt + 1
                        ReDim Preserve X(nPt)
                        ReDim Preserve Y(nPt)
                        ReDim Preserve V(nPt)

                        X(nPt) = Pw(nx(W), ny(W)).X
                        Y(nPt) = Pw(nx(W), ny(W)).Y
                        V(nPt) = Pw(nx(W), ny(W)).SVE
                    End If
                Next W

                If nPt >= 2 Then
                    For n = 0 To Nint
                        v1 = vmin + n * Dx : v2 = v1 + Dx
                        g1 = CInt(255 - n * Ddy)
                        b1 = CInt(Ddy * n / 2)
                        col = Color.FromArgb(255, g1, b1)
                        Draw_GridShade(g, v1, v2, X, Y, V, Xo, Yo, MyG, col)
                    Next n
                End If
            Next i
        Next j

        'compresi tra muro e estremo destro 
        iEnd = iMax - 1
        ' Without a right wall, the region past the wall runs to the last cell. With one, it stops
        ' just before the right wall's near face iw.
        If DS.UseRightWall = True Then
            iEnd = iw - 1
        End If
        For j = 0 To jMax - 1
            For i = iwmax To iEnd
                nPt = -1
                nx(0) = i : ny(0) = j
                nx(1) = i : ny(1) = j + 1
                nx(2) = i + 1 : ny(2) = j + 1
                nx(3) = i + 1 : ny(3) = j

                For W = 0 To 3
                    If Pw(nx(W), ny(W)).Y <= ySurface(nx(W)) Then
                        nPt = nPt + 1
                        ReDim Preserve X(nPt)
                        ReDim Preserve Y(nPt)
                        ReDim Preserve V(nPt)

                        X(nPt) = Pw(nx(W), ny(W)).X
                        Y(nPt) = Pw(nx(W), ny(W)).Y
                        V(nPt) = Pw(nx(W), ny(W)).SVE
                    End If
                Next W

                If nPt >= 2 Then
                    For n = 0 To Nint
                        v1 = vmin + n * Dx : v2 = v1 + Dx
                        g1 = CInt(255 - n * Ddy)
                        b1 = CInt(Ddy * n / 2)
                        col = Color.FromArgb(255, g1, b1)
                        Draw_GridShade(g, v1, v2, X, Y, V, Xo, Yo, MyG, col)
                    Next n
                End If
            Next i
        Next j

        'PARTE DI DESTRA DEL MURO SE C'E' UN MURO DESTRO
        If DS.UseRightWall = True Then
            ' Region under the right wall: columns iw to iwmaxR-1, from its toe row j0R.
            For j = j0R To jMax - 1
                For i = iw To iwmaxR - 1
                    nPt = -1
                    nx(0) = i : ny(0) = j
                    nx(1) = i : ny(1) = j + 1
                    nx(2) = i + 1 : ny(2) = j + 1
                    nx(3) = i + 1 : ny(3) = j

                    For W = 0 To 3
                        If Pw(nx(W), ny(W)).Y <= ySurface(nx(W)) Then
                            nPt = nPt + 1
                            ReDim Preserve X(nPt)
                            ReDim Preserve Y(nPt)
                            ReDim Preserve V(nPt)

                            X(nPt) = Pw(nx(W), ny(W)).X
                            Y(nPt) = Pw(nx(W), ny(W)).Y
                            V(nPt) = Pw(nx(W), ny(W)).SVE
                        End If
                    Next W

                    If nPt >= 2 Then
                        For n = 0 To Nint
                            v1 = vmin + n * Dx : v2 = v1 + Dx
                            g1 = CInt(255 - n * Ddy)
                            b1 = CInt(Ddy * n / 2)
                            col = Color.FromArgb(255, g1, b1)
                            Draw_GridShade(g, v1, v2, X, Y, V, Xo, Yo, MyG, col)
                        Next n
                    End If
                Next i
            Next j

            For j = 0 To jMax - 1
                ' Region past the right wall, out to the last grid column, over all rows.
                For i = iwmaxR To iMax - 1
                    nPt = -1
                    nx(0) = i : ny(0) = j
                    nx(1) = i : ny(1) = j + 1
                    nx(2) = i + 1 : ny(2) = j + 1
                    nx(3) = i + 1 : ny(3) = j

                    For W = 0 To 3
                        If Pw(nx(W), ny(W)).Y <= ySurface(nx(W)) Then
                            nPt = nPt + 1
                            ReDim Preserve X(nPt)
                            ReDim Preserve Y(nPt)
                            ReDim Preserve V(nPt)

                            X(nPt) = Pw(nx(W), ny(W)).X
                            Y(nPt) = Pw(nx(W), ny(W)).Y
                            V(nPt) = Pw(nx(W), ny(W)).SVE
                        End If
                    Next W

                    If nPt >= 2 Then
                        For n = 0 To Nint
                            v1 = vmin + n * Dx : v2 = v1 + Dx
                            g1 = CInt(255 - n * Ddy)
                            b1 = CInt(Ddy * n / 2)
                            col = Color.FromArgb(255, g1, b1)
                            Draw_GridShade(g, v1, v2, X, Y, V, Xo, Yo, MyG, col)
                        Next n
                    End If
                Next i
            Next j
        End If

        ' After shading, each node with positive u and SVE at or below vm = 0 is drawn as a point
        ' with its SVE value.
        Dim vm As Double = 0
        For i = 0 To iMax
            For j = 0 To jMax
                ' The u test covers every node in the grid, including those above the surface.
                If Pw(i, j).u > 0 Then
                    If Pw(i, j).SVE <= vm Then
                        DrawGroundWaterGrid_Point(g, Pw(i, j), MyG, MyI, Xo, Yo, Pw(i, j).SVE, 2)
                    End If
                End If
            Next j
        Next i

        '****DISEGNO ETICHETTA Sv
        Dim L As String
        L = "sv' "
        L = L & " (" & DS.ProjectInfo.UnitS & ")"
        ' Any exception while drawing the legend is swallowed, so the shaded map already drawn is
        ' kept.
        Try
            ' v1 and v2 are the green and blue of the last band, 255 - Ddy*Nint and Nint*Ddy/2.
            ' The legend is drawn with the same vmin, vmax and Nint as the map.
            v1 = 255 - Ddy * Nint
            v2 = Nint * Ddy / 2
            DrawShadeMeasure(g, x1Legend, y1Legend, 15, 130, vmin, vmax, Nint, L, 8, 255, 255, 255, v1, 0, v2)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same banding as the SVE routine, applied to the SVT value. No toe-limited region is drawn
    ''' for a right wall. Cells under and past the right wall are all shaded in the region right of
    ''' the main wall, and no node markers are drawn.
    ''' </summary>
    Public Sub DrawGWTshades_SVT(ByRef g As System.Drawing.Graphics, ByRef myW As Wall, ByRef Pw(,) As GroundWaterPoint, ByRef MyG As GraphSetting,
                                 ByVal MyI As ProjectInformation, ByVal Xo As Integer, ByVal Yo As Integer, ByVal MyN As Integer, ByVal MyST As Stage,
                                 ByRef DS As DesignSection, ByRef x1Legend As Integer, ByRef y1Legend As Integer)

        Dim iMax As Integer = Pw.GetUpperBound(0)
        Dim jMax As Integer = Pw.GetUpperBound(1)

        Dim i, j, r, g1, b1, n, Nint, y1, y2, i0, j0, iwmax, jwmax, p As Integer
        Dim Dx As Double = 0.5
        Dim Ddy As Double = 10
        Dim d As Double = myW.L / myW.Nd
        Dim d2 As Double = d
        Dim Offset As Double

        Dim W As Integer
        ' Same precedence as in the SVE routine: WallType 3 always takes the offset, and WallType
        ' 0 takes it only with UsePileOffset set.
        If myW.UsePileOffset = True And myW.WallType = 0 Or myW.WallType = 3 Then Offset = myW.PileOffset

        Dim ySurface(iMax) As Double
        For i = 0 To iMax
            If DS.UseRightWall = False Then
                ' j is still 0 here, so the row-0 X of each column is used. Columns past the right
                ' wall take that wall's stage.
                ySurface(i) = Y_Surface(MyN, Pw(i, j).X, MyST, myW)
            Else
                If Pw(i, 0).X <= DS.MyWall(1).X Then
                    ySurface(i) = Y_Surface(MyN, Pw(i, j).X, MyST, myW)
                Else
                    ySurface(i) = Y_Surface(MyN, Pw(i, j).X, DS.StagesR(MyN), DS.MyWall(1))
                End If
            End If
        Next

        If DS.MyInfo.UnitSystem = 2 Then Dx = 20
        ' Starting band width is chosen from the unit system as in the SVE routine, before the
        ' doubling below.
        If DS.MyInfo.UnitSystem > 2 Then Dx = System.Math.Round(20 / UnitConvert(DS.MyInfo.UnitSystem - 1).S, 0)

        Dim v1, v2 As Double
        Dim vmax, vmin As Double
        vmax = -10000000000.0
        vmin = 10000000000.0

        'find the color shades
        For i = 0 To iMax
            For j = 0 To jMax
                If Pw(i, j).Y <= ySurface(i) Then
                    ' The range is taken from SVT at in-ground nodes only.
                    If Pw(i, j).SVT > vmax Then vmax = Pw(i, j).SVT
                    If Pw(i, j).SVT < vmin Then vmin = Pw(i, j).SVT
                End If
            Next j
        Next i

        ' Doubles Dx until (vmax - vmin)/Dx is at most 20. A range of 40 from Dx 0.5 ends at Dx 2,
        ' giving exactly 20 bands.
        Do
            v1 = (vmax - vmin) / Dx
            If Not v1 > 20 Then Exit Do
            Dx = Dx * 2
        Loop


        'arrotondo al multiplo di Dx 
        vmin = Int(vmin / Dx) * Dx - Dx
        ' vmin and vmax are widened by one Dx past their floored multiples. With Dx = 2, a range
        ' of 3.1 to 42.7 becomes 0 to 44.
        vmax = Int(vmax / Dx) * Dx + Dx
        Nint = -1
        ' Counts the intervals. For 0 to 44 step 2 there are 23 values, so Nint = 22.
        For v1 = vmin To vmax Step Dx
            Nint = Nint + 1
        Next

        ' With Nint = 22, Ddy*Nint = 220 is within 255, so Ddy stays 10 and the last band's green
        ' is 35.
        If Ddy * Nint > 255 Then Ddy = 255 / Nint

        For i = 0 To iMax
            ' Exact two-decimal matches for the wall's near and far faces. The ±d fallbacks below
            ' run only when the index is still 0.
            If System.Math.Round(Pw(i, 0).X, 2) = System.Math.Round(myW.X, 2) Then i0 = i
            If System.Math.Round(Pw(i, 0).X, 2) = System.Math.Round(myW.X + (myW.W + Offset), 2) Then iwmax = i
        Next i

        'trova nodi più vicini a estremi muro
        If i0 = 0 Then
            ' Takes the first column within ±d of the wall's X. If none qualifies, i0 stays 0 and
            ' the left region draws nothing.
            For i = 0 To iMax
                If Pw(i, 0).X >= myW.X - d And Pw(i, 0).X <= myW.X + d Then
                    i0 = i
                    Exit For
                End If
            Next i
        End If

        If iwmax = 0 Then
            For i = 0 To iMax
                If Pw(i, 0).X >= myW.X + (myW.W + Offset) - d And Pw(i, 0).X <= myW.X + (myW.W + Offset) + d Then
                    iwmax = i
                    Exit For
                End If
            Next i
        End If

        ' Toe row search in column i0, exact first, then within ±d.
        For j = 0 To jMax
            If Pw(i0, j).Y = myW.Top - myW.L Then j0 = j
        Next

        If j0 = 0 Then
            For j = 0 To jMax
                If DS.MyInfo.UnitSystem = 1 Then
                    If Pw(i0, j).Y >= myW.Top - myW.L - d And Pw(i0, j).Y <= myW.Top - myW.L + d Then
                        j0 = j
                        Exit For
                    End If
                Else
                    If Pw(i0, j).Y >= myW.Top - myW.L - d And Pw(i0, j).Y <= myW.Top - myW.L + d Then
                        j0 = j
                        Exit For
                    End If
                End If
            Next j
        End If

        Dim nx(3) As Integer
        Dim ny(3) As Integer
        Dim nPt As Integer
        Dim X(), Y(), V() As Double
        Dim col As System.Drawing.Color
        ' Left region: all rows, columns 0 to i0-1. Corners above ySurface are excluded as in the
        ' SVE routine.
        For j = 0 To jMax - 1
            For i = 0 To i0 - 1
                nPt = -1
                nx(0) = i : ny(0) = j
                nx(1) = i : ny(1) = j + 1
                nx(2) = i + 1 : ny(2) = j + 1
                nx(3) = i + 1 : ny(3) = j

                For W = 0 To 3
                    ' The value copied into V is SVT, and it is compared against the same band
                    ' bounds.
                    If Pw(nx(W), ny(W)).Y <= ySurface(nx(W)) Then
                        nPt = nPt + 1
                        ReDim Preserve X(nPt)
                        ReDim Preserve Y(nPt)
                        ReDim Preserve V(nPt)

                        X(nPt) = Pw(nx(W), ny(W)).X
                        Y(nPt) = Pw(nx(W), ny(W)).Y
                        V(nPt) = Pw(nx(W), ny(W)).SVT
                    End If
                Next W

                ' Fewer than three in-ground corners means no polygon is drawn for this cell.
                If nPt >= 2 Then
                    For n = 0 To Nint
                        v1 = vmin + n * Dx : v2 = v1 + Dx
                        g1 = CInt(255 - n * Ddy)
                        b1 = CInt(Ddy * n / 2)
                        col = Color.FromArgb(255, g1, b1)
                        Draw_GridShade(g, v1, v2, X, Y, V, Xo, Yo, MyG, col)
                    Next n
                End If
            Next i
        Next j

        'PARTE DI DESTRA DEL MURO
        For j = j0 To jMax - 1
            ' Wall region: columns i0 to iwmax-1, only from the toe row j0 onward.
            For i = i0 To iwmax - 1
                nPt = -1
                nx(0) = i : ny(0) = j
                nx(1) = i : ny(1) = j + 1
                nx(2) = i + 1 : ny(2) = j + 1
                nx(3) = i + 1 : ny(3) = j

                For W = 0 To 3
                    If Pw(nx(W), ny(W)).Y <= ySurface(nx(W)) Then
                        nPt = nPt + 1
                        ReDim Preserve X(nPt)
                        ReDim Preserve Y(nPt)
                        ReDim Preserve V(nPt)

                        X(nPt) = Pw(nx(W), ny(W)).X
                        Y(nPt) = Pw(nx(W), ny(W)).Y
                        V(nPt) = Pw(nx(W), ny(W)).SVT
                    End If
                Next W

                If nPt >= 2 Then
                    For n = 0 To Nint
                        v1 = vmin + n * Dx : v2 = v1 + Dx
                        g1 = CInt(255 - n * Ddy)
                        b1 = CInt(Ddy * n / 2)
                        col = Color.FromArgb(255, g1, b1)
                        Draw_GridShade(g, v1, v2, X, Y, V, Xo, Yo, MyG, col)
                    Next n
                End If
            Next i
        Next j

        'compresi tra muro e estremo destro 
        For j = 0 To jMax - 1
            ' Region from the wall's far face to the last column, with no stop at a right wall.
            For i = iwmax To iMax - 1
                nPt = -1
                nx(0) = i : ny(0) = j
                nx(1) = i : ny(1) = j + 1
                nx(2) = i + 1 : ny(2) = j + 1
                nx(3) = i + 1 : ny(3) = j

                For W = 0 To 3
                    If Pw(nx(W), ny(W)).Y <= ySurface(nx(W)) Then
                        nPt = nPt + 1
                        ReDim Preserve X(nPt)
                        ReDim Preserve Y(nPt)
                        ReDim Preserve V(nPt)

                        X(nPt) = Pw(nx(W), ny(W)).X
                        Y(nPt) = Pw(nx(W), ny(W)).Y
                        V(nPt) = Pw(nx(W), ny(W)).SVT
                    End If
                Next W

                If nPt >= 2 Then
                    For n = 0 To Nint
                        v1 = vmin + n * Dx : v2 = v1 + Dx
                        g1 = CInt(255 - n * Ddy)
                        b1 = CInt(Ddy * n / 2)
                        col = Color.FromArgb(255, g1, b1)
                        Draw_GridShade(g, v1, v2, X, Y, V, Xo, Yo, MyG, col)
                    Next n
                End If
            Next i
        Next j

        Dim L As String
        ' The label is "svt " followed by the project's stress unit in parentheses.
        L = "svt "
        L = L & " (" & DS.ProjectInfo.UnitS & ")"
        ' Legend colours end at the last band's green and blue. Any failure here is caught and
        ' ignored.
        Try
            v1 = 255 - Ddy * Nint
            v2 = Nint * Ddy / 2
            DrawShadeMeasure(g, x1Legend, y1Legend, 15, 130, vmin, vmax, Nint, L, 8, 255, 255, 255, v1, 0, v2)
        Catch ex As Exception
        End Try
    End Sub
End Module
