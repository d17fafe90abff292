' Draws a colour map of the hydraulic safety factor (FShyd) over a groundwater grid, together with
' its vertical colour legend, and runs a finite-difference seepage solution. DrawGWTshades_FS
' first scans the grid to find the FS range. It then shades grid cells band by band in three
' column zones split at the wall, marks low-FS nodes, and finally calls
' DrawShadeMeasureWithLowerLimit to draw the legend at the caller's position. The shade-measure
' routines share one layout: stacked strips, labels thinned when strips are short, and the title
' above. Solve_FiniteDifferenceFlow chains the grid setup, boundary setup, iteration and
' post-processing steps on MyST.Pwp in a fixed order and records success in FlowNetIsCalculated.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Math
Imports NORNETO.ModMain

Partial Module MODwater

    ''' <summary>
    ''' Shading has three passes: all rows of columns left of jSx, rows from jTOP down between jSx
    ''' and jDx, and all rows from jDx to the right. Each cell is split into FS bands of width
    ''' interval. Nodes with FShyd &lt;= 1.15 are then marked, and the legend is drawn last at
    ''' x1Legend, y1Legend.
    ''' </summary>
    Public Sub DrawGWTshades_FS(ByRef g As Graphics, ByRef myW As Wall, ByRef Pw(,) As GroundWaterPoint, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByVal Xo As Integer, ByVal Yo As Integer, ByVal MyN As Integer, ByVal MyST As Stage, ByRef DS As DesignSection, ByRef x1Legend As Integer, ByRef y1Legend As Integer)

        ' The first index of Pw walks along X (columns) and the second along Y (rows), as the
        ' later X and Y matches show.
        Dim nMax As Integer = Pw.GetUpperBound(0)
        Dim nprMax As Integer = Pw.GetUpperBound(1)
        Dim i As Integer, ipr As Integer
        Dim i1 As Integer
        Dim x1 As Double, X2 As Double
        ' FsMax = 3 caps both the shaded FS values and the top of the legend range.
        Dim FsMax As Double = 3, interval As Double, Fs1 As Double

        interval = 0.2

        Dim n_Height As Double = 10
        ' One horizontal grid spacing. It is also used as the match tolerance when searching for
        ' the wall columns, and myDY reuses it for the row search.
        Dim myDX As Double = myW.L / myW.Nd
        Dim myDY As Double
        myDY = myDX
        Dim PVsub As Double ' POSIZIONE PIANO VABILITA'
        ' And binds tighter than Or, so the offset applies to a Paratia wall with UsePileOffset
        ' set, or to any Soldier_Pile_Wall.
        If myW.UsePileOffset = True And myW.WallType = modWALLS.WallType.Paratia Or myW.WallType = modWALLS.WallType.Soldier_Pile_Wall Then
            PVsub = myW.PileOffset
        End If

        Dim PtSuperficie(nMax) As Double
        For i = 0 To nMax
            ' ipr has not been assigned yet and is 0, so each column's surface elevation is taken
            ' at the X of its row-0 node.
            PtSuperficie(i) = Y_Surface(MyN, Pw(i, ipr).X, MyST, myW)

        Next


        If DS.MyInfo.UnitSystem = UnitSystemType.SI Then
            interval = 0.2 ' 20230123 0.1
        End If

        ' DETERMINA IL VALORE MINIMO E MASSIMO DEL FS IDRAULICO
        Dim FsHyd_Minimum As Double = -10000000000.0, FsHYD_Maximum As Double = 10000000000.0
        ' The names run opposite to their contents: FsHyd_Minimum ends up holding the largest
        ' positive FShyd and FsHYD_Maximum the smallest. Only wet nodes at or below the surface
        ' count.
        For i = 0 To nMax
            For ipr = 0 To nprMax
                If Pw(i, ipr).Y <= PtSuperficie(i) And Not Pw(i, ipr).IsAboveGWT Then
                    If Pw(i, ipr).FShyd > 0 Then
                        If Pw(i, ipr).FShyd > FsHyd_Minimum Then FsHyd_Minimum = Pw(i, ipr).FShyd
                        If Pw(i, ipr).FShyd < FsHYD_Maximum Then FsHYD_Maximum = Pw(i, ipr).FShyd
                    End If
                End If
            Next
        Next
        ' Each end is snapped outward to the interval grid. For example, a smallest FS of 0.57
        ' gives Int(2.85)*0.2-0.2 = 0.2, and a largest FS of 2.45 gives Int(12.25)*0.2+0.2 = 2.6,
        ' which stays under the FsMax cap of 3.
        FsHYD_Maximum = Int(FsHYD_Maximum / interval) * interval - interval
        FsHyd_Minimum = Int(FsHyd_Minimum / interval) * interval + interval
        FsHyd_Minimum = Min(FsHyd_Minimum, FsMax)

        Dim nIntervals As Integer = 0
        ' Counts the band steps across the range, about 13 for the 0.2 to 2.6 example.
        For x1 = FsHYD_Maximum To FsHyd_Minimum Step interval
            nIntervals = nIntervals + 1
        Next
        ' Keeps r = i1*n_Height at most 255 for the last band. With 30 intervals, for example,
        ' n_Height drops from 10 to 8.5.
        If (n_Height * nIntervals > 255) Then
            n_Height = 255 / nIntervals
        End If

        ' RIPASSO PER ESCLUDERE DALLA COLORAZIONE I NODI CHE HANNO ANCHE 
        '     SOLO UN NODO ESTERNO AL MURO
        Dim jSx As Integer = 0, jDx As Integer = 0
        ' The left and right wall edge columns are found by matching row-0 X to two decimals
        ' against myW.X and myW.X + W + PVsub. A later match overwrites an earlier one.
        For i = 0 To nMax
            If Round(Pw(i, 0).X, 2) = Round(myW.X, 2) Then jSx = i
            If Round(Pw(i, 0).X, 2) = Round(myW.X + (myW.W + PVsub), 2) Then jDx = i
        Next
        ' A value of 0 also means "not found", so the search falls back to the first column within
        ' one spacing of the edge.
        If jSx = 0 Then
            For i = 0 To nMax
                If Pw(i, 0).X >= myW.X - myDX And Pw(i, 0).X <= myW.X + myDX Then
                    jSx = i
                    Exit For
                End If
            Next
        End If
        If jDx = 0 Then
            For i = 0 To nMax
                If Pw(i, 0).X >= myW.X + (myW.W + PVsub) - myDX And Pw(i, 0).X <= myW.X + (myW.W + PVsub) + myDX Then
                    jDx = i
                    Exit For
                End If
            Next
        End If
        Dim jTOP As Integer = 0
        For ipr = 0 To nprMax
            ' jTOP is the row in column jSx whose Y equals myW.Top - myW.L. It sets where the
            ' middle zone's shading starts.
            If Pw(jSx, ipr).Y = myW.Top - myW.L Then jTOP = ipr
        Next
        If jTOP = 0 Then
            For ipr = 0 To nprMax
                ' Both unit systems apply the same plus-or-minus myDY tolerance.
                If DS.MyInfo.UnitSystem = UnitSystemType.US Then
                    If Pw(jSx, ipr).Y >= myW.Top - myW.L - myDY And Pw(jSx, ipr).Y <= myW.Top - myW.L + myDY Then
                        jTOP = ipr
                        Exit For
                    End If
                Else
                    If Pw(jSx, ipr).Y >= myW.Top - myW.L - myDY And Pw(jSx, ipr).Y <= myW.Top - myW.L + myDY Then
                        jTOP = ipr
                        Exit For
                    End If
                End If
            Next
        End If

        Dim iGRID(3), jGRID(3) As Integer, nPtsGRID As Integer, r, b As Integer, Xg(), Yg(), Fsg() As Double
        Dim color1 As Color

        For ipr = 0 To nprMax - 1
            For i = 0 To jSx - 1 ' CONSIDERA solo il lato sx
                nPtsGRID = -1
                ' Corners are listed in order around the cell: (i,ipr), (i,ipr+1), (i+1,ipr+1),
                ' (i+1,ipr). This lets the accepted ones form a polygon outline.
                iGRID(0) = i
                jGRID(0) = ipr
                iGRID(1) = i
                jGRID(1) = (ipr + 1)
                iGRID(2) = (i + 1)
                jGRID(2) = (ipr + 1)
                iGRID(3) = (i + 1)
                jGRID(3) = ipr

                For jv = 0 To 3
                    ' Only active nodes with u >= 0 become polygon vertices. ReDim Preserve
                    ' resizes the arrays to this cell's vertex count.
                    If Pw(iGRID(jv), jGRID(jv)).u >= 0 And Pw(iGRID(jv), jGRID(jv)).IsActive = True Then
                        nPtsGRID = nPtsGRID + 1
                        ReDim Preserve Xg(nPtsGRID), Yg(nPtsGRID), Fsg(nPtsGRID)
                        Xg(nPtsGRID) = Pw(iGRID(jv), jGRID(jv)).X
                        Yg(nPtsGRID) = Pw(iGRID(jv), jGRID(jv)).Y
                        ' Nodes with positive u carry their FS capped at FsMax. Nodes with u = 0
                        ' take FsHyd_Minimum, the top of the band range.
                        If Pw(iGRID(jv), jGRID(jv)).u > 0 Then
                            Fsg(nPtsGRID) = Min(Pw(iGRID(jv), jGRID(jv)).FShyd, FsMax)
                        Else
                            Fsg(nPtsGRID) = FsHyd_Minimum
                        End If
                    End If
                Next

                ' nPtsGRID is a zero-based index, so a value of 2 means three vertices, the fewest
                ' that enclose an area.
                If nPtsGRID >= 2 Then
                    For i1 = 0 To nIntervals ' color
                        x1 = FsHYD_Maximum + (i1) * interval
                        X2 = x1 + interval
                        ' Band i1 covers FS from FsHYD_Maximum + i1*interval to one interval
                        ' higher. Its tint deepens with i1. The hue family comes from Fsg(0)
                        ' alone: red-based (255,r,b) when the first vertex has FS <= 1, and
                        ' blue-based (r,b,255) otherwise.
                        r = i1 * n_Height
                        b = n_Height * i1 / 2
                        If Fsg(0) <= 1 Then
                            color1 = Color.FromArgb(255, r, b)
                        Else
                            color1 = Color.FromArgb(r, b, 255)
                        End If

                        Draw_GridShade(g, x1, X2, Xg, Yg, Fsg, Xo, Yo, MyG, color1)
                    Next
                End If
            Next
        Next

        ' Between the two wall columns, only rows from jTOP downward are shaded.
        For ipr = jTOP To nprMax - 1 ' CONSIDERA SOLO LA SPONDA
            For i = jSx To jDx - 1 ' CONSIDERA solo la sponda
                nPtsGRID = -1
                iGRID(0) = i
                jGRID(0) = ipr
                iGRID(1) = i
                jGRID(1) = (ipr + 1)
                iGRID(2) = (i + 1)
                jGRID(2) = (ipr + 1)
                iGRID(3) = (i + 1)
                jGRID(3) = ipr

                For jv = 0 To 3
                    If Pw(iGRID(jv), jGRID(jv)).u >= 0 And Pw(iGRID(jv), jGRID(jv)).IsActive = True Then
                        nPtsGRID = nPtsGRID + 1
                        ReDim Preserve Xg(nPtsGRID), Yg(nPtsGRID), Fsg(nPtsGRID)
                        Xg(nPtsGRID) = Pw(iGRID(jv), jGRID(jv)).X
                        Yg(nPtsGRID) = Pw(iGRID(jv), jGRID(jv)).Y
                        If Pw(iGRID(jv), jGRID(jv)).u > 0 Then
                            Fsg(nPtsGRID) = Min(Pw(iGRID(jv), jGRID(jv)).FShyd, FsMax)
                        Else
                            Fsg(nPtsGRID) = FsHyd_Minimum
                        End If
                    End If
                Next

                If nPtsGRID >= 2 Then
                    For i1 = 0 To nIntervals ' color
                        x1 = FsHYD_Maximum + (i1) * interval
                        X2 = x1 + interval
                        r = i1 * n_Height
                        b = n_Height * i1 / 2
                        If Fsg(0) <= 1 Then
                            color1 = Color.FromArgb(255, r, b)
                        Else
                            color1 = Color.FromArgb(r, b, 255)
                        End If

                        Draw_GridShade(g, x1, X2, Xg, Yg, Fsg, Xo, Yo, MyG, color1)
                    Next
                End If
            Next
        Next

        ' An exception anywhere in this right-hand zone ends its shading only. Point markers and
        ' the legend are still drawn.
        Try

            For ipr = 0 To nprMax - 1 ' CONSIDERA SIA LA SPONDA CHE IL PIANO CAMPagna
                For i = jDx To nMax - 1 ' CONSIDERA solo il piano campagna
                    nPtsGRID = -1
                    iGRID(0) = i
                    jGRID(0) = ipr
                    iGRID(1) = i
                    jGRID(1) = (ipr + 1)
                    iGRID(2) = (i + 1)
                    jGRID(2) = (ipr + 1)
                    iGRID(3) = (i + 1)
                    jGRID(3) = ipr

                    For jv = 0 To 3
                        If Pw(iGRID(jv), jGRID(jv)).u >= 0 And Pw(iGRID(jv), jGRID(jv)).IsActive = True Then
                            nPtsGRID = nPtsGRID + 1
                            ReDim Preserve Xg(nPtsGRID), Yg(nPtsGRID), Fsg(nPtsGRID)
                            Xg(nPtsGRID) = Pw(iGRID(jv), jGRID(jv)).X
                            Yg(nPtsGRID) = Pw(iGRID(jv), jGRID(jv)).Y
                            If Pw(iGRID(jv), jGRID(jv)).u > 0 Then
                                Fsg(nPtsGRID) = Min(Pw(iGRID(jv), jGRID(jv)).FShyd, FsMax)
                            Else
                                Fsg(nPtsGRID) = FsHyd_Minimum
                            End If
                        End If
                    Next

                    If nPtsGRID >= 2 Then
                        For i1 = 0 To nIntervals ' color
                            x1 = FsHYD_Maximum + (i1) * interval
                            X2 = x1 + interval
                            r = i1 * n_Height
                            b = n_Height * i1 / 2
                            If Fsg(0) <= 1 Then
                                color1 = Color.FromArgb(255, r, b)
                            Else
                                color1 = Color.FromArgb(r, b, 255)
                            End If

                            Draw_GridShade(g, x1, X2, Xg, Yg, Fsg, Xo, Yo, MyG, color1)
                        Next
                    End If
                Next

            Next
        Catch ex As Exception
        End Try

        ' disegna griglie puntiformi
        Dim FsPARE As Double = +1.15
        ' Every node with positive u and FShyd at or below 1.15 gets a point marker, whichever
        ' zone it lies in.
        For i = 0 To nMax
            For ipr = 0 To nprMax
                If Pw(i, ipr).u > 0 Then
                    If Pw(i, ipr).FShyd <= FsPARE Then
                        DrawGroundWaterGrid_Point(g, Pw(i, ipr), MyG, MyI, Xo, Yo, Pw(i, ipr).FShyd, 2)
                    End If
                End If
            Next
        Next
        ' disegna griglie colori
        Dim StringaFS As String = "FS HYD"
        Dim x1Legend1 As Integer = Xo + (MyG.Xmax - MyG.Xmin) * MyG.ScaleX - 100
        Dim my_ARGB_positive As Color, my_ARGB_Negative As Color
        Try
            ' With i1 = 0, r and b are 0, so my_ARGB_positive is pure red (255,0,0).
            i1 = 0 : r = i1 * n_Height : b = n_Height * i1 / 2
            my_ARGB_positive = Color.FromArgb(255, r, b)
            my_ARGB_Negative = Color.FromArgb(255, r, b)
            ' When the range starts below 1, the colour of the first band reaching FS >= 1 is
            ' found. For example, with FsHYD_Maximum = 0.4 and interval 0.2, Fs1 reaches 1.0 at i
            ' = 3. With n_Height = 10 that gives r = 30 and b = 15, so the colour is (255,30,15).
            If FsHYD_Maximum < 1 Then
                For i = 0 To nIntervals : Fs1 = FsHYD_Maximum + (i) * interval
                    If Fs1 >= 1 Then Exit For
                Next
                i1 = i : r = i1 * n_Height : b = n_Height * i1 / 2
                my_ARGB_Negative = Color.FromArgb(255, r, b)
            End If

            i1 = nIntervals : r = i1 * n_Height : b = n_Height * i1 / 2
            ' The legend is 15 by 130 pixels and runs from FsHYD_Maximum to FsHyd_Minimum. Above
            ' FS 1 it blends from (0,0,255) to the last band's (r,b,255). Below the LowLimit of 1
            ' it uses my_ARGB_positive and my_ARGB_Negative.
            DrawShadeMeasureWithLowerLimit(g, x1Legend, y1Legend, 15, 130, FsHYD_Maximum, FsHyd_Minimum, nIntervals, StringaFS, 8, 0, r, 0, b, 255, 255, 1, my_ARGB_positive, my_ARGB_Negative)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Draws nINT stacked strips from top (VAL1) to bottom (VAL2). The colour steps linearly from
    ''' (R1,G1,B1) by (end - start)/nINT per strip, and labels sit 5 pixels right of the bar.
    ''' </summary>
    Public Sub DrawShadeMeasure(ByRef g As Graphics, ByRef MyX As Integer, ByRef MyY As Integer, ByRef MyW As Integer, ByRef MyH As Integer, ByRef VAL1 As Double, ByRef VAL2 As Double, ByRef nINT As Integer, ByRef myTitle As String, ByRef Fsize As Single, ByRef R1 As Integer, ByRef R2 As Integer, ByRef G1 As Integer, ByRef G2 As Integer, ByRef B1 As Integer, ByRef B2 As Integer)

        Dim m As Pen = New Pen(System.Drawing.Color.Black)
        Dim sb As SolidBrush = New SolidBrush(System.Drawing.Color.Red)
        Dim sbText As SolidBrush = New SolidBrush(System.Drawing.Color.Black)

        Dim FontTest As New Font("Arial", Fsize)
        sb.Color = Color.FromArgb(R1, G1, B1)

        Dim n As Integer
        Dim I As Integer
        Dim W As Integer
        Dim i1 As Integer
        Dim DeltaV As Double
        Dim Stringa As String
        Dim X1 As Integer
        Dim deltaR As Double
        Dim deltaG As Double
        Dim deltaB As Double
        Dim dY As Integer
        Dim DivY As Integer
        Dim cont As Integer
        Dim j As Integer
        Dim IntColor As Integer
        Dim GreenColor As Integer
        Dim BlueColor As Integer

        ' "/" gives a Double, so nINT = 0 yields an infinite or NaN step. Converting MyH/0 to the
        ' Integer dY then throws inside the Try, so nothing is drawn, but the pens, brushes and
        ' font are still disposed.
        DeltaV = (VAL2 - VAL1) / nINT
        Try

            n = nINT
            X1 = MyX
            W = MyW
            i1 = MyX + MyW + 5
            deltaR = (R2 - R1) / n
            deltaG = (G2 - G1) / n
            deltaB = (B2 - B1) / n
            ' Strip height is rounded to whole pixels, so n*dY can differ slightly from MyH. The
            ' bottom label is still placed at MyH.
            dY = MyH / n
            DivY = 1
            ' Short strips get every second label. For dY = 10, 15/10 = 1.5 rounds to 2 on
            ' conversion to Integer, and for dY = 13, 1.15 rounds to 1. Min caps the skip at 2.
            If dY < 15 Then
                DivY = Min(2, 15 / dY)
            End If
            ' Starting cont at DivY - 1 makes the first strip always receive a label.
            cont = DivY - 1
            For I = 0 To n - 1
                IntColor = R1 + deltaR * I
                GreenColor = G1 + deltaG * I
                BlueColor = B1 + deltaB * I
                sb.Color = Color.FromArgb(IntColor, GreenColor, BlueColor)
                j = MyY + dY * I
                g.FillRectangle(sb, X1, j, W, dY)
                g.DrawRectangle(m, X1, j, W, dY)
                ' Each label is the value at the top edge of its strip, rounded to two decimals.
                ' VAL2 alone is written at the bottom edge.
                Stringa = Math.Round(VAL1 + I * DeltaV, 2)
                cont = cont + 1
                If cont = DivY Then
                    g.DrawString(Stringa, FontTest, sbText, i1, j - 5)
                    g.DrawLine(m, X1 + W, j, X1 + W + 5, j)
                    cont = 0
                End If
            Next
            Stringa = Math.Round(VAL2, 2)
            g.DrawString(Stringa, FontTest, sbText, i1, MyY + MyH - 5)
            g.DrawString(myTitle, FontTest, sbText, MyX - 5, MyY - 20)
        Catch ex As Exception
        End Try
        ' All GDI objects created here are released whether or not drawing failed.
        m.Dispose() : sb.Dispose() : sbText.Dispose() : FontTest.Dispose()

    End Sub
    ''' <summary>
    ''' Same layout as DrawShadeMeasure, except that strips whose rounded value is at or below
    ''' LowLimit take their colour from MyCL1 and MyCL2 instead of the R, G, B ramp.
    ''' </summary>
    Public Sub DrawShadeMeasureWithLowerLimit(ByRef g As Graphics, ByRef MyX As Integer, ByRef MyY As Integer, ByRef MyW As Integer, ByRef MyH As Integer, ByRef VAL1 As Double, ByRef VAL2 As Double, ByRef nINT As Integer, ByRef myTitle As String, ByRef Fsize As Single, ByRef R1 As Integer, ByRef R2 As Integer, ByRef G1 As Integer, ByRef G2 As Integer, ByRef B1 As Integer, ByRef B2 As Integer, ByRef LowLimit As Double, ByRef MyCL1 As System.Drawing.Color, ByRef MyCL2 As System.Drawing.Color)

        Dim m As Pen = New Pen(System.Drawing.Color.Black)
        Dim sb As SolidBrush = New SolidBrush(System.Drawing.Color.Red)
        Dim sbText As SolidBrush = New SolidBrush(System.Drawing.Color.Black)

        Dim FontTest As New Font("Arial", Fsize)
        sb.Color = Color.FromArgb(R1, G1, B1)

        Dim n As Integer
        Dim I As Integer
        Dim W As Integer
        Dim i1 As Integer
        Dim DeltaV As Double
        Dim Stringa As String
        Dim X1 As Integer
        Dim deltaR As Double
        Dim deltaG As Double
        Dim deltaB As Double
        Dim dY As Integer
        Dim DivY As Integer
        Dim cont As Integer
        Dim j As Integer
        Dim IntColor As Integer
        Dim GreenColor As Integer
        Dim BlueColor As Integer
        Dim myVal As Double

        DeltaV = (VAL2 - VAL1) / nINT
        Try

            n = nINT
            X1 = MyX
            W = MyW
            i1 = MyX + MyW + 5
            deltaR = (R2 - R1) / n
            deltaG = (G2 - G1) / n
            deltaB = (B2 - B1) / n
            dY = MyH / n
            DivY = 1
            If dY < 15 Then
                DivY = Min(2, 15 / dY)
            End If
            cont = DivY - 1
            For I = 0 To n - 1
                IntColor = R1 + deltaR * I
                GreenColor = G1 + deltaG * I
                BlueColor = B1 + deltaB * I
                myVal = Math.Round(VAL1 + I * DeltaV, 2)
                If myVal <= LowLimit Then
                    ' Each channel is passed with VAL1 paired to MyCL1 and LowLimit paired to
                    ' MyCL2, evaluated at the strip's value myVal.
                    IntColor = Find_VALinBetweenX(myVal, VAL1, MyCL1.R, LowLimit, MyCL2.R)
                    GreenColor = Find_VALinBetweenX(myVal, VAL1, MyCL1.G, LowLimit, MyCL2.G)
                    BlueColor = Find_VALinBetweenX(myVal, VAL1, MyCL1.B, LowLimit, MyCL2.B)

                End If
                sb.Color = Color.FromArgb(IntColor, GreenColor, BlueColor)
                j = MyY + dY * I
                g.FillRectangle(sb, X1, j, W, dY)
                g.DrawRectangle(m, X1, j, W, dY)
                Stringa = Math.Round(VAL1 + I * DeltaV, 2)
                cont = cont + 1
                If cont = DivY Then
                    g.DrawString(Stringa, FontTest, sbText, i1, j - 5)
                    g.DrawLine(m, X1 + W, j, X1 + W + 5, j)
                    cont = 0
                End If
            Next
            Stringa = Math.Round(VAL2, 2)
            g.DrawString(Stringa, FontTest, sbText, i1, MyY + MyH - 5)
            g.DrawString(myTitle, FontTest, sbText, MyX - 5, MyY - 20)
        Catch ex As Exception
        End Try
        m.Dispose() : sb.Dispose() : sbText.Dispose() : FontTest.Dispose()

    End Sub
    ''' <summary>
    ''' Draws a fixed 0.1-step bar from 0 up to VALmax capped at 1.4. Each strip's colour comes from
    ''' interpolatedColor, and the caller's MyFont is used for all text.
    ''' </summary>
    Public Sub DrawShadeMeasureWithInterColorUpperLimit1(ByRef g As Graphics, ByRef MyX As Integer, ByRef MyY As Integer, ByRef MyW As Integer, ByRef MyH As Integer, ByRef VALmax As Double, ByRef myTitle As String, ByRef Fsize As Single, ByRef MyFont As Font)

        Dim m As Pen = New Pen(System.Drawing.Color.Black)
        Dim sb As SolidBrush = New SolidBrush(System.Drawing.Color.Red)
        Dim sbText As SolidBrush = New SolidBrush(System.Drawing.Color.Black)

        Dim n As Integer
        Dim I As Integer
        Dim W As Integer
        Dim i1 As Integer
        Dim Stringa As String
        Dim X1 As Integer
        Dim dY As Integer
        Dim DivY As Integer
        Dim cont As Integer
        Dim j As Integer
        Dim VAL1, VAL2 As Double

        VAL1 = 0
        VAL2 = Min(VALmax, 1.4)
        Dim myVal As Double
        Dim interval As Double = 0.1
        ' nint is the range over 0.1, converted to Integer. For example, VALmax = 2 gives VAL2 =
        ' 1.4 and 14 strips.
        Dim nint As Integer = (VAL2 - VAL1) / 0.1

        Try

            n = nint
            X1 = MyX
            W = MyW
            i1 = MyX + MyW + 5
            dY = MyH / n
            DivY = 1
            If dY < 15 Then
                DivY = Min(2, 15 / dY)
            End If
            cont = DivY - 1
            For I = 0 To n - 1
                myVal = Math.Round(VAL1 + I * interval, 2)
                sb.Color = interpolatedColor(myVal)

                j = MyY + dY * I
                g.FillRectangle(sb, X1, j, W, dY)
                g.DrawRectangle(m, X1, j, W, dY)

                Stringa = Math.Round(VAL1 + I * interval, 2)
                cont = cont + 1
                If cont = DivY Then
                    g.DrawString(Stringa, MyFont, sbText, i1, j - 5)
                    g.DrawLine(m, X1 + W, j, X1 + W + 5, j)

                    cont = 0
                End If
            Next
            ' When VALmax exceeds 1.4, the bottom label reads "<=" with the real VALmax, while the
            ' bar itself stops at 1.4.
            If VALmax <= 1.4 Then
                Stringa = Math.Round(VAL2, 2)
            Else
                Stringa = "<=" & Math.Round(VALmax, 2)
            End If

            g.DrawString(Stringa, MyFont, sbText, i1, MyY + MyH - 5)
            g.DrawString(myTitle, MyFont, sbText, MyX - 5, MyY - 20)
        Catch ex As Exception
        End Try
        ' MyFont belongs to the caller and is left undisposed, unlike the font created in the
        ' other two legend routines.
        m.Dispose() : sb.Dispose() : sbText.Dispose()
    End Sub

    ''' <summary>
    ''' Runs the seepage solution on MyST.Pwp in order: grid, flow nodes, boundaries, fixed-head
    ''' flags, iterations, pore pressures, wall pressures, flows. Each step relies on the grid and
    ''' the indexes produced by the first step.
    ''' </summary>
    Public Sub Solve_FiniteDifferenceFlow(ByVal MyN As Integer, ByVal Niter As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef GWT As GroundWater, ByRef GRF As GraphSetting, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef Windex As Integer, ByVal MyB As Boring, ByRef UseCustomLineMode As Boolean)
        Dim jL, JR, jBot As Integer
        Dim iTop() As Integer

        Try
            ' This call fills iTop, jL, JR and jBot through ByRef. All later steps index the grid
            ' with them.
            Set_GroundWaterGrid(MyN, MyW, MyST, MyST.Pwp, GWT, GRF, iTop, jL, JR, jBot, MySoils, tempUserCode, DS, Windex, MyB, UseCustomLineMode)

            Set_FullFlowNodes(MyN, MyW, MyST.Pwp, GWT, iTop, jL, JR, jBot, MyST.WallIsActive)

            Set_DefaultFlowBoundaries(MyN, MyW, MyST, MyST.Pwp, GWT, jL, JR, jBot, MyST.WallIsActive)

            ' The top node of column JR, column jL and the last column are flagged DefinedHead
            ' before the iterations run.
            MyST.Pwp(JR, iTop(JR)).DefinedHead = True
            MyST.Pwp(jL, iTop(jL)).DefinedHead = True

            Dim NCOL As Integer
            NCOL = MyST.Pwp.GetUpperBound(0)
            MyST.Pwp(NCOL, iTop(NCOL)).DefinedHead = True

            Perform_FiniteDifferenceFlowIterations(MyST.Pwp, Niter, iTop)

            ' The flag is raised before the post-processing steps. If any of those steps throws,
            ' the Catch lowers it again.
            MyST.FlowNetIsCalculated = True

            PlaceU_FiniteDifferenceFlow(MyST.Pwp, GWT, MyU, DS.ProjectInfo)

            U_Wall_FlowNet(MyN, MyST.Pwp, GWT, MyW, MyU, DS, Windex)

            CalculateWaterFlows(MyN, MyST.Pwp, GWT, iTop, jL, JR, jBot, -1, -1, -1, DS)

        Catch ex As Exception
            MyST.FlowNetIsCalculated = False
        End Try

    End Sub

End Module
