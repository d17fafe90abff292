' Draws a design section's ground surfaces, fills and borings onto a System.Drawing Graphics.
' Surface points become Double series passed to DrawDataSeries, always styled by
' DS.SurfaceSettings(0), so the show-value and marker changes that DrawStageSurface writes there
' stay in effect for later surface drawing. FillDataSeries maps values to pixels with the same
' scale-and-reverse rule and fills the closed outline. DrawMyBorings draws the selected boring
' either as a table beside the trench or as a column at the boring's own X, and returns which side
' it used through a ByRef flag.
Imports NORNETO.MODprojectInfo
Imports NORNETO.MODgraphics
Imports NORNETO.MODeep
Imports NORNETO.ModBorings
Imports NORNETO.MODAnchors
Imports NORNETO.modPalanche
Imports NORNETO.MODgraphs
Imports NORNETO.MOD_DesignSections
Imports CBIOS4NET
Imports NORNETO.MODmultimedial

Partial Module ModMain


    Public Sub DrawStageSurface(ByRef g As System.Drawing.Graphics, MyXo As Integer, MyZo As Integer, ByRef MyS As Stage, _
                              ByRef MyI As ProjectInformation, _
                              ByRef MyG As GraphSetting, ByRef DS As DesignSection, ByRef MyFont As Drawing.Font)
        Dim N As Integer
        Dim LastMarkerIsEnd As Integer = 7
        Dim Last As Integer


        ' The global Show_XY switch is written into the shared settings, so it overrides whatever
        ' DS held before and persists after this call.
        If Show_XY Then
            DS.SurfaceSettings(0).ShowYvalues = True
            DS.SurfaceSettings(0).ShowXvalues = True
        Else
            DS.SurfaceSettings(0).ShowYvalues = False
            DS.SurfaceSettings(0).ShowXvalues = False
        End If


        ' Left and right surfaces are drawn as two separate series with identical settings; the
        ' upper bound, not a count, is passed as the last index.
        Last = MyS.SurfaceL.GetUpperBound(0)
        ' Paper style removes point markers, and the change stays in DS.SurfaceSettings(0) after
        ' this call.
        If OptionDrawPaperStyle Then DS.SurfaceSettings(0).MarkStyle = GraphChartMarkerStyleEnum.none
        DrawDataSeries(g, MyXo, MyZo, DS.SurfaceSettings(0), MyG, MyS.SurfaceL, Last, MyFont)
        Last = MyS.SurfaceR.GetUpperBound(0)
        DrawDataSeries(g, MyXo, MyZo, DS.SurfaceSettings(0), MyG, MyS.SurfaceR, Last, MyFont)

    End Sub

    Public Sub FillDataSeries(ByRef g As System.Drawing.Graphics, ByRef target As Object, ByVal Xo As Double, ByVal Yo As Double, ByRef MyD As DataSeriesSettings, _
                                ByRef MyG As GraphSetting, ByRef Xval() As Double, ByRef Yval() As Double, _
                                ByVal nData As Integer, MyFillColor As Color)

        'target è presunto essere un oggetto imageBox
        'se target=Nothing disegna su video

        'disegna l'insieme di valori definito da Xval() e Yval()

        Dim i As Integer, X1 As Integer, X2 As Integer, Y1 As Integer, Y2 As Integer
        Dim X0 As Integer, Y0 As Integer
        Dim MyPen As Pen
        Dim ScaleX As Double, ScaleY As Double, Xmin As Double, Ymin As Double
        Dim ReverseX_Factor As Integer, ReverseY_Factor As Integer
        Dim myBrush As New SolidBrush(Color.Black)

        ScaleX = MyG.ScaleX
        ScaleY = MyG.ScaleY

        Try

            myBrush.Color = MyFillColor

            ' A reversed axis measures from the maximum and negates the offset. With Xo=100,
            ' Xmin=0, Xmax=10, ScaleX=5 and X=2, the normal pixel is 100+2*5=110; reversed it is
            ' 100+(2-10)*-1*5=140.
            If Not MyG.ReverseX Then
                ReverseX_Factor = 1
                Xmin = MyG.Xmin
            Else
                ReverseX_Factor = -1
                Xmin = MyG.Xmax
            End If
            If Not MyG.ReverseY Then
                ReverseY_Factor = 1
                Ymin = MyG.Ymin
            Else
                ReverseY_Factor = -1
                Ymin = MyG.Ymax
            End If

            MyPen = MyD.MyPen

            X1 = CInt(Xo + (Xval(0) - Xmin) * ReverseX_Factor * ScaleX)
            Y1 = CInt(Yo + (Yval(0) - Ymin) * ReverseY_Factor * ScaleY)

            ' The first pixel is kept so the outline can be closed after the loop.
            X0 = CInt(X1)
            Y0 = CInt(Y1)

            Using graphic_path As New Drawing2D.GraphicsPath
            ' The loop runs to nData inclusive, so nData is the last index and both arrays need at
            ' least nData+1 elements.
            For i = 1 To nData
                X2 = CInt(Xo + (Xval(i) - Xmin) * ReverseX_Factor * ScaleX)
                Y2 = CInt(Yo + (Yval(i) - Ymin) * ReverseY_Factor * ScaleY)
                graphic_path.AddLine(X1, Y1, X2, Y2)
                X1 = CInt(X2)
                Y1 = CInt(Y2)

            Next

            ' The closing segment back to the first point makes the path a polygon for FillPath.
            graphic_path.AddLine(X1, Y1, X0, Y0)

            g.FillPath(myBrush, graphic_path)
            End Using


        Catch ex As Exception
            ' Errors, such as an index past the array ends, are shown in a message box rather than
            ' raised; the brush is still disposed in Finally.
            MsgBox(ex.ToString)
        Finally
            myBrush.Dispose()
        End Try
    End Sub

    Public Sub DrawSectionName(ByRef g As System.Drawing.Graphics, ByRef MyWidth As Integer, ByRef MyHeight As Integer, _
                               myXo As Integer, MyYo As Integer, ByRef TempS As String, ByRef MyFont As Drawing.Font)

        Dim mybrush As New Drawing.SolidBrush(Color.Black)
        Dim X0 As Integer, Y0 As Integer
        Dim textSize As Drawing.SizeF = g.MeasureString(TempS, MyFont)

        Y0 = CInt(MyYo - 60)
        ' The text is centred on half of MyWidth, shifted 20 px left, and placed 60 px above MyYo.
        ' With myXo=50, MyWidth=400 and a text width of 100: 50-20+200-50=180.
        X0 = CInt(myXo - 20 + (MyWidth / 2) - (textSize.Width / 2))
        g.DrawString(TempS, MyFont, mybrush, X0, Y0)
        mybrush.Dispose()

    End Sub

    Public Sub DrawMyBorings(ByRef g As System.Drawing.Graphics, ByRef MyWidth As Integer, ByRef MyHeight As Integer, _
                            MyB() As Boring, ByRef MyG As GraphSetting, MyI As ProjectInformation, _
                            MyXo As Integer, MyYo As Integer, ByVal MyNst As Integer, ByRef DS As DesignSection, _
                            ByRef ShowTransparentB As Boolean, ByRef TransLevel As Integer, _
                            ByRef MyFont As Drawing.Font, ByRef MyFontC As Drawing.Font, _
                            ByRef DrawOnSideB As Boolean, ByRef BoringIsDrawnOnRightB As Boolean)

        Dim MyBoringIndex As Integer, MyUBound As Integer, MyX As Integer, MyDistance As Double
        Dim BoringRightThan As Boolean = False
        Dim MyXofBoring As Integer

        MyUBound = MyB.GetUpperBound(0)
        MyBoringIndex = DS.BoringIndex

        If DrawOnSideB Then
            Try

                ' By default the table goes at the X of the first point of stage 0's left surface.
                MyX = CInt(MyXo + ((DS.Stages(0).SurfaceL(0).X - MyG.Xmin) * MyG.ScaleX))
                If DS.UseRightWall = False Then
                    ' Without a right wall, if the last left-surface point of stage MyNst has a
                    ' smaller Y than the first right-surface point, the table moves to the last X
                    ' of stage 0's right surface.
                    If DS.Stages(MyNst).SurfaceL(DS.Stages(MyNst).SurfaceL.GetUpperBound(0)).Y < DS.Stages(MyNst).SurfaceR(0).Y Then
                        MyX = CInt(MyXo + ((DS.Stages(0).SurfaceR(DS.Stages(0).SurfaceR.GetUpperBound(0)).X - MyG.Xmin) * MyG.ScaleX))
                        BoringRightThan = True
                    End If
                Else
                    ' With a right wall, each wall takes the smaller of its two adjoining surface
                    ' Ys, and the right side is chosen when the left wall's value is smaller.
                    Dim MyYl As Double = Math.Min(DS.Stages(MyNst).SurfaceL(DS.Stages(MyNst).SurfaceL.GetUpperBound(0)).Y, DS.Stages(MyNst).SurfaceR(0).Y)
                    Dim MyYr As Double = Math.Min(DS.StagesR(MyNst).SurfaceL(DS.StagesR(MyNst).SurfaceL.GetUpperBound(0)).Y, DS.StagesR(MyNst).SurfaceR(0).Y)
                    If MyYl < MyYr Then
                        MyX = CInt(MyXo + ((DS.StagesR(0).SurfaceR(DS.StagesR(0).SurfaceR.GetUpperBound(0)).X - MyG.Xmin) * MyG.ScaleX))
                        BoringRightThan = True
                    End If
                End If
                ' Any exception in this branch is silently ignored, so nothing is drawn but the
                ' side flag is still returned.
                DrawBoringSectionTableFormat(g, MyB(MyBoringIndex), MyG, MyX, MyYo, MyNst, DS, _
                                             ShowTransparentB, TransLevel, MyFont, MyFontC, BoringRightThan)

            Catch ex As Exception


            End Try
        Else
            Try
                'If the drawing is not outside the trench it's necessary to check if the boring X has drawing 
                'pip in given paper X                
                If MyB(MyBoringIndex).X >= MyG.Xmin And MyB(MyBoringIndex).X <= MyG.Xmax Then
                    'calcola la posizione del foro
                    MyXofBoring = CInt(MyXo + ((MyB(MyBoringIndex).X - MyG.Xmin) * MyG.ScaleX) - 5)
                    DrawBoringSection(g, MyB(MyBoringIndex), MyG, MyXofBoring, MyYo, MyNst, DS, _
                                     ShowTransparentB, TransLevel, MyFont, MyFontC)
                End If

            Catch ex As Exception


            End Try
        End If
        ' The side flag is set on every path; in-section drawing always reports False.
        BoringIsDrawnOnRightB = BoringRightThan
    End Sub


    Public Sub DrawSurface(ByRef target As Object, ByRef MyG As GraphSetting, MyI As ProjectInformation, _
                           MyXo As Integer, MyYo As Integer, ByRef DS As DesignSection, ByRef MyFont As Drawing.Font)

        Dim i As Integer

        ' Surface points are copied into Double arrays, and uBound is passed on as the last index.
        Dim uBound = DS.Surfaces(0).Px.GetUpperBound(0)

        Dim MyX(uBound) As Double, MyZ(uBound) As Double
        For i = 0 To uBound
            MyX(i) = CDbl(DS.Surfaces(0).Px(i))
            MyZ(i) = CDbl(DS.Surfaces(0).Pz(i))
        Next

        Dim g As Drawing.Graphics = CType(target, Drawing.Graphics)
        ' The scale comes from DS.GlobalXY, not from MyG.
        DrawDataSeries(g, MyXo, MyYo, DS.SurfaceSettings(0), DS.GlobalXY, MyX, MyZ, uBound, MyFont)
        target = g
    End Sub



End Module
