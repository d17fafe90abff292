' Draws the excavation cross-section onto a printed page: coloured soil bands between boring
' surfaces, the shading between the excavation profile of a stage and a ground surface, and each
' support (tieback, strut, raker, floor slab, fixed or spring support). Every drawing routine maps
' model coordinates to page pixels the same way. It adds the origin offset Xo/Yo and multiplies by
' the GraphSetting scale, or by a scale derived from the page size when UseAutoScale is set. On a
' reversed axis it measures from the maximum instead of the minimum and negates. The stage index
' passed in selects each support's active and prestressed state: inactive supports print as dashed
' grey lines, and prestressed ones get a force-per-length label. Each routine creates its pens,
' brushes and paths per call and disposes them before returning. DrawFloorSlabP also builds a
' temporary Surcharge and hands it to DrawSurchargeP to show a slab load.
Option Strict Off
Option Explicit On

Imports DEEPEX.Windows.APP

Partial Module ModMain

    '-------------------------------------------------------------------------------
    'Print Functions
    '-------------------------------------------------------------------------------

    Public Sub DrawFillAreaP(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByVal MyS() As ModBorings.Surface, ByRef MyG As MODgraphs.GraphSetting, _
                      ByVal MyI As MODprojectInfo.ProjectInformation, ByVal MyXo As Integer, ByVal MyYo As Integer, ByVal MyB As ModBorings.Boring, _
                       ByVal MyHeight As Integer, ByVal MyWidth As Integer, ByRef DS As MOD_DesignSections.DesignSection)

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim NX1 As Integer
        Dim NX2 As Integer
        Dim N As Integer
        Dim MyCV() As Double = {0}
        Dim MyMV() As Double = {0}

        Dim StageCur As Integer = DS.StageCur

        ' Each pass fills the band between surface i and surface i+1 as one closed polygon. It
        ' walks surface i left to right, then surface i+1 right to left, so the outline returns
        ' along the lower edge without crossing itself. The loop starts at index 1 and takes its
        ' bound from DS.Surfaces while reading MyS, so MyS must have at least as many entries.
        ' Example: NX1 = 3 and NX2 = 2 give N = 6, with indices 0..3 for the top and 4..6 for the
        ' reversed bottom.
        For i = 1 To DS.Surfaces.GetUpperBound(0) - 1
            NX1 = MyS(i).Px.GetUpperBound(0)

            NX2 = MyS(i + 1).Px.GetUpperBound(0)
            N = NX1 + NX2 + 1
            ' ReDim to N gives N + 1 slots, exactly (NX1 + 1) + (NX2 + 1), so every point of both
            ' surfaces fits with none spare.
            ReDim MyCV(N)
            ReDim MyMV(N)
            For j = 0 To NX1
                MyCV(j) = MyS(i).Px(j)
                MyMV(j) = MyS(i).Pz(j)
            Next
            For j = 0 To NX2
                ' The index NX2 - j reads the lower surface backwards, which closes the polygon on
                ' its far end first.
                MyCV(NX1 + 1 + j) = MyS(i + 1).Px(NX2 - j)
                MyMV(NX1 + 1 + j) = MyS(i + 1).Pz(NX2 - j)
            Next


            ' The fill colour comes from the soil assigned to layer i of boring MyB, so layer i is
            ' the band whose top is surface i.
            FillDataSeriesP(ev, MyXo, MyYo, DS.SurfaceSettings(0), DS.GlobalXY, MyCV, MyMV, N, MODsoils.Soils(MyB.Layers(i)).Color, MyWidth, MyHeight)

            ' The same point series is printed again after the fill, so its line work sits on top
            ' of the coloured area.
            MODgraphs.PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, DS.SurfaceSettings(0), DS.GlobalXY, MyCV, MyMV, N, ev)

        Next
    End Sub

    ''' <summary>
    ''' Shades the strip between the excavation profile of a stage and the ground line MyS. Where
    ''' the stage profile's Z is at or above the ground Z, the strip gets the backfill colour; where
    ''' it is at or below, it is painted white. A segment that crosses the ground line is split at
    ''' the crossing into two triangles of different colour. The left and right stage surfaces are
    ''' first merged, sorted by X and densified with the ground's breakpoints, so both lines share
    ''' the same X columns.
    ''' </summary>
    Public Sub DrawExcavationSurfaceP(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, _
                      ByVal MyST As ModMain.Stage, ByVal MyS As ModBorings.Surface, ByRef MyG As MODgraphs.GraphSetting, ByVal MyI As MODprojectInfo.ProjectInformation, ByVal MyXo As Integer, ByVal MyYo As Integer, ByVal MyBackFillColor As System.Drawing.Color, _
                       ByVal MyHeight As Integer, ByVal MyWidth As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim MyAux As Double
        Dim MyAux2 As Double
        Dim Px As Double

        Dim MyNRight As Integer
        Dim MyNLeft As Integer
        Dim MyNPZ As Integer
        Dim MyN As Integer

        Dim MyCX() As Double
        Dim MyCZ() As Double

        Dim PZ() As Double


        Dim MyA As Double = -1000110000.1

        MyNLeft = MyST.SurfaceL.GetUpperBound(0)
        MyNRight = MyST.SurfaceR.GetUpperBound(0)
        MyNPZ = MyS.Px.GetUpperBound(0)
        ' Sizes the arrays for both stage surfaces plus one inserted point per ground point. Each
        ' ground point inserts at most one vertex, because of the Exit For below. MyNF therefore
        ' grows from NLeft + NRight + 1 to at most MyN, and PZ, which is never resized, still
        ' covers every index.
        MyN = MyNLeft + MyNRight + 2 + MyNPZ

        Dim MyText As String

        ReDim MyCX(MyN)
        ReDim MyCZ(MyN)
        ReDim PZ(MyN)
        For i = 0 To MyNLeft
            MyCX(i) = MyST.SurfaceL(i).X
            MyCZ(i) = MyST.SurfaceL(i).Y
        Next
        For i = 0 To MyNRight
            MyCX(MyNLeft + 1 + i) = MyST.SurfaceR(i).X
            MyCZ(MyNLeft + 1 + i) = MyST.SurfaceR(i).Y
        Next
        ' MyNF is the last index of the merged profile and changes as points are inserted. MyNS
        ' keeps the merged count for the sort.
        Dim MyNF As Integer = MyNRight + MyNLeft + 1
        Dim MyNS As Integer = MyNF
        For i = 0 To MyNF
            MyText = MyText & MyCX(i) & " , " & MyCZ(i) & " , " & PZ(i) & vbCrLf
        Next
        MyText = ""


        ' Exchange sort by ascending X. Each swap moves the Z with its X, so the left and right
        ' surfaces become one left-to-right profile.
        For i = 0 To MyNS - 1
            For j = i + 1 To MyNS
                If MyCX(j) < MyCX(i) Then
                    MyAux = MyCX(i)

                    MyAux2 = MyCZ(i)
                    MyCX(i) = MyCX(j)
                    MyCZ(i) = MyCZ(j)
                    MyCX(j) = MyAux


                    MyCZ(j) = MyAux2
                End If
            Next j
        Next i

        ' Inserts a profile vertex at every ground X that lies strictly between two consecutive
        ' profile points. Ground X values that equal an existing profile X, or lie outside the
        ' profile's range, add nothing.
        For i = 0 To MyNPZ
            Px = MyS.Px(i)

            For j = 0 To MyNF - 1
                If Px > MyCX(j) And Px < MyCX(j + 1) Then
                    MyNF = MyNF + 1
                    ReDim Preserve MyCX(MyNF)
                    ReDim Preserve MyCZ(MyNF)

                    ' Shifts the tail one slot right to open index j + 1. MyNS is reused here as
                    ' the loop counter, because the sort no longer needs it.
                    For MyNS = MyNF To j + 1 Step -1
                        MyCX(MyNS) = MyCX(MyNS - 1)
                        MyCZ(MyNS) = MyCZ(MyNS - 1)
                    Next


                    MyCX(j + 1) = Px


                    Try
                        ' After the shift, the old right neighbour sits at j + 2, so the slope is
                        ' taken between j and j + 2. Example: profile (0,10),(10,0) with Px = 4
                        ' gives slope -1, so the new Z = 10 - 4 = 6.
                        MyAux = (MyCZ(j + 2) - MyCZ(j)) / (MyCX(j + 2) - MyCX(j))

                    Catch
                        MyAux = 0.0
                    End Try

                    MyCZ(j + 1) = MyCZ(j) + MyAux * (Px - MyCX(j))


                    Exit For
                End If
            Next
        Next

        For i = 0 To MyNF
            MyText = MyText & MyCX(i) & " , " & MyCZ(i) & " , " & PZ(i) & vbCrLf
        Next
        MyText = ""
        ' Computes the ground Z under each profile X. Outside the ground's range it clamps to the
        ' first or last Pz; inside, it interpolates linearly. Example: Px (0,20) with Pz (5,9) at
        ' X = 5 gives 5 + 0.2 * 5 = 6. MyS.Px must be ascending for the bracket test to find a
        ' segment.
        For i = 0 To MyNF
            If MyCX(i) <= MyS.Px(0) Then
                PZ(i) = MyS.Pz(0)

            Else

                If MyCX(i) >= MyS.Px(MyNPZ) Then
                    PZ(i) = MyS.Pz(MyNPZ)

                Else
                    For j = 0 To MyNPZ - 1
                        If MyCX(i) >= MyS.Px(j) And MyCX(i) < MyS.Px(j + 1) Then

                            Try
                                MyAux = (MyS.Pz(j + 1) - MyS.Pz(j)) / (MyS.Px(j + 1) - MyS.Px(j))
                            Catch
                                MyAux = 0.0
                            End Try

                            PZ(i) = MyS.Pz(j) + MyAux * (MyCX(i) - MyS.Px(j))

                        End If
                    Next
                End If
            End If

        Next

        For i = 0 To MyNF
            MyText = MyText & MyCX(i) & " , " & MyCZ(i) & " , " & PZ(i) & vbCrLf
        Next
        MyText = MyText


        Dim myPath As New System.Drawing.Drawing2D.GraphicsPath()

        Dim MyScaleX As Double = MyG.ScaleX
        Dim MyScaleY As Double = MyG.ScaleY
        Dim MyXLine11 As Integer
        Dim MyYLine11 As Integer
        Dim MyXLine22 As Integer
        Dim MyYLine22 As Integer
        Dim Dirx As Integer
        Dim Diry As Integer
        Dim MyX As Double
        Dim MyY As Double
        Dim myBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim myPen1 As New System.Drawing.Pen(System.Drawing.Color.Red)
        myPen1.Width = 3

        Dim MyXLine1 As Integer, MyYLine1 As Integer
        Dim MyXLine2 As Integer, MyYLine2 As Integer
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim X2 As Integer
        Dim Y2 As Integer
        Dim Xc As Integer
        Dim Yc As Integer

        ' The auto scale divides the usable page span by the data span. Example: width 1000, Xo 60
        ' and an X span of 90 give (1000 - 60 - 40) / 90 = 10 pixels per model unit.
        If MyG.UseAutoScale Then

            MyScaleX = (MyWidth - MyXo - 40) / Math.Abs(MyG.Xmax - MyG.Xmin)
            MyScaleY = (MyHeight - MyYo - 50) / Math.Abs(MyG.Ymax - MyG.Ymin)
        End If

        ' A reversed axis measures from its maximum with a negative direction, so larger model
        ' values move toward the origin.
        If MyG.ReverseX = False Then
            Dirx = 1
            MyX = MyG.Xmin
        Else
            Dirx = -1
            MyX = MyG.Xmax
        End If

        If MyG.ReverseY = False Then
            Diry = 1
            MyY = MyG.Ymin
        Else
            Diry = -1
            MyY = MyG.Ymax
        End If


        myPath.AddLine(0, 0, 1, 1)


        ' Each pass shades the quadrilateral between profile segment i..i+1 and the ground
        ' directly beneath or above it. The two lines share the same X columns, so X1 equals
        ' MyXLine1 and X2 equals MyXLine2.
        For i = 0 To MyNF - 1


            ' Assigning the Double result to an Integer rounds it to the nearest pixel.
            MyXLine1 = MyXo + ((MyCX(i) - MyX) * Dirx) * MyScaleX

            MyYLine1 = MyYo + ((MyCZ(i) - MyY) * Diry) * MyScaleY

            MyXLine2 = MyXo + ((MyCX(i + 1) - MyX) * Dirx) * MyScaleX
            MyYLine2 = MyYo + ((MyCZ(i + 1) - MyY) * Diry) * MyScaleY

            X2 = MyXLine2
            Y2 = MyYo + ((PZ(i + 1) - MyY) * Diry) * MyScaleY
            X1 = MyXLine1
            Y1 = MyYo + ((PZ(i) - MyY) * Diry) * MyScaleY

            myPath.Reset()

            ' When both ends are exactly on the ground, both tests hold, but this first branch
            ' wins and the backfill colour is used.
            If MyCZ(i) >= PZ(i) And MyCZ(i + 1) >= PZ(i + 1) Then
                myBrush.Color = MyBackFillColor
                myPath.AddLine(MyXLine1, MyYLine1, MyXLine2, MyYLine2)
                myPath.AddLine(MyXLine2, MyYLine2, X2, Y2)
                myPath.AddLine(X2, Y2, X1, Y1)
                myPath.AddLine(X1, Y1, MyXLine1, MyYLine1)


                ev.Graphics.FillPath(myBrush, myPath)
            Else
                If MyCZ(i) <= PZ(i) And MyCZ(i + 1) <= PZ(i + 1) Then
                    myBrush.Color = System.Drawing.Color.White
                    myPath.AddLine(MyXLine1, MyYLine1, MyXLine2, MyYLine2)
                    myPath.AddLine(MyXLine2, MyYLine2, X2, Y2)
                    myPath.AddLine(X2, Y2, X1, Y1)
                    myPath.AddLine(X1, Y1, MyXLine1, MyYLine1)


                    ev.Graphics.FillPath(myBrush, myPath)
                Else

                    ' The profile and ground segments cross inside this column, so both slopes are
                    ' taken in pixel space to locate the crossing.
                    Try
                        MyAux = (MyYLine2 - MyYLine1) / (MyXLine2 - MyXLine1)
                    Catch
                        MyAux = 0.0
                    End Try
                    Try
                        MyAux2 = (Y2 - Y1) / (X2 - X1)
                    Catch
                        MyAux2 = 0.0
                    End Try


                    Try

                        ' Solves MyYLine1 + a(x - MyXLine1) = Y1 + b(x - X1). With X1 = MyXLine1
                        ' this reduces to X1 + (MyYLine1 - Y1) / (b - a). Example: X1 = 100,
                        ' profile y 50 to 150 (a = 1) and ground y 100 to 100 (b = 0) give Xc =
                        ' 150 and Yc = 100. Equal slopes produce an infinite or NaN quotient,
                        ' which cannot convert to Integer, and the Catch then falls back to the
                        ' segment midpoint.
                        Xc = ((MyYLine1 - Y1) - (MyXLine1 * MyAux) + (X1 * MyAux2)) / (MyAux2 - MyAux)


                        Yc = MyYLine1 + MyAux * (Xc - MyXLine1)
                    Catch
                        Xc = (MyXLine1 + MyXLine2) / 2
                        Yc = (MyYLine1 + MyYLine2) / 2
                    End Try


                    ' The profile starts on or above the ground and ends below it. The left
                    ' triangle up to the crossing gets the backfill colour and the right triangle
                    ' is white.
                    If MyCZ(i) >= PZ(i) And MyCZ(i + 1) < PZ(i + 1) Then
                        myBrush.Color = MyBackFillColor
                        myPath.AddLine(MyXLine1, MyYLine1, Xc, Yc)
                        myPath.AddLine(Xc, Yc, X1, Y1)
                        myPath.AddLine(X1, Y1, MyXLine1, MyYLine1)


                        ev.Graphics.FillPath(myBrush, myPath)

                        myPath.Reset()

                        myPath.AddLine(Xc, Yc, MyXLine2, MyYLine2)
                        myPath.AddLine(MyXLine2, MyYLine2, X2, Y2)
                        myPath.AddLine(X2, Y2, Xc, Yc)

                        myBrush.Color = System.Drawing.Color.White
                        ev.Graphics.FillPath(myBrush, myPath)

                    Else
                        ' This is the mirror case: white left of the crossing and backfill colour
                        ' right of it.
                        If MyCZ(i) < PZ(i) And MyCZ(i + 1) >= PZ(i + 1) Then
                            myBrush.Color = System.Drawing.Color.White
                            myPath.AddLine(MyXLine1, MyYLine1, Xc, Yc)
                            myPath.AddLine(Xc, Yc, X1, Y1)
                            myPath.AddLine(X1, Y1, MyXLine1, MyYLine1)

                            ev.Graphics.FillPath(myBrush, myPath)

                            myBrush.Color = MyBackFillColor
                            myPath.Reset()

                            myPath.AddLine(Xc, Yc, MyXLine2, MyYLine2)
                            myPath.AddLine(MyXLine2, MyYLine2, X2, Y2)
                            myPath.AddLine(X2, Y2, Xc, Yc)

                            ev.Graphics.FillPath(myBrush, myPath)
                        Else

                        End If
                    End If


                End If

            End If


        Next i
        myPath.Dispose()
        myBrush.Dispose()
        myPen1.Dispose()
    End Sub

    ''' <summary>
    ''' Sends each support to the routine for its type. Tiebacks, struts, rakers and slabs look up
    ''' their element record by MySP(i).Index in the module arrays, and rakers use the Struts array.
    ''' Fixed and spring supports need no record. MyN is the stage index, passed through unchanged.
    ''' An empty array, with upper bound -1, draws nothing.
    ''' </summary>
    Public Sub DrawSupportsP(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByVal MyN As Integer, ByVal MySP() As Support, ByRef MyG As MODgraphs.GraphSetting, ByVal MyI As MODprojectInfo.ProjectInformation, ByVal MyXo As Integer, ByVal MyYo As Integer, ByVal MyWidth As Integer, _
                   ByVal MyHeight As Integer, ByVal SCLLOAD As Double, ByRef MyInfo As MODprojectInfo.ProjectInformation)
        Dim i As Integer

        Dim NS As Integer = MySP.GetUpperBound(0)


        For i = 0 To NS
            Select Case MySP(i).Type

                Case enumSupportType.Tieback
                    DrawTiebackP(ev, MySP(i), Tiebacks(MySP(i).Index), MyN, MyXo, MyYo, MyG, MyI, MyWidth, MyHeight, MyInfo)

                Case enumSupportType.Strut
                    DrawStrutP(ev, MySP(i), Struts(MySP(i).Index), MyN, MyXo, MyYo, MyG, MyI, MyWidth, MyHeight)

                Case enumSupportType.Raker
                    DrawRakerP(ev, MySP(i), Struts(MySP(i).Index), MyN, MyXo, MyYo, MyG, MyI, MyWidth, MyHeight)
                Case enumSupportType.Slab
                    DrawFloorSlabP(ev, MySP(i), Slabs(MySP(i).Index), MyN, MyXo, MyYo, MyG, MyI, MyWidth, MyHeight, SCLLOAD)
                Case enumSupportType.FixedSupport
                    DrawFixedSupportP(ev, MySP(i), MyN, MyXo, MyYo, MyG, MyI, MyWidth, MyHeight)

                Case enumSupportType.SpringSupport
                    DrawSpringSupportP(ev, MySP(i), MyN, MyXo, MyYo, MyG, MyI, MyWidth, MyHeight)


            End Select
        Next i

    End Sub

    Public Sub DrawTiebackP(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, _
                ByVal MySP As ModMain.Support, ByVal MyTB As MOD_Tiebacks.Tieback, ByVal MyStage As Integer, _
                 ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As MODgraphs.GraphSetting, _
                  ByVal MyI As MODprojectInfo.ProjectInformation, ByVal MyWidth As Integer, _
                   ByVal MyHeight As Integer, ByRef MyInfo As MODprojectInfo.ProjectInformation)

        Dim myGraph As System.Drawing.Graphics = ev.Graphics

        Dim Xind As Integer
        Dim Zind As Integer
        Dim X2 As Integer
        Dim Z2 As Integer
        Dim X3 As Integer
        Dim Z3 As Integer

        Dim myPen As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.DimGray)

        Dim FX As Single
        Dim FY As Single
        Dim mybrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)

        Dim MyScaleX As Double = MyG.ScaleX
        Dim MyScaleY As Double = MyG.ScaleY

        ' This auto scale subtracts only the margins, not Xo/Yo.
        If MyG.UseAutoScale Then

            MyScaleX = (MyWidth - 40) / Math.Abs(MyG.Xmax - MyG.Xmin)
            MyScaleY = (MyHeight - 50) / Math.Abs(MyG.Ymax - MyG.Ymin)
        End If

        Dim Dirx As Integer
        Dim Diry As Integer
        Dim MyX As Double
        Dim MyY As Double

        If MyG.ReverseX = False Then
            Dirx = 1
            MyX = MyG.Xmin
        Else
            Dirx = -1
            MyX = MyG.Xmax
        End If

        If MyG.ReverseY = False Then
            Diry = 1
            MyY = MyG.Ymin
        Else
            Diry = -1
            MyY = MyG.Ymax
        End If


        Xind = Xo + ((MySP.X - MyX) * Dirx) * MyScaleX
        Zind = Yo + ((MySP.Z - MyY) * Diry) * MyScaleY

        ' The tieback runs back from its head along Angle. X2/Z2 mark the end of the free length
        ' and X3/Z3 the end of the fixed length. Example: Angle 30 and Lfree 10 put X2 8.66 and Z2
        ' 5 model units behind the head.
        X2 = Xo + ((MySP.X - MySP.Lfree * Math.Cos(MySP.Angle * Math.PI / 180.0) - MyX) * Dirx) * MyScaleX
        Z2 = Yo + ((MySP.Z - MySP.Lfree * Math.Sin(MySP.Angle * Math.PI / 180.0) - MyY) * Diry) * MyScaleY
        X3 = Xo + ((MySP.X - (MySP.Lfree + MySP.Lfix) * Math.Cos(MySP.Angle * Math.PI / 180.0) - MyX) * Dirx) * MyScaleX
        Z3 = Yo + ((MySP.Z - (MySP.Lfree + MySP.Lfix) * Math.Sin(MySP.Angle * Math.PI / 180.0) - MyY) * Diry) * MyScaleY

        myPen.Color = Color.DimGray
        myPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash

        ' When active, an 8-pixel black line is drawn first. The 6-pixel line in the fixed colour
        ' drawn over it then shows a 1-pixel black edge on each side. An inactive fixed zone is a
        ' 6-pixel grey dashed line.
        If MySP.IsActive(MyStage) Then

            myPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
            myPen.Color = Color.Black
            myPen.Width = 8

            myGraph.DrawLine(myPen, X3, Z3, X2, Z2)

            myPen.Color = MyTB.FixColor
        End If
        myPen.Width = 6
        myGraph.DrawLine(myPen, X3, Z3, X2, Z2)
        myPen.Width = 2
        myPen.Color = System.Drawing.Color.DimGray


        ' The strand is drawn last and thinner, from the far end of the bond to the head, so it
        ' stays visible over the fixed zone.
        If MySP.IsActive(MyStage) Then myPen.Color = MyTB.StrandColor
        myGraph.DrawLine(myPen, X3, Z3, Xind, Zind)

        Dim MyS As String
        If MySP.IsPrestressed(MyStage) Then

            Dim myFont As New Font("Arial", 12, FontStyle.Bold)

            ' The prestress is divided by the spacing S, giving a force per unit length of wall.
            ' The label is centred on the fixed zone using roughly 5 pixels per character.
            MyS = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S)

            MyS = MyS & " " & MyI.UnitF & "/" & MyI.UnitL
            FX = (X3 + X2) / 2 - MyS.Length * 5
            FY = (Z3 + Z2) / 2 - 6

            myGraph.DrawString(MyS, myFont, mybrush, FX, FY)
            myFont.Dispose()

        End If

        myPen.Dispose()
        mybrush.Dispose()

    End Sub


    Public Sub DrawStrutP(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, _
                 ByVal MySP As ModMain.Support, ByVal MyStrut As MOD_Struts.Strut, ByVal MyStage As Integer, _
                  ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As MODgraphs.GraphSetting, _
                   ByVal MyI As MODprojectInfo.ProjectInformation, ByVal MyWidth As Integer, _
                    ByVal MyHeight As Integer)

        Dim myGraph As System.Drawing.Graphics = ev.Graphics
        Dim myPen As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.DimGray)
        Dim Xind As Integer
        Dim Zind As Integer

        Dim X2 As Integer
        Dim Z2 As Integer
        Dim MyScaleX As Double = MyG.ScaleX
        Dim MyScaleY As Double = MyG.ScaleY
        Dim Dirx As Integer
        Dim Diry As Integer
        Dim MyX As Double
        Dim MyY As Double
        Dim myStr As String

        Dim FX As Single
        Dim FY As Single
        Dim mybrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)

        If MyG.UseAutoScale Then

            MyScaleX = (MyWidth - 40) / Math.Abs(MyG.Xmax - MyG.Xmin)
            MyScaleY = (MyHeight - 50) / Math.Abs(MyG.Ymax - MyG.Ymin)
        End If

        If MyG.ReverseX = False Then
            Dirx = 1
            MyX = MyG.Xmin
        Else
            Dirx = -1
            MyX = MyG.Xmax
        End If

        If MyG.ReverseY = False Then
            Diry = 1
            MyY = MyG.Ymin
        Else
            Diry = -1
            MyY = MyG.Ymax
        End If


        Xind = Xo + ((MySP.X - MyX) * Dirx) * MyScaleX
        Zind = Yo + ((MySP.Z - MyY) * Diry) * MyScaleY

        ' A strut is drawn horizontally from the support point toward larger model X by Lfree, at
        ' the support elevation.
        X2 = Xo + ((MySP.X + MySP.Lfree - MyX) * Dirx) * MyScaleX
        Z2 = Zind

        myPen.Color = Color.DimGray
        myPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash

        ' Active struts get the same layering as tiebacks: a black 8-pixel base, the strut colour
        ' at 7 pixels, then a 1-pixel white centre line.
        If MySP.IsActive(MyStage) Then

            myPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
            myPen.Color = Color.Black
            myPen.Width = 8


            myGraph.DrawLine(myPen, Xind, Zind, X2, Z2)


            myPen.Color = MyStrut.MyColor
        End If

        myPen.Width = 7
        myGraph.DrawLine(myPen, Xind, Zind, X2, Z2)


        If MySP.IsActive(MyStage) Then

            myPen.Width = 1
            myPen.Color = System.Drawing.Color.White
            myGraph.DrawLine(myPen, Xind, Zind, X2, Z2)


        End If


        If MySP.IsPrestressed(MyStage) Then

            Dim myFont As New Font("Arial", 12, FontStyle.Bold)

            ' The unit text here is chosen only from UnitSystem (1 gives k/ft, otherwise kN/m),
            ' not from the project's unit strings.
            If MyI.UnitSystem = 1 Then
                myStr = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S) & " k/ft"
            Else
                myStr = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S) & " kN/m"
            End If

            FX = (Xind + X2) / 2 - myStr.Length * 5
            FY = (Zind + Z2) / 2 - 12

            myGraph.DrawString(myStr, myFont, mybrush, FX, FY)
            myFont.Dispose()

        End If


        myPen.Width = 2
        myPen.Color = System.Drawing.Color.DimGray
        myPen.Dispose()
        mybrush.Dispose()


    End Sub
    Public Sub DrawFloorSlabP(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByVal MySP As ModMain.Support, _
    ByVal MySlab As MOD_Slabs.Slab, ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, _
    ByRef MyG As MODgraphs.GraphSetting, ByVal MyI As MODprojectInfo.ProjectInformation, _
    ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByVal SCLLOAD As Double)

        Dim myGraph As System.Drawing.Graphics = ev.Graphics

        Dim myPen As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.DimGray)
        Dim mybrush As New System.Drawing.SolidBrush(System.Drawing.Color.DimGray)

        Dim Xind As Integer
        Dim Zind As Integer
        Dim Xind2 As Integer
        Dim Zind2 As Integer

        Dim X2 As Integer
        Dim Z2 As Integer

        Dim MyScaleX As Double = MyG.ScaleX
        Dim MyScaleY As Double = MyG.ScaleY

        If MyG.UseAutoScale Then


            MyScaleX = (MyWidth - 40) / Math.Abs(MyG.Xmax - MyG.Xmin)
            MyScaleY = (MyHeight - 50) / Math.Abs(MyG.Ymax - MyG.Ymin)
        End If

        Dim Dirx As Integer
        Dim Diry As Integer
        Dim MyX As Double
        Dim MyY As Double

        If MyG.ReverseX = False Then
            Dirx = 1
            MyX = MyG.Xmin
        Else
            Dirx = -1
            MyX = MyG.Xmax
        End If

        If MyG.ReverseY = False Then
            Diry = 1
            MyY = MyG.Ymin
        Else
            Diry = -1
            MyY = MyG.Ymax
        End If

        Xind = Xo + ((MySP.X - MyX) * Dirx) * MyScaleX

        ' Raising the top by 4 pixels centres the 8-pixel slab rectangle on the support elevation.
        Zind = Yo + ((MySP.Z - MyY) * Diry) * MyScaleY - 4

        X2 = Xo + ((MySP.X + MySP.Lfree - MyX) * Dirx) * MyScaleX
        ' With Angle 0 the slab extends toward smaller X, ending at the support point. Any other
        ' Angle extends it toward larger X.
        If MySP.Angle = 0 Then
            Xind = Xo + ((MySP.X - MySP.Lfree - MyX) * Dirx) * MyScaleX
            X2 = Xo + ((MySP.X - MyX) * Dirx) * MyScaleX
        End If

        Z2 = Zind + 4


        myPen.Color = Color.DimGray
        myPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash

        If MySP.IsActive(MyStage) Then

            myPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
            myPen.Color = Color.Black
            myPen.Width = 1

            mybrush.Color = MySlab.MyColor
            myGraph.FillRectangle(mybrush, Xind, Zind, X2 - Xind, 8)
            myGraph.DrawRectangle(myPen, Xind, Zind, X2 - Xind, 8)

        End If
        ' An inactive slab is a dashed 7-pixel line. Zind is recomputed without the 4-pixel lift
        ' so the line sits on the support elevation.
        If MySP.IsActive(MyStage) = False Then

            myPen.Width = 7
            myPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
            Zind = Yo + ((MySP.Z - MyY) * Diry) * MyScaleY
            myGraph.DrawLine(myPen, Xind, Zind, X2, Zind)
        End If


        ' A positive slab load for this stage is drawn as a uniform vertical surcharge of wL at
        ' both ends. The surcharge arrays are sized up to MyStage so that index MyStage exists.
        ' Its span runs from the support X by cos(Angle) * Lfree, which for Angle 0 matches the
        ' slab's extent toward smaller X.
        If MySP.IsActive(MyStage) And MySP.wL(MyStage) > 0.0 Then
            Dim MySLD As ModMain.Surcharge
            ReDim Preserve MySLD.IsActive(MyStage)
            ReDim Preserve MySLD.qX(1, MyStage)
            ReDim Preserve MySLD.qZ(1, MyStage)
            ReDim Preserve MySLD.Z(1, MyStage)
            ReDim Preserve MySLD.X(1)
            MySLD.IsSurface = False
            MySLD.IsActive(MyStage) = True
            MySLD.X(0) = MySP.X
            MySLD.X(1) = MySP.X - Math.Cos(MySP.Angle * Math.PI / 180.0) * MySP.Lfree

            Try
                ' Dividing 5 by the Y scale offsets the load line by about 5 pixels in model
                ' units, so it clears the slab edge.
                MySLD.Z(1, MyStage) = MySP.Z + 5 / MyScaleY
            Catch ex As Exception
                MySLD.Z(1, MyStage) = MySP.Z + 1
            End Try


            MySLD.Z(0, MyStage) = MySLD.Z(1, MyStage)
            MySLD.qX(0, MyStage) = 0
            MySLD.qX(1, MyStage) = 0
            MySLD.qZ(0, MyStage) = MySP.wL(MyStage)
            MySLD.qZ(1, MyStage) = MySP.wL(MyStage)
            DrawSurchargeP(ev, MySLD, MyStage, Xo, Yo, MyG, MyI, MyWidth, MyHeight, SCLLOAD)
        End If


        'pintamos el area de la losa

        Dim myPath As New System.Drawing.Drawing2D.GraphicsPath()

        Dim MyN As Integer
        Dim MyX1 As Integer
        Dim MyY1 As Integer
        Dim MyDir As Integer


        If MySP.IsActive(MyStage) Then
            myPen.Width = 1
            myPen.Color = System.Drawing.Color.Black
            mybrush.Color = System.Drawing.Color.LightGray

            ' Hatching places a small filled triangle every 20 pixels, starting 20 pixels in and
            ' stopping 10 pixels before the right end. MyDir flips sign on every pass, so the
            ' triangles alternate sides, the first pointing toward smaller Y. Example: Xind = 100
            ' and X2 = 200 place triangles at 120, 140, 160 and 180.
            MyX1 = Xind + 20
            MyDir = 1

            Do While MyX1 <= X2 - 10

                MyDir = MyDir / -1

                MyY1 = Zind + 4 + 1 * MyDir

                myPath.AddLine(MyX1, MyY1, MyX1 + 4, MyY1)
                myPath.AddLine(MyX1 + 4, MyY1, MyX1 - 2, MyY1 + 3 * MyDir)
                myPath.AddLine(MyX1 - 2, MyY1 + 3 * MyDir, MyX1, MyY1)

                myGraph.FillPath(mybrush, myPath)
                myGraph.DrawPath(myPen, myPath)

                myPath.Reset()


                MyX1 = MyX1 + 20
            Loop

        End If

        ' The slab label uses the same per-length prestress, and the same UnitSystem-based unit
        ' text, as the strut label.
        If MySP.IsPrestressed(MyStage) Then

            Dim myFont As New Font("Arial", 12, FontStyle.Bold)
            Dim mystr As String
            If MyI.UnitSystem = 1 Then
                mystr = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S) & " k/ft"
            Else
                mystr = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S) & " kN/m"
            End If
            Dim FX2 As Single
            Dim FY2 As Single

            FX2 = (Xind + X2) / 2 - mystr.Length * 5
            FY2 = (Zind + Z2) / 2 - 12

            mybrush.Color = Color.Black

            myGraph.DrawString(mystr, myFont, mybrush, FX2, FY2)
            myFont.Dispose()

        End If


        myPen.Width = 2
        myPen.Color = System.Drawing.Color.DimGray
        myPath.Dispose()
        myPen.Dispose()
        mybrush.Dispose()
    End Sub


End Module
