' Prints groundwater results onto a print page: a boxed table of groundwater points, the water
' levels on each side of the wall, the grid of pressure points, and blue shading of head bands
' with a legend. Every routine draws straight onto the Graphics of the PrintPageEventArgs it is
' given. The drawing routines share one mapping from model to page: the origin (Xo, Yo), a scale
' taken from GraphSetting or recomputed when auto-scale is on, and a start value and sign chosen
' by the ReverseX/ReverseY flags. DrawGroundWaterTableP calls DrawWaterMarkP to put a water symbol
' on each level line. Each routine disposes the pens, brushes, fonts and paths it creates before
' returning.
Option Strict Off
Option Explicit On
Partial Module MODwater

    ''' <summary>
    ''' Print general water characteristics
    ''' </summary>
    Public Function PrintGeneralWater(ByVal MyN As Integer, ByVal MyGW() As GroundWater, ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef ev As Printing.PrintPageEventArgs) As Integer
        ' - N = number of points where condition have been defined
        Dim MyNg As Integer = MyGW.GetUpperBound(0) + 1
        Dim myPt As New PointF
        Dim myRigaExc As New PointF
        Dim myFontSize As Integer = 14
        Dim myYS As Double = MyYo
        Dim myXS As Double = MyXo
        Dim F As New Font("Arial", myFontSize, FontStyle.Bold)
        Dim myPen As New Pen(Color.Black)
        Dim myBrush As New SolidBrush(Color.Black)
        Dim blackBrush As New SolidBrush(Color.Black)
        myPen.Width = 1
        Dim myText(,) As String
        ' Dimension 1 holds columns 1 to 6 (index 0 is unused). Dimension 2 holds rows: row 0 is
        ' the header, row 1 the units, and rows 2 to MyNg hold the data.
        ReDim myText(6, MyNg)
        Dim myTextWidth As Integer
        Dim myTableWid(8) As Integer
        Dim myXsh As Integer
        Dim myYsh As Integer
        Dim x1 As Single
        Dim y1 As Single
        Dim dX As Single
        Dim dY As Single
        Dim x2 As Single
        Dim i As Integer
        Dim k As Integer
        Dim ComplexString As String
        myText(1, 0) = "Index No"
        myText(2, 0) = "g fluid"
        myText(3, 0) = "   Flow  Mode  "
        myText(4, 0) = "    X    "
        myText(5, 0) = "    Y    "
        myText(6, 0) = "    EL left "
        myText(1, 1) = "  "
        myText(2, 1) = "(pcf)"
        myText(3, 1) = "  "
        myText(4, 1) = " (ft) "
        myText(5, 1) = " (ft) "
        myText(6, 1) = " (ft) "
        ' Data row k shows MyGW(k - 1), so MyGW(1) to MyGW(MyNg - 1) are listed and MyGW(0) is
        ' never printed; with a single element the loop does not run and only the headers are
        ' drawn.
        For k = 2 To MyNg
            myText(1, k) = k - 1
            myText(2, k) = Math.Round(MyGW(k - 1).g, 2)

            ' The flow mode is read for the case index MyN; codes 1, 2 and 3 map to the three
            ' labels, and any other code leaves ComplexString as it was for the previous row.
            Select Case MyGW(k - 1).Mode(MyN)
                Case 1
                    ComplexString = "Hydrostatic"
                Case 2
                    ComplexString = "Simple flow"
                Case 3
                    ComplexString = "Full flow"
            End Select
            myText(3, k) = ComplexString
            myText(4, k) = Math.Round(MyGW(k - 1).X, 2)
            myText(5, k) = Math.Round(MyGW(k - 1).Y, 2)
            ' The "EL left" column always shows Z(0), whatever MyN is.
            myText(6, k) = Math.Round(MyGW(k - 1).Z(0), 2)

        Next k
        ' - Imposta larghezza colonne
        myTableWid(1) = 80
        ' Column widths come from the header text length at 5 units per character plus 15, for
        ' example "    X    " (9 characters) gives 60 and "   Flow  Mode  " (15 characters) gives
        ' 90; column 1 is fixed at 80.
        For k = 2 To 6
            myTableWid(k) = myText(k, 0).Length * 5 + 15
        Next k

        ' - Scrive titolo
        ev.Graphics.DrawString("Table 2: Ground Water Data", F, myBrush, CSng(MyXo), CSng(MyYo))
        ' The table starts 25 units below the title line.
        myYS = MyYo + 25
        x1 = CSng(myXS)
        myXsh = CInt(myXS)
        ' With a zero width for column 0, the first column starts at MyXo, and each later column
        ' starts where the sum of the earlier widths ends.
        myTableWid(0) = 0
        ' - Disegna testa tabella
        For i = 1 To 6
            dX = myTableWid(i)
            dY = 40
            myXsh = myXsh + myTableWid(i - 1)
            x1 = CSng(myXsh)
            y1 = CSng(myYS)

            ' - Header box
            If y1 > 700 Then ev.HasMorePages = True
            ' Setting HasMorePages only asks the print system for another page once this handler
            ' returns; this column is still drawn on the current page.
            ev.Graphics.DrawRectangle(myPen, x1, y1, dX, dY)
            ' The font is swapped to italic for the header text and to regular for the units and
            ' data, so the data rows use the regular font last set here.
            F.Dispose()
            F = New Font("Times New Roman", 8, FontStyle.Italic)
            ' Text is roughly centred by taking half the box width and subtracting 2.5 units per
            ' character, which is half of an assumed 5-unit character width; data rows use 3 units
            ' per character.
            myTextWidth = CInt(x1 + dX / 2 - myText(i, 0).Length * 2.5)
            ev.Graphics.DrawString(myText(i, 0), F, myBrush, CSng(myTextWidth), CSng(myYS + 10))
            F.Dispose()
            F = New Font("Times New Roman", 8, FontStyle.Regular)
            myTextWidth = CInt(x1 + dX / 2 - myText(i, 1).Length * 2.5)
            ev.Graphics.DrawString(myText(i, 1), F, myBrush, CSng(myTextWidth), CSng(myYS + 25))
            ' - Draw table
            For k = 2 To MyNg
                ' Despite its name, x2 is a vertical position: the first data row (k = 2) sits
                ' right under the 40-unit header, and each later row is 20 units lower.
                x2 = y1 + dY + 20 * (k - 2)
                ev.Graphics.DrawRectangle(myPen, x1, x2, dX, 20)
                myTextWidth = CInt(x1 + dX / 2 - myText(i, k).Length * 3)
                ev.Graphics.DrawString(myText(i, k), F, myBrush, CSng(myTextWidth), CSng(x2 + 5))
            Next k
        Next i
        F.Dispose()
        ' The returned height is 40 + 20 * MyNg + 5, for example 125 when MyNg = 4, while only
        ' MyNg - 1 data rows are drawn, so the value leaves one spare row of space; it excludes
        ' the 25-unit title offset.
        Return CInt(dY + 20 * MyNg + 5)


    End Function
    ''' <summary>
    ''' Draws Graphic with ground water passing through the section
    ''' </summary>
    Public Sub DrawGroundWaterTableP(ByRef target As Printing.PrintPageEventArgs, ByVal myWT As GroundWater, _
                                       ByVal myST As Stage, ByVal MyStage As Integer, _
                            ByVal Xo As Integer, ByVal Yo As Integer, _
                            ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, _
                            ByVal myWidth As Integer, ByVal myHeight As Integer, ByRef DS As DesignSection)
        Dim g As Graphics = target.Graphics
        Dim X1 As Integer
        Dim X2 As Integer
        Dim xc1 As Integer
        Dim xc2 As Integer
        Dim Y1 As Integer
        Dim Y2 As Integer
        Dim x1exc As Integer
        Dim x2exc As Integer
        Dim yexc As Integer
        Dim i As Integer
        Dim k As Integer
        Dim myWaterFontSize As Integer = 8
        Dim MyBottom As Integer = 20
        Dim totHoursaWaterColor As Integer = 8
        Dim myPen As New Pen(Color.DimGray)
        Dim myBrush As New SolidBrush(Color.LightBlue)
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim MyOrdXdir As Integer
        Dim MyOrdYdir As Integer
        Dim OrdXstart As Double
        Dim OrdYstart As Double
        Dim ndig As Integer = 0
        ' With auto-scale on, the page size less margins of 40 and 50 is divided by the data
        ' range, so the range fills the drawing area.
        If MyG.UseAutoScale Then
            ScaleX = CInt((myWidth - 40)) / Math.Abs(MyG.Xmax - MyG.Xmin)
            ScaleY = CInt((myHeight - 50)) / Math.Abs(MyG.Ymax - MyG.Ymin)
        End If
        ' When an axis is reversed, positions are measured from the maximum with a negative sign,
        ' so the maximum maps to the origin and values grow toward smaller page coordinates.
        If Not MyG.ReverseX Then
            MyOrdXdir = 1
            OrdXstart = MyG.Xmin
        Else
            MyOrdXdir = CInt(-1)
            OrdXstart = MyG.Xmax
        End If
        If Not MyG.ReverseY Then
            MyOrdYdir = 1
            OrdYstart = MyG.Ymin
        Else
            MyOrdYdir = CInt(-1)
            OrdYstart = MyG.Ymax
        End If
        myPen.Width = 1
        ' - Trova punti di partenza e arrivo 
        X1 = CInt(Xo + (MyG.Xmin - OrdXstart) * MyOrdXdir * ScaleX)
        ' The water level left of the wall is Z at the given stage, mapped with the same sign rule
        ' as x; with ReverseY off, a higher elevation gives a larger page y.
        Y1 = CInt(Yo + (myWT.Z(MyStage) - OrdYstart) * MyOrdYdir * ScaleY)
        ' The left line runs from Xmin to the wall's left face, for example Xo = 50, Xmin = 0,
        ' ScaleX = 5 and wall X = 10 give xc1 = 100.
        xc1 = CInt(Xo + (DS.MyWall(0).X - OrdXstart) * MyOrdXdir * ScaleX)
        ' Reusing Y1 as the end ordinate keeps the left water line horizontal.
        xc2 = Y1
        ' The right line starts at the wall's right face (X + W) and runs to Xmax at the
        ' excavation-side level Zexc for this stage; Y2 equals yexc, so this line is horizontal
        ' too.
        x1exc = CInt(Xo + (DS.MyWall(0).X + DS.MyWall(0).W - OrdXstart) * MyOrdXdir * ScaleX)
        yexc = CInt(Yo + (myWT.Zexc(MyStage) - OrdYstart) * MyOrdYdir * ScaleY)
        x2exc = CInt(Xo + (MyG.Xmax - OrdXstart) * MyOrdXdir * ScaleX)
        Y2 = yexc
        myPen.Color = Color.Blue
        g.DrawLine(myPen, X1, Y1, xc1, xc2)
        ' A water symbol is placed at the midpoint of each line.
        DrawWaterMarkP(target, CInt((X1 + xc1) / 2.0), CInt((Y1 + xc2) / 2.0))
        g.DrawLine(myPen, x1exc, yexc, x2exc, Y2)
        DrawWaterMarkP(target, CInt((x1exc + x2exc) / 2.0), CInt((yexc + Y2) / 2.0))

        Dim alfa As Double
        Dim alfaP As Double
        myPen.Dispose()
        myBrush.Dispose()

    End Sub

    Public Sub DrawWaterMarkP(ByRef target As Printing.PrintPageEventArgs, ByVal MyX As Integer, ByVal MyY As Integer)
        Dim g As Graphics = target.Graphics
        Dim x1 As Integer
        Dim x2 As Integer
        Dim y1 As Integer
        Dim y2 As Integer
        Dim yO As Integer
        Dim xO As Integer
        Dim myPen As New Pen(Color.Blue)
        Dim myBrush As New SolidBrush(Color.LightBlue)
        Dim i As Integer
        Dim traslxO As Integer = 4
        Dim myPath As New Drawing2D.GraphicsPath
        Dim mysize As Integer
        mysize = 20
        ' With mysize 20, the symbol spans MyX - 10 to MyX + 10, and the triangle top lies 14
        ' units above MyY.
        x1 = CInt(MyX - mysize / 2.0)
        x2 = CInt(MyX + mysize / 2.0)
        y1 = CInt(MyY - mysize / 2.0 - traslxO)
        y2 = y1
        yO = MyY - traslxO
        myPath.Reset()
        ' The path traces apex to top-left, then top-left to top-right, then repeats the first
        ' edge; FillPath closes the figure, giving an inverted triangle with its apex 4 units
        ' above MyY.
        myPath.AddLine(MyX, yO, x1, y1)
        myPath.AddLine(x1, y1, x2, y1 + 0)
        myPath.AddLine(MyX, yO, x1, y1)
        g.FillPath(myBrush, myPath)
        g.DrawPath(myPen, myPath)

        ' Three lines under the symbol, at MyY + 4, +7 and +10, shrink by 3 units at each end,
        ' giving widths 20, 14 and 8.
        For i = 0 To 2
            y1 = MyY + traslxO + 3 * i
            x1 = CInt(MyX - mysize / 2.0 + 3 * i)
            x2 = CInt(MyX + mysize / 2.0 - 3 * i)
            g.DrawLine(myPen, x1, y1, x2, y1)

        Next
        myPath.Dispose()
        myBrush.Dispose()
        myPen.Dispose()

    End Sub

    '----- GROUND WATER GRID -----

    ''' <summary>
    ''' Draw Grid Points used for water pressure calulation
    ''' </summary>
    Public Sub DrawGroundWaterGridP(ByRef target As Printing.PrintPageEventArgs, ByRef Pw(,) As GroundWaterPoint, _
                         ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByVal Xo As Integer, ByVal YO As Integer, _
                         ByVal myWidth As Integer, ByVal myHeight As Integer)
        Dim g As Graphics = target.Graphics
        Dim i As Integer
        Dim k As Integer
        Dim myFn As Integer
        Dim myFp As Integer
        Dim xc As Integer
        Dim yc As Integer
        Dim totHoursaWaterColor As Integer = 8
        Dim MyBottom As Integer = 20
        Dim totHoursaWaterColorBis As Integer = 8
        Dim myPen As New Pen(Color.OrangeRed)
        Dim myBrush As New SolidBrush(Color.Red)
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim MyOrdXdir As Integer
        Dim MyOrdYdir As Integer
        Dim OrdXstart As Double
        Dim OrdYstart As Double
        Dim x1 As Single
        Dim y1 As Single
        Const myfontSize As Single = 6
        Dim myFont As Font = New Font("Arial", myfontSize, FontStyle.Regular)
        Dim ndig As Integer = 0
        ' The scale, direction and start are worked out as in DrawGroundWaterTableP, so grid
        ' points line up with the water lines when the same settings are passed.
        If MyG.UseAutoScale Then
            ScaleX = CInt((myWidth - 40)) / Math.Abs(MyG.Xmax - MyG.Xmin)
            ScaleY = CInt((myHeight - 50)) / Math.Abs(MyG.Ymax - MyG.Ymin)
        End If
        If Not MyG.ReverseX Then
            MyOrdXdir = 1
            OrdXstart = MyG.Xmin
        Else
            MyOrdXdir = CInt(-1)
            OrdXstart = MyG.Xmax
        End If
        If Not MyG.ReverseY Then
            MyOrdYdir = 1
            OrdYstart = MyG.Ymin
        Else
            MyOrdYdir = CInt(-1)
            OrdYstart = MyG.Ymax
        End If
        myPen.Width = 1
        ' The grid spans indexes 0 to myNx and 0 to myNy inclusive; the first index runs along x
        ' and the second along y.
        Dim myNx As Integer = Pw.GetUpperBound(0)
        Dim myNy As Integer = Pw.GetUpperBound(1)
        For i = 0 To myNx
            For k = 0 To myNy


                myFn = CInt(Xo + (Pw(i, k).X - OrdXstart) * MyOrdXdir * ScaleX)
                ' The vertical position is always measured down from Ymax and ignores ReverseY,
                ' unlike the x mapping above.
                myFp = CInt(YO + (MyG.Ymax - Pw(i, k).Y) * ScaleY)
                ' - Creates a colored square if the point is active
                If Pw(i, k).IsActive Then
                    myPen.Color = Color.Red
                Else
                    myPen.Color = Color.Gray
                End If
                ' Each point is marked with a 5-unit cross, red when active and gray when not.
                g.DrawLine(myPen, CInt(myFn - 2), CInt(myFp - 2), CInt(myFn + 2), CInt(myFp + 2))
                g.DrawLine(myPen, CInt(myFn - 2), CInt(myFp + 2), CInt(myFn + 2), CInt(myFp - 2))
                Dim iedge As Integer = Pw(i, k).n
                Dim mysum As Double = 0
                ' - fr indexes with any number of edges
                If iedge > 0 Then
                    For xc = 0 To iedge
                        mysum = mysum + Pw(i, k).Fr(xc)
                    Next xc
                    mysum = Pw(i, k).Fr(1)
                End If
                ' - Draws the depth
                If Pw(i, k).IsActive Then
                    ' Only active points get a label: the value of Ho rounded to one decimal,
                    ' placed 2 units below and right of the cross.
                    x1 = CInt(myFn + 2)
                    y1 = CInt(myFp + 2)
                    g.DrawString(CStr(Math.Round(Pw(i, k).Ho, 1)), myFont, myBrush, CSng(x1), CSng(y1))
                Else
                    myPen.Color = Color.Gray
                End If
            Next k
        Next i
        myFont.Dispose()
        myBrush.Dispose()
        myPen.Dispose()
    End Sub
    ''' <summary>
    ''' Draw shades of Ground Water passing through Grid Points
    ''' </summary>
    Public Sub DrawGWTshadesP(ByRef target As Printing.PrintPageEventArgs, ByRef myW As Wall, _
                           ByRef pw(,) As GroundWaterPoint, _
                           ByRef myG As GraphSetting, ByVal MyI As ProjectInformation, _
                           ByVal Xo As Integer, ByVal YO As Integer, _
                           ByVal myWidth As Integer, ByVal myHeight As Integer, ByRef DS As DesignSection)
        Dim i As Integer
        Dim k As Integer
        Dim myFn As Integer
        Dim myFp As Integer
        Dim xc As Integer
        Dim yc As Integer
        Dim myNumXnodes As Integer
        Dim myNumYnodes As Integer
        Dim myNx As Integer = Pw.GetUpperBound(0)
        Dim myNy As Integer = Pw.GetUpperBound(1)
        Dim mywY As Integer
        Dim orderRed As Integer
        Dim offSet As Double
        Dim voidH1 As Double
        Dim voidH2 As Double
        Dim maximH As Double
        Dim minimH As Double
        Dim myInd As Integer
        Dim myIntEFEle As Integer
        Dim myIntEFEleC1 As Integer
        Dim myIntEFEleC2 As Integer
        Dim zeroweleBaseEq As Integer
        Dim topweleBaseEq As Integer
        Dim RightwEleBaseEq As Integer
        Dim myNode() As Integer
        Dim myNodeY() As Integer
        Dim myPtX() As Double
        Dim myPtY() As Double
        Dim myNdx() As Double
        Dim myFinE As Integer
        ' VB evaluates And before Or, so the pile offset applies when (UsePileOffset and WallType
        ' = 0) or when WallType = 3 with either flag; in all other cases offSet stays 0.
        If myW.UsePileOffset And myW.WallType = 0 Or myW.WallType = 3 Then
            offSet = myW.PileOffset
        End If
        Dim minResolutionPw As Double
        minResolutionPw = 2
        Dim Minresolutionpb As Double = 25

        ' Head bands are 2 units wide, or 1 when the unit system value is 2 or more;
        ' Minresolutionpb is the fall in blue per band.
        If DS.MyInfo.UnitSystem >= 2 Then
            minResolutionPw = 1
        End If
        ' One wall segment length (L / Nd) is used as the tolerance when looking for grid columns
        ' and rows near the wall.
        Dim stepHy As Double = (myW.L / myW.Nd)
        Dim stepPyy As Double = stepHy
        ' - figure out the Maximum H
        maximH = -1.0E+10
        minimH = 1.0E+10
        For myNumXnodes = 0 To myNx
            For myNumYnodes = 0 To myNy
                If Pw(myNumXnodes, myNumYnodes).IsActive Then
                    If Pw(myNumXnodes, myNumYnodes).H > maximH Then maximH = Pw(myNumXnodes, myNumYnodes).H
                    If Pw(myNumXnodes, myNumYnodes).H < minimH Then minimH = Pw(myNumXnodes, myNumYnodes).H
                End If
            Next myNumYnodes
        Next myNumXnodes
        ' - equalizes y limits
        minimH = Int((minimH) / minResolutionPw) * minResolutionPw - minResolutionPw
        ' Both limits are rounded outward to a band multiple plus one extra band, for example H
        ' from 13.3 to 27.9 with step 2 gives minimH = 6 * 2 - 2 = 10 and maximH = 13 * 2 + 2 =
        ' 28.
        maximH = Int(maximH / minResolutionPw) * minResolutionPw + minResolutionPw
        ' The loop counts the band edges, so myInd ends as the highest band index, for example 9
        ' for 10 to 28 in steps of 2.
        myInd = -1
        For voidH1 = minimH To maximH Step minResolutionPw
            myInd = myInd + 1
        Next

        ' The blue fall per band is capped so that 200 is spread over the bands, for example 9
        ' bands of 25 would be 225, so the step becomes 200 / 9 ≈ 22.2 and the last band reaches
        ' blue 0.
        If (Minresolutionpb * myInd) > 200 Then
            Minresolutionpb = 200.0 / myInd
        End If
        ' Exact matches find the grid column at the wall's left face and at its right face plus
        ' the pile offset; if several columns match, the last one wins.
        For i = 0 To myNx
            ' - figure out for x = 0 the H section passing through the section x = myW.X
            If Pw(i, 0).X = myW.X Then zeroweleBaseEq = i
            If Pw(i, 0).X = myW.X + (myW.W + offSet) Then topweleBaseEq = i
        Next i
        ' - try to find if more than one node is present
        If zeroweleBaseEq = 0 Then
            ' A zero index is taken as "not found", and the first column within one segment length
            ' of the face is used instead.
            For i = 0 To myNx
                If Pw(i, 0).X >= myW.X - stepPyy And Pw(i, 0).X <= myW.X + stepPyy Then
                    zeroweleBaseEq = i
                    Exit For
                End If
            Next i

        End If
        ' - try to find if more than one node is present
        If topweleBaseEq = 0 Then
            For i = 0 To myNx
                If Pw(i, 0).X >= myW.X + (myW.W + offSet) - stepPyy And Pw(i, 0).X <= myW.X + (myW.W + offSet) + stepPyy Then
                    topweleBaseEq = i
                    Exit For
                End If
            Next i

        End If
        ' In the left-face column, the row whose Y equals the wall base (Top - L) is found, with a
        ' search within one segment length when the exact search returns 0.
        For i = 0 To myNy
            If Pw(zeroweleBaseEq, i).Y = myW.Top - myW.L Then
                RightwEleBaseEq = i
            End If
        Next i
        ' try to find multiple node
        If RightwEleBaseEq = 0 Then
            For i = 0 To myNy
                If DS.MyInfo.UnitSystem = UnitSystem.English Then
                    If Pw(zeroweleBaseEq, i).Y >= myW.Top - myW.L - stepPyy And _
                        Pw(zeroweleBaseEq, i).Y <= myW.Top - myW.L + stepPyy Then
                        RightwEleBaseEq = i
                        Exit For
                    End If
                Else
                    If Pw(zeroweleBaseEq, i).Y >= myW.Top - myW.L - stepPyy And _
                    Pw(zeroweleBaseEq, i).Y <= myW.Top - myW.L + stepPyy Then
                        RightwEleBaseEq = i
                        Exit For
                    End If

                End If
            Next i

        End If
        ' Each grid cell is read from its four corners, ordered (k, i), (k, i + 1), (k + 1, i +
        ' 1), (k + 1, i), so the points go around the cell.
        ReDim myNode(0 To 3)
        ReDim myNodeY(0 To 3)
        '    up to e.wall
        For i = 0 To myNy - 1
            ' The cells are shaded in three zones: left of the wall over all rows, between the
            ' wall faces only from the wall-base row up, and right of the wall over all rows.
            For k = 0 To zeroweleBaseEq - 1 ' from excavation level to WallBaseElev
                ' load fem points
                myFinE = -1
                ' myFinE restarts at -1 for each cell, and each active corner grows the arrays to
                ' exactly the count found so far.
                myNode(0) = k
                myNodeY(0) = i
                myNode(1) = k
                myNodeY(1) = i + 1
                myNode(2) = k + 1
                myNodeY(2) = i + 1
                myNode(3) = k + 1
                myNodeY(3) = i
                ' Only active corners are collected, so a cell may pass 3 or 4 points to
                ' Draw_GridShadeP.
                For xc = 0 To 3
                    If Pw(myNode(xc), myNodeY(xc)).IsActive Then
                        myFinE = myFinE + 1
                        ReDim Preserve myPtX(0 To myFinE)
                        ReDim Preserve myPtY(0 To myFinE)
                        ReDim Preserve myNdx(0 To myFinE)
                        myPtX(myFinE) = Pw(myNode(xc), myNodeY(xc)).X
                        myPtY(myFinE) = Pw(myNode(xc), myNodeY(xc)).Y
                        myNdx(myFinE) = Pw(myNode(xc), myNodeY(xc)).H
                    End If
                Next
                ' With fewer than three active corners, the cell is skipped, since it has no area
                ' to shade.
                If myFinE >= 2 Then
                    ' - draws shades
                    For orderRed = 0 To myInd
                        ' Each band from minimH in steps of minResolutionPw is passed to
                        ' Draw_GridShadeP with its lower and upper head.
                        voidH1 = minimH + orderRed * minResolutionPw
                        voidH2 = voidH1 + minResolutionPw
                        ' Band colours darken from blue 200 at the lowest band toward 0 at the
                        ' highest, with red and green fixed at 0.
                        mywY = CInt(200 - orderRed * Minresolutionpb)
                        Dim myPenC As Color = Color.FromArgb(0, 0, mywY)
                        ' - draws the shade
                        Draw_GridShadeP(target, voidH1, voidH2, myPtX, myPtY, myNdx, Xo, YO, myG, myPenC, myWidth, myHeight)
                    Next orderRed
                End If
            Next k
        Next i

        '    right of excavation of excuvation
        For i = RightwEleBaseEq To myNy - 1
            ' The middle zone starts at the wall-base row and covers the columns from the left
            ' face up to, but not including, the right-face column.
            For k = zeroweleBaseEq To topweleBaseEq - 1 ' from excavation level to WallBaseElev
                ' load fem points
                myFinE = -1
                myNode(0) = k
                myNodeY(0) = i
                myNode(1) = k
                myNodeY(1) = i + 1
                myNode(2) = k + 1
                myNodeY(2) = i + 1
                myNode(3) = k + 1
                myNodeY(3) = i
                For xc = 0 To 3
                    If Pw(myNode(xc), myNodeY(xc)).IsActive Then
                        myFinE = myFinE + 1
                        ReDim Preserve myPtX(0 To myFinE)
                        ReDim Preserve myPtY(0 To myFinE)
                        ReDim Preserve myNdx(0 To myFinE)
                        myPtX(myFinE) = Pw(myNode(xc), myNodeY(xc)).X
                        myPtY(myFinE) = Pw(myNode(xc), myNodeY(xc)).Y
                        myNdx(myFinE) = Pw(myNode(xc), myNodeY(xc)).H
                    End If
                Next
                If myFinE >= 2 Then
                    ' - draws shades
                    For orderRed = 0 To myInd
                        voidH1 = minimH + orderRed * minResolutionPw
                        voidH2 = voidH1 + minResolutionPw
                        mywY = CInt(200 - orderRed * Minresolutionpb)
                        Dim myPenC As Color = Color.FromArgb(0, 0, mywY)
                        ' - draws the shade
                        Draw_GridShadeP(target, voidH1, voidH2, myPtX, myPtY, myNdx, Xo, YO, myG, myPenC, myWidth, myHeight)
                    Next orderRed
                End If
            Next k
        Next i

        '    right
        For i = 0 To myNy - 1
            ' The right zone runs from the right-face column to the last cell, whose right corners
            ' are in column myNx.
            For k = topweleBaseEq To myNx - 1
                ' load fem points
                myFinE = -1
                myNode(0) = k
                myNodeY(0) = i
                myNode(1) = k
                myNodeY(1) = i + 1
                myNode(2) = k + 1
                myNodeY(2) = i + 1
                myNode(3) = k + 1
                myNodeY(3) = i
                For xc = 0 To 3
                    If Pw(myNode(xc), myNodeY(xc)).IsActive Then
                        myFinE = myFinE + 1
                        ReDim Preserve myPtX(0 To myFinE)
                        ReDim Preserve myPtY(0 To myFinE)
                        ReDim Preserve myNdx(0 To myFinE)
                        myPtX(myFinE) = Pw(myNode(xc), myNodeY(xc)).X
                        myPtY(myFinE) = Pw(myNode(xc), myNodeY(xc)).Y
                        myNdx(myFinE) = Pw(myNode(xc), myNodeY(xc)).H
                    End If
                Next
                If myFinE >= 2 Then
                    ' - draws shades
                    For orderRed = 0 To myInd
                        voidH1 = minimH + orderRed * minResolutionPw
                        voidH2 = voidH1 + minResolutionPw
                        mywY = CInt(200 - orderRed * Minresolutionpb)
                        Dim myPenC As Color = Color.FromArgb(0, 0, mywY)
                        ' - draws the shade
                        Draw_GridShadeP(target, voidH1, voidH2, myPtX, myPtY, myNdx, Xo, YO, myG, myPenC, myWidth, myHeight)
                    Next orderRed
                End If
            Next k
        Next i

        Dim myOrdHeading As String
        Dim xc1 As Integer
        ' The legend heading shows ft for unit system 1 and m for 2 and above; other values leave
        ' it as "H".
        myOrdHeading = "H"
        Select Case DS.ProjectInfo.UnitSystem
            Case 1
                myOrdHeading = myOrdHeading & " (ft)"
            Case Is >= 2
                myOrdHeading = myOrdHeading & " (m)"
        End Select
        ' The legend is placed 100 units left of the right end of the plot, using the ScaleX
        ' stored in the settings even when auto-scale is on.
        xc1 = CInt(Xo + (MyG.Xmax - MyG.Xmin) * MyG.ScaleX - 100)
        ' Any exception raised while drawing the legend is caught and dropped, so the shading
        ' already drawn stays on the page.
        Try
            voidH1 = myInd
            voidH2 = 200 - myInd * Minresolutionpb
            DrawShadeMeasure(target.Graphics, xc1, YO + 30, 15, 130, _
                            minimH, maximH, myInd, myOrdHeading, 7, 0, 0, 0, 0, 200, voidH2)
        Catch ex As Exception
        End Try

    End Sub


End Module
