' Draws small local-pixel sprites for chart items (data markers, line segments, soil borings,
' groundwater levels and footings) and records, for each one, a DetectionPath: a clickable outline
' polygon in X/Y, an anchor Handle, and the real-world coordinates in ActualX/ActualY. Each Draw_*
' routine fills every polygon slot it sized and then passes the path to
' Generate_DetectionPathDrawCoordinates together with the caller's start pixel offsets, so the
' outline must be complete before that call. The groundwater routine and
' DrawWaterMark_WithDetectionPath share one 11-slot path: the mark fills slots 1-4 and 7-9, and
' the caller fills 0, 5, 6 and 10. GenerateFromWall builds a wall outline directly in chart pixels
' into PTS and the GraphicsPath GRP.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System
Imports System.Drawing
Imports System.IO
Imports System.Math


Partial Module MOD_NewDrawingFunctions

    Partial Class DetectionPath
        ''' <summary>
        ''' Anchor pixel in the sprite's own local coordinates: the marker centre, the line start,
        ''' the boring top, the water line start or the footing base midpoint.
        ''' </summary>
        Public Handle As Point
        ''' <summary>
        ''' Real-world coordinates of the item, such as a data value, a wall's X and top, or a
        ''' footing's x and stage elevation.
        ''' </summary>
        Public ActualX As Double
        Public ActualY As Double
        Public DrawAt As Point

        'When Created the Detection Path is converted into a Polygon by the Draw Procedure
        Public X() As Integer
        ''' <summary>
        ''' Parallel to X: entry i of both arrays is one polygon vertex. The length depends on the
        ''' sprite: 4 for a bare marker or line, 9 for a labelled marker, 8 for a boring or footing,
        ''' 11 for water and 12 for a labelled footing.
        ''' </summary>
        Public Y() As Integer

        'Keeps track of the Item on which the Path was issued
        Public DS_Index As Integer 'A Design section or the Settings Dialogue

        Public Type As Integer  'Wall, Surface LineLoad, Cable, Anchorage, Strut or Support(Settings Dialogue Only)
        Public Index As Integer 'in the Type List
        Public StageNo As Integer

        ''' <summary>
        ''' Created in the constructor so GenerateFromWall can Reset and refill it without a null
        ''' check; it holds one closed figure built from PTS.
        ''' </summary>
        Public GRP As System.Drawing.Drawing2D.GraphicsPath

        ' Detection Path
        Public PTS() As Point 'Required for the DrawClickables Routine

        Public IsSelected As Boolean


        ''' <summary>
        ''' Type, Index and StageNo default to 0 when omitted; IsSelected starts False.
        ''' </summary>
        Public Sub New(MyDesignSection As Integer, Optional MyType As Integer = 0, Optional MyIndex As Integer = 0, Optional MyStageNo As Integer = 0)

            DS_Index = MyDesignSection
            Type = MyType
            Index = MyIndex
            StageNo = MyStageNo

            GRP = New GraphicsPath
            IsSelected = False

        End Sub

        ''' <summary>
        ''' The real-world coordinates go to DP, while PTS and GRP are written on the instance the
        ''' method is called on; both refer to the same data only when DP is that instance.
        ''' </summary>
        Public Sub GenerateFromWall(ByRef MyWW As Wall, ByRef MyG As GraphSetting, ByRef DP As DetectionPath, ByRef Xo As Integer, ByRef Yo As Integer)
            ' 0           0  1 Top Left
            ' L           1  2 Bot Left
            ' W           2  3 Bot Right
            '             3  4 TOP right

            'Defines the Graphics Path Based on the Pile Top and Pile
            Dim ScaleY As Double = MyG.ScaleY
            Dim scaleX As Double = MyG.ScaleX
            Dim iY1, iY2, IX, IW, IH As Integer
            Dim IY1b As Integer
            ' Any run-time error makes execution continue at the next statement, so a failed
            ' conversion can leave some points at their previous or default values.
            On Error Resume Next
            DP.ActualX = MyWW.X
            DP.ActualY = MyWW.Top


            ' Screen Y grows downward, so elevations are measured down from Ymax. Example: Yo=50,
            ' Ymax=10, Top=4, ScaleY=20 gives iY1=170; with L=3 the toe at elevation 1 gives
            ' iY2=230.
            iY1 = Yo + (MyG.Ymax - MyWW.Top) * ScaleY
            iY2 = Yo + (MyG.Ymax - (MyWW.Top - MyWW.L)) * ScaleY
            IX = Xo + (MyWW.X - MyG.Xmin) * scaleX
            ' Width and height are converted by the same scales as the position; the width is then
            ' raised to at least 5 pixels so a thin wall still yields a usable outline.
            IW = MyWW.W * scaleX
            Dim IWB As Integer
            IH = MyWW.L * ScaleY
            IW = Max(5, IW)

            ' Only wall types 0 and 3 with a nonzero PileOffset get the 8-point outline; every
            ' other case jumps into the 4-point rectangle branch.
            If MyWW.UsePileOffset Then
                If MyWW.WallType = 0 Or MyWW.WallType = 3 Then
                    If MyWW.PileOffset = 0 Then GoTo DEFAULTwallGEOMETRY
                    ' IY1b holds an X pixel, the left edge of the offset copy. Example: Xo=0,
                    ' Xmin=0, scaleX=10, X=2, PileOffset=1.5 gives IX=20 and IY1b=35.
                    IY1b = Xo + (MyWW.X + MyWW.PileOffset - MyG.Xmin) * scaleX


                    ' The eight points form one figure: the first rectangle, then a run along the
                    ' top at iY1 to the offset rectangle, with that rectangle traced in the same
                    ' corner order.
                    ReDim PTS(7)


                    PTS(0).X = IX
                    PTS(0).Y = iY1

                    PTS(1).X = IX
                    PTS(1).Y = iY2

                    PTS(2).X = IX + IW
                    PTS(2).Y = iY2

                    PTS(3).X = IX + IW
                    PTS(3).Y = PTS(0).Y


                    PTS(4).X = IY1b
                    PTS(4).Y = iY1


                    PTS(5).X = IY1b
                    PTS(5).Y = iY2


                    PTS(6).X = IY1b + IW
                    PTS(6).Y = iY2


                    PTS(7).X = IY1b + IW
                    PTS(7).Y = PTS(0).Y

                Else
                    GoTo DEFAULTwallGEOMETRY
                End If
            Else
' Reached either by the Else branch or by GoTo. It gives the plain rectangle in the corner order
' of the sketch above.
DEFAULTwallGEOMETRY:
                ReDim PTS(3)


                PTS(0).X = IX
                PTS(0).Y = iY1

                PTS(1).X = IX
                PTS(1).Y = iY2

                PTS(2).X = IX + IW
                PTS(2).Y = iY2

                PTS(3).X = IX + IW
                PTS(3).Y = PTS(0).Y

            End If
            ' Reset discards the previous outline so repeated calls do not pile up figures;
            ' CloseFigure joins the last point back to the first.
            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()


        End Sub

    End Class


    ''' <summary>
    ''' The marker is drawn at a fixed local position rather than at chart coordinates. The outline
    ''' is a diamond around the marker, extended to enclose the value label when one is shown.
    ''' </summary>
    Public Sub Draw_PointSprite(ByRef g As Graphics, ByRef MyD As DataSeriesSettings, ByRef MyG As GraphSetting, _
                                ByRef Xval As Double, ByRef Yval As Double, ByRef StartPixelX As Integer, ByRef StartPixelY As Integer, _
                                ByRef DP As DetectionPath)

        'Handles the drawing of the various markers including point sprites

        Dim scaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim ValueStep As Double
        Dim SignX, SignY As Integer
        Dim Vstart, Hstart As Double
        Dim ValueString As String
        Dim MyFont As New Font("Microsoft Sans Serif", 8, FontStyle.Regular)
        Dim DrawPen As Pen

        Dim MyBrush As New SolidBrush(Color.Black)
        Dim log10Xmin As Double
        If MyG.Xmin >= 10 Then log10Xmin = Log(MyG.Xmin, 10)
        Dim Xc, Yc As Integer

        Dim ShowsLabel As Boolean = False

        ' The marker centre is inset by the mark size plus 5 pixels. Example: MarkSize 6 gives
        ' (11,11), or (31,31) when a label is shown.
        Xc = MyD.MarkSize + 5
        Yc = Xc
        Try


            If MyG.ReverseX = False Then
                SignX = +1
                Hstart = MyG.Xmin
            Else
                SignX = -1
                Hstart = MyG.Xmax
            End If

            If MyG.ReverseY = False Then
                SignY = +1
                Vstart = MyG.Ymin
            Else
                SignY = -1
                Vstart = MyG.Ymax
            End If

            DrawPen = MyD.MyPen

            DP.ActualX = Xval
            DP.ActualY = Yval

            ' With any label, the marker moves 20 pixels right and down so the text, drawn at
            ' Xc-20, Yc-15, stays at non-negative coordinates.
            If MyD.ShowXvalues = True Or MyD.ShowYvalues = True Then
                Yc = Yc + 20
                Xc = Xc + 20
                ShowsLabel = True
            End If
            ' Style 0 draws a one-pixel diagonal stub as a dot; positive styles are delegated to
            ' DrawMark.
            If MyD.MarkStyle = 0 Then
                Dim MyX, MyY As Integer

                MyX = Xc + 1
                MyY = Yc + 1
                g.DrawLine(DrawPen, Xc, Yc, MyX, MyY)
            End If

            If MyD.MarkStyle > 0 Then DrawMark(g, Xc, Yc, MyD)
            ' Both flags give "(x,y)". One flag gives that value alone, rounded to 2 decimals.
            ' With neither flag no text is drawn and ValueString stays unset, which is fine
            ' because ShowsLabel is then False.
            If MyD.ShowXvalues = True And MyD.ShowYvalues = True Then
                ValueString = "(" & Round(Xval, 2) & "," & Round(Yval, 2) & ")"
                g.DrawString(ValueString, MyFont, MyBrush, Xc - 20, Yc - 15)

            Else
                If MyD.ShowXvalues = False And MyD.ShowYvalues = True Then
                    ValueString = Round(Yval, 2)
                    g.DrawString(ValueString, MyFont, MyBrush, Xc - 20, Yc - 15)
                Else
                    If MyD.ShowXvalues = True And MyD.ShowYvalues = False Then
                        ValueString = Round(Xval, 2).ToString
                        g.DrawString(ValueString, MyFont, MyBrush, Xc - 20, Yc - 15)
                    End If
                End If
            End If
            DP.Handle.X = Xc
            DP.Handle.Y = Yc

            ReDim DP.X(3)
            ReDim DP.Y(3)
            ' The diamond's half-diagonal is half the mark size plus 1, with a minimum of 2.
            ' Example: MarkSize 6 gives 4, so the vertices are top (31,27), right (35,31), bottom
            ' (31,35) and left (27,31).
            ValueStep = Max(MyD.MarkSize / 2 + 1, 2) 'This is the expansion of the surrounding box about the markSymbol


            DP.X(0) = Xc
            DP.X(1) = Xc + ValueStep
            DP.X(2) = Xc
            DP.X(3) = Xc - ValueStep

            DP.Y(0) = Yc - ValueStep
            DP.Y(1) = Yc
            DP.Y(2) = Yc + ValueStep
            DP.Y(3) = Yc

            ' The five added points return to the top vertex, run left to the label's left edge,
            ' rise to the label top, run across by the measured text width and drop back to
            ' top-vertex height. Example: a text width of 40 adds (31,27), (11,27), (11,16),
            ' (51,16), (51,27).
            If ShowsLabel Then

                ReDim Preserve DP.X(8)
                ReDim Preserve DP.Y(8)
                DP.X(4) = DP.X(0)
                DP.Y(4) = DP.Y(0)

                DP.X(5) = Xc - 20
                DP.Y(5) = DP.Y(4)

                Dim SZ As SizeF = g.MeasureString(ValueString, MyFont)

                DP.X(6) = DP.X(5)
                DP.Y(6) = Yc - 15

                DP.X(7) = DP.X(6) + SZ.ToPointF.X
                DP.Y(7) = DP.Y(6)

                DP.X(8) = DP.X(7)
                DP.Y(8) = DP.Y(4)

            End If

            ' Converts the local polygon into drawing coordinates using the caller's start pixels.
            ' Any exception before this point skips the call, and the Catch swallows it.
            Generate_DetectionPathDrawCoordinates(DP, MyG, StartPixelX, StartPixelY)
        Catch ex As Exception

        End Try
        ' Placed after the Try block so the font and brush are released even when drawing failed.
        MyFont.Dispose()
        MyBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Draws one segment between two data values, scaled from a 5-pixel local margin, and builds a
    ''' thin clickable band around it.
    ''' </summary>
    Public Sub Draw_LineSprite(ByRef g As Graphics, ByRef MyD As DataSeriesSettings, ByRef MyG As GraphSetting, _
                               ByRef Xval1 As Double, ByRef Yval1 As Double, ByRef Xval2 As Double, ByRef Yval2 As Double, _
                               ByRef StartPixelX As Integer, ByRef StartPixelY As Integer, ByRef DP As DetectionPath)

        'Handles the drawing of the various markers including point sprites

        Dim X1, Y1, X2, Y2 As Integer
        Dim DrawPen As Pen
        Dim scaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim SignX, SignY As Integer
        Dim Hstart, Vstart As Double
        Dim ValueString As String
        Dim MyFont As New Font("Microsoft Sans Serif", 8, FontStyle.Regular)
        Dim MyBrush As New SolidBrush(Color.Black)
        Dim log10Xmin As Double
        If MyG.Xmin >= 10 Then log10Xmin = Log(MyG.Xmin, 10)
        Dim MyXoffset As Integer = 5
        Dim MyYoffset As Integer = 5
        ' Antialiasing is set on the caller's Graphics and stays in effect after this routine
        ' returns.
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        Try


            If MyG.ReverseX = False Then
                SignX = +1
                Hstart = MyG.Xmin
            Else
                SignX = -1
                Hstart = MyG.Xmax
            End If

            If MyG.ReverseY = False Then
                SignY = +1
                Vstart = MyG.Ymin
            Else
                SignY = -1
                Vstart = MyG.Ymax
            End If


            DrawPen = MyD.MyPen

            X1 = MyXoffset
            If MyG.LogScaleX Then X1 = MyXoffset
            Y1 = MyYoffset


            ' The end point is the start margin plus the scaled difference; on a log X scale the
            ' difference of log10 values is used. Example: Xval1=10, Xval2=100, scaleX=50 on a log
            ' scale gives X2=55.
            X2 = MyXoffset + (Xval2 - Xval1) * SignX * scaleX
            If MyG.LogScaleX Then X2 = MyXoffset + (Log(Xval2, 10) - Log(Xval1, 10)) * SignX * scaleX
            Y2 = MyYoffset + (Yval2 - Yval1) * SignY * ScaleY

            DP.ActualX = Xval1
            DP.ActualY = Yval1

            ' A negative end is shifted, with the start, right by its magnitude so both are
            ' non-negative. Example: X2=-25 gives X1=30 and X2=0. For Y an extra 5 pixels is
            ' added, so Y2=-15 gives Y1=25 and Y2=5.
            If X2 < X1 Then
                X1 = X1 + Abs(X2)
                X2 = X2 + Abs(X2)
            End If

            If Y2 < Y1 Then
                Y1 = Y1 + (Abs(Y2) + 5)
                Y2 = Y2 + (Abs(Y2) + 5)
            End If
            DP.Handle.X = X1
            DP.Handle.Y = Y1

            g.DrawLine(DrawPen, X1, Y1, X2, Y2)

            'Now drawing the detection path.
            Dim X(3) As Double
            Dim Y(3) As Double

            X(0) = X1
            X(1) = X2
            X(2) = X2
            X(3) = X1

            Y(0) = Y1 + 1
            Y(1) = Y2 + 1
            Y(2) = Y2 - 1
            Y(3) = Y1 - 1
            ' Because the ReDim sits inside this Try, a failing offset leaves DP.X and DP.Y
            ' holding whatever they contained before.
            Try
                Mod_Math.Offset_Path(X, Y, X, Y, 1, True)

                ReDim DP.X(3)
                ReDim DP.Y(3)
                For I As Integer = 0 To 3
                    DP.X(I) = X(I)
                    DP.Y(I) = Y(I)
                Next

            Catch ex As Exception

            End Try


            Generate_DetectionPathDrawCoordinates(DP, MyG, StartPixelX, StartPixelY)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws a boring as a vertical column of soil-coloured layer bars, with the boring name above
    ''' and, when Show_Soil_CF is set, a parameter line under each layer name. It also builds an
    ''' 8-point outline around the bar and the name.
    ''' </summary>
    Public Sub DrawBoringSection_Sprite(ByRef g As Graphics, ByVal MyB As Boring, ByVal MyG As GraphSetting, ByVal MyN As Integer, _
                                        ByRef DS As DesignSection, ByRef StartPixelX As Integer, ByRef StartPixelY As Integer, _
                                        ByRef DP As DetectionPath)


        Dim Pen As New Pen(Color.Black)
        Pen.Width = 1

        Dim SL, ST, HH, swH, swW, X1, X2 As Integer
        Dim MyFont As New Font("Microsoft Sans Serif", 8, FontStyle.Regular)
        Dim MyFont2 As New Font("Microsoft Sans Serif", 7, FontStyle.Regular)
        Dim MyBrush As New SolidBrush(Color.Black)
        Dim MyBrush2 As New SolidBrush(Color.Black)
        Dim MyString As String
        Dim ColorOffset, Extra As Integer
        Dim scaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim LastLay As Integer = MyB.Nlayers
        Dim I As Integer
        Dim HtOffset As Integer = 10
        Dim BarW As Integer = 10
        Dim ValueString As String
        Dim SZ As SizeF
        Dim W As Integer = 20
        ' Pixels are measured down from the higher of the boring top Z and the first layer
        ' elevation, below a 20-pixel margin. Example: Z=10, EL(1)=9, ScaleY=5 gives ST=25.
        Dim MyRef As Double = Max(MyB.Z, MyB.EL(1))
        ST = W + (MyRef - MyB.EL(1)) * ScaleY
        ' ST2 is the pixel of the chart bottom Ymin and serves as the bottom of the last layer.
        ' With MyRef=10 and Ymin=0 it is 70.
        Dim ST2 As Integer = Abs(MyRef - MyG.Ymin) * ScaleY + W


        Dim MyTxt() As String
        ' Indexed like the layers, from 1 to Nlayers; element 0 is unused.
        ReDim MyTxt(LastLay)
        SZ = g.MeasureString(MyB.Name, MyFont)

        Dim TOP_Width As Integer
        TOP_Width = CInt(SZ.ToPointF.X)
        ' TOP_Width ends as the widest of the boring name and every layer's parameter text, and it
        ' sets how far left of the bar the outline reaches.
        If Show_Soil_CF Then
            For I = 1 To LastLay
                Dim R As Double = Round(MODsoils.Soils(MyB.Layers(I)).c, 0)
                Dim FR As Double = Round(MODsoils.Soils(MyB.Layers(I)).FR, 2)
                Dim r2 As String = "c= "
                If MODsoils.Soils(MyB.Layers(I)).IsClay = True Then
                    ' Clay parameters by stage: 0 uses c' and the friction angle, 1 uses Su with
                    ' friction 0, and 2 uses Su with friction 0 only for undrained soils and c'
                    ' with the friction angle for the others.
                    Select Case DS.Stages(MyN).UndrainedAnalysis
                        Case 0
                            r2 = "c'= "
                            R = MODsoils.Soils(MyB.Layers(I)).c
                            FR = MODsoils.Soils(MyB.Layers(I)).FR
                        Case 1
                            r2 = "Su="
                            R = MODsoils.Soils(MyB.Layers(I)).Su
                            FR = 0.0
                        Case 2
                            r2 = "c'= "
                            If MODsoils.Soils(MyB.Layers(I)).IsUndrained = True Then
                                r2 = "Su"
                                R = MODsoils.Soils(MyB.Layers(I)).Su
                                FR = 0.0
                            End If
                    End Select

                End If

                ' Unit weight to 3 decimals, then the strength label and value rounded to whole
                ' numbers. The friction angle is printed as already rounded or set above.
                MyTxt(I) = "gt= " & Round(MODsoils.Soils(MyB.Layers(I)).gt, 3) & " " & DS.ProjectInfo.UnitDS & ", " & r2 & Round(R, 0) & " " & DS.ProjectInfo.UnitC
                MyTxt(I) = MyTxt(I) & ", Fr= " & FR & " deg"
                SZ = g.MeasureString(MyTxt(I), MyFont)
                TOP_Width = Max(TOP_Width, SZ.ToPointF.X)

            Next
        End If

        ' SL starts at 0, so the bar's left edge sits half the widest text to the right, leaving
        ' room for text centred on the bar.
        SL = SL + TOP_Width / 2
        MyString = MyB.Name


        SZ = g.MeasureString(MyB.Name, MyFont)
        ' HH is the pixel of the boring top Z; the name is centred on the bar 15 pixels above it.
        HH = W + (MyRef - MyB.Z) * ScaleY
        g.DrawString(MyString, MyFont, MyBrush2, SL + BarW / 2 - 0.5 * SZ.ToPointF.X, CInt(HH - 15))
        DP.ActualX = MyB.X
        DP.ActualY = MyB.EL(1)

        ' Points 0-3 trace the bar: left side down, bottom, right side up. Points 4-7 run out to
        ' the right text edge, up to the name line, across to the left text edge and back down to
        ' the bar top.
        ReDim DP.X(7)
        ReDim DP.Y(7)

        DP.X(0) = SL
        DP.X(1) = DP.X(0)
        DP.X(2) = SL + BarW
        DP.X(3) = DP.X(2)
        DP.X(6) = CInt(DP.X(0) - TOP_Width / 2)
        DP.X(4) = CInt(DP.X(0) + TOP_Width / 2 + BarW)
        DP.X(5) = DP.X(4)
        DP.X(7) = DP.X(6)

        DP.Y(0) = ST
        DP.Y(7) = DP.Y(0)
        DP.Y(6) = HH - 15
        DP.Y(5) = DP.Y(6)
        DP.Y(4) = DP.Y(0)
        DP.Y(3) = DP.Y(0)
        DP.Handle.X = SL + BarW / 2
        DP.Handle.Y = ST

        ' DP.Y(1) and DP.Y(2) are rewritten each pass, so the outline's bottom ends as the last
        ' layer's bottom, whether or not that layer is drawn.
        For I = 1 To LastLay

            ST = W + (MyRef - MyB.EL(I)) * ScaleY
            MyBrush.Color = MODsoils.Soils(MyB.Layers(I)).Color
            If (I < LastLay) Then
                ' Layer height comes from the elevation difference and is clipped at Ymin when the
                ' layer crosses it. Example: EL(I)=2, EL(I+1)=-3, Ymin=0, ScaleY=5 gives 10
                ' instead of 25.
                swH = CInt(Max(0, (MyB.EL(I) - MyB.EL(I + 1)) * ScaleY))
                If MyB.EL(I) > MyG.Ymin And MyB.EL(I + 1) < MyG.Ymin Then
                    swH = CInt(Max(0, (MyB.EL(I) - MyG.Ymin) * ScaleY))
                End If
            Else
                ' The last layer reaches the chart bottom ST2, or gets zero height if its top is
                ' already below it.
                swH = Max(0, ST2 - ST)
            End If

            DP.Y(1) = ST + swH
            DP.Y(2) = DP.Y(1)
            ' Layers whose top lies below Ymin are skipped in drawing but still shape the outline.
            If MyB.EL(I) >= MyG.Ymin Then


                g.FillRectangle(MyBrush, SL, ST, BarW, swH)
                g.DrawRectangle(Pen, SL, ST, BarW, swH)

                MyString = MyB.LayerName(I)
                SZ = g.MeasureString(MyString, MyFont)
                ' The layer name is centred in the bar at mid-height, with the parameter text
                ' HtOffset (10) pixels lower.
                g.DrawString(MyString, MyFont, MyBrush2, SL + BarW / 2 - 0.5 * SZ.ToPointF.X, ST + swH / 2 - 4)
                If Show_Soil_CF Then
                    SZ = g.MeasureString(MyTxt(I), MyFont)
                    g.DrawString(MyTxt(I), MyFont, MyBrush2, SL + BarW / 2 - 0.5 * SZ.ToPointF.X, ST + HtOffset + swH / 2 - 4)
                    Try
                    Catch ex As Exception

                    End Try
                End If
            End If
        Next

        Generate_DetectionPathDrawCoordinates(DP, MyG, StartPixelX, StartPixelY)
        Pen.Dispose()
        MyFont.Dispose()
        MyFont2.Dispose()
        MyBrush.Dispose()
        MyBrush2.Dispose()

    End Sub

    ''' <summary>
    ''' Draws the stage water level as a horizontal line at local height H (20), with a water mark
    ''' at its midpoint. The left side runs from the chart or custom left limit to the wall; the
    ''' right side runs from the wall's right face toward Xmax.
    ''' </summary>
    Public Sub DrawGroundWaterTable_SPRITE(ByRef g As Graphics, ByVal MyWT As GroundWater, ByVal MyST As Stage, ByVal MyStage As Integer, _
                                           ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByRef myWL As Wall, _
                                           ByRef UseCustomXLIMs As Boolean, ByRef XcL1 As Double, ByRef XcR1 As Double, _
                                           ByRef StartPixelX As Integer, ByRef StartPixelY As Integer, _
                                           ByRef DP As DetectionPath, ByRef DrawRightSide As Boolean)
        'The Water Table Drawing routine
        'sketch 

        '        W2     c
        '     __________ 
        '    /   /\   /  \   
        '   /   / w\ /    \ 
        '  /   /_  __\__   \
        '              a  b
        '  0          
        Dim I As Integer
        Dim Wmax As Integer = 8
        Dim HZ As Integer = 20
        Dim gap As Integer = 8
        Dim Lpen As New Pen(Color.DimGray)
        Dim LBrush As New SolidBrush(Color.LightBlue)
        Dim scaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim SignX, SignY As Integer
        Dim Hstart, Vstart As Double
        Dim Top As Integer = 0
        Dim Bottom As Integer
        Dim W1, W2, H As Integer
        Dim Xc As Integer
        Dim X1, X2, Y1, Y2 As Integer
        Dim Offset As Integer = 30
        SignX = 1
        Hstart = MyG.Xmin
        SignY = -1
        Vstart = MyG.Ymax
        Lpen.Width = 1
        Lpen.Color = Color.Blue
        H = 20
        'first Point
        ReDim DP.X(10)
        ReDim DP.Y(10)
        If Not DrawRightSide Then
            X1 = 0
            ' Xc holds its default 0 here, so X2 is the scaled distance from Xmin to the wall.
            ' Example: wall X=5, Xmin=-10, scaleX=4 gives 60.
            X2 = Xc + (myWL.X - MyG.Xmin) * SignX * scaleX
            DP.ActualX = MyG.Xmin


            If UseCustomXLIMs Then
                X1 = 0
                X2 = Xc + (myWL.X - XcL1) * SignX * scaleX
                DP.ActualX = XcL1
            End If


            Y1 = H
            Y2 = Y1
            DP.ActualY = MyWT.Z(MyStage)

            ' A level above the project Top or below its Bottom draws nothing and leaves the
            ' outline slots unset. On this side the Handle is still set, whereas the right side
            ' sets it only when drawing.
            If MyWT.Z(MyStage) > MyI.Top Or MyWT.Z(MyStage) < MyI.Bottom Then
            Else
                g.DrawLine(Lpen, X1, Y1, X2, Y2)
                DrawWaterMark_WithDetectionPath(g, (X1 + X2) / 2, (Y1 + Y2) / 2, DP)
                DP.X(0) = X1
                DP.Y(0) = Y1 - 1

                DP.Y(5) = Y1 - 1
                DP.X(5) = X2
                DP.X(6) = X2
                DP.Y(6) = Y1 + 1
                DP.X(10) = X1
                DP.Y(10) = Y1 + 1
            End If

            DP.Handle.X = X1
            DP.Handle.Y = Y1

        Else
            X1 = 0
            Y1 = H

            ' The right side uses the wall's right face, X+W, and the excavation-side level Zexc.
            ' With custom limits only the start X1 moves, to the scaled distance from that face to
            ' XcR1.
            X2 = Xc + (MyG.Xmax - myWL.X - myWL.W) * SignX * scaleX
            DP.ActualX = myWL.X + myWL.W

            If UseCustomXLIMs Then
                X1 = Xc + (XcR1 - myWL.X - myWL.W) * SignX * scaleX
                DP.ActualX = XcR1
            End If


            Y2 = Y1
            DP.ActualY = MyWT.Zexc(MyStage)
            If MyWT.Zexc(MyStage) > MyI.Top Or MyWT.Zexc(MyStage) < MyI.Bottom Then
            Else
                g.DrawLine(Lpen, X1, Y1, X2, Y2)
                DrawWaterMark_WithDetectionPath(g, (X1 + X2) / 2, (Y1 + Y2) / 2, DP)
                DP.X(0) = X1
                DP.Y(0) = Y1 - 1

                DP.Y(5) = Y1 - 1
                DP.X(5) = X2
                DP.X(6) = X2
                DP.Y(6) = Y1 + 1
                DP.X(10) = X1
                DP.Y(10) = Y1 + 1


                DP.Handle.X = X1
                DP.Handle.Y = Y1

            End If

        End If
        Generate_DetectionPathDrawCoordinates(DP, MyG, StartPixelX, StartPixelY)
        Lpen.Dispose()
        LBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the water symbol centred on (MyX, MyY): a filled inverted triangle with its apex 4
    ''' pixels above the point and its base 14 above, plus three shortening lines below.
    ''' </summary>
    Public Sub DrawWaterMark_WithDetectionPath(ByRef g As Graphics, ByVal MyX As Integer, ByVal MyY As Integer, ByRef DP As DetectionPath)


        Dim Lpen As New Pen(Color.Blue)
        Dim LBrush As New SolidBrush(Color.LightBlue)

        Dim W As Integer = 4
        Dim MyGRP As New Drawing2D.GraphicsPath
        Dim Wmax As Integer = 20
        Dim X1, Y1, X2, Y2, MyY_offset As Integer
        X1 = CInt(MyX - Wmax / 2)
        X2 = CInt(MyX + Wmax / 2)
        Y1 = CInt(MyY - Wmax / 2 - W)
        Y2 = Y1
        MyY_offset = MyY - W

        MyGRP.Reset()
        MyGRP.AddLine(MyX, MyY_offset, X1, Y1)
        MyGRP.AddLine(X1, Y1, X2, Y1)

        MyGRP.AddLine(MyX, MyY_offset, X1, Y1)
        g.FillPath(LBrush, MyGRP)
        g.DrawPath(Lpen, MyGRP)

        ' Points 1-4 wrap the triangle. Example: MyX=50, MyY=20 gives (49,19), (40,6), (60,6),
        ' (51,19).
        DP.X(1) = MyX - 1
        DP.X(2) = X1
        DP.X(3) = X2
        DP.X(4) = MyX + 1

        DP.Y(1) = MyY - 1
        DP.Y(2) = Y1
        DP.Y(3) = Y1
        DP.Y(4) = MyY - 1


        ' Lines lie at MyY+4, +7 and +10, each 3 pixels shorter per side than the one above. After
        ' the loop Y1 is MyY+10, which sets the depth of point 8.
        Dim I As Integer
        For I = 0 To 2
            Y1 = MyY + W + 3 * I
            X1 = CInt(MyX - Wmax / 2 + 3 * I)
            X2 = CInt(MyX + Wmax / 2 - 3 * I)
            g.DrawLine(Lpen, X1, Y1, X2, Y1)
        Next

        ' Points 7-9 form a V under the lines. For MyX=50, MyY=20 they are (64,21), (50,33),
        ' (36,21), joining the caller's band points 6 and 10.
        DP.X(7) = DP.X(3) + W
        DP.X(8) = MyX
        DP.X(9) = DP.X(2) - W
        DP.Y(7) = MyY + 1
        DP.Y(8) = Y1 + 3
        DP.Y(9) = MyY + 1
        Lpen.Dispose()
        LBrush.Dispose()
        MyGRP.Dispose()

    End Sub

    ''' <summary>
    ''' Draws a footing in section as a narrow stub above a base slab, with optional name and load
    ''' text. It is outlined dashed grey when inactive in stage MyN, and filled, solid black with
    ''' red text when active.
    ''' </summary>
    Public Sub Draw_FootingSprite(ByRef g As Graphics, ByRef SCLx As Double, ByRef SCLy As Double, _
                                  ByRef F As Footing, ByRef MyG As GraphSetting, ByVal MyN As Integer, _
                                  ByRef MyI As ProjectInformation, ByRef DRAW_NAME As Boolean, _
                                  ByRef DRAW_LOAD As Boolean, ByRef StartPixelX As Integer, ByRef StartPixelY As Integer, _
                                  ByRef DP As DetectionPath)


        Dim Pen As New Pen(Color.Black)
        Pen.Width = 1

        Dim SL, ST, HH, swH, swW As Integer
        Dim MyFont As New Font("Arial", 8, FontStyle.Regular)
        Dim MyBrush As New SolidBrush(Color.Black)
        Dim MyBrush2 As New SolidBrush(Color.Black)
        Dim Extra, Voffset As Integer


        Dim MyString, MyZstring, MyStr As String
        Dim F_top As Integer = 20 'Top Of Drawn Footing
        Dim F_Voffset As Integer = 25 'VerticalOffset
        Dim TxtW As Integer = 0 'Width of the label text

        ' TxtW ends as the wider of the name and load texts and is used to centre the sprite and
        ' size the text part of the outline.
        If DRAW_NAME Then
            Try
                MyZstring = F.Name & "(3D)"
                TxtW = g.MeasureString(MyZstring, MyFont).ToSize.Width
            Catch ex As Exception
            End Try
        End If

        If DRAW_LOAD Then
            Try
                MyStr = Round(F.P(MyN), 2)
                MyStr = MyStr & " " & MyI.UnitF
                TxtW = CInt(Max(TxtW, g.MeasureString(MyStr, MyFont).ToSize.Width))
            Catch ex As Exception
            End Try

        End If

        ' Plan width projected onto the section, with THETA in degrees. Example: Bx=2, By=1 gives
        ' 2 at THETA 0 and 1 at THETA 90.
        Dim F_Width As Double = Abs(F.Bx * Cos(F.THETA * PI / 180.0) + F.By * Sin(F.THETA * PI / 180.0))

        Extra = 4
        ' The stub width is 20% of the footing width in pixels, never less than 4.
        Extra = CInt(Max(Extra, 0.2 * F_Width * SCLx))
        ' Horizontal centre: a 20-pixel margin plus half of the wider of the text and the footing.
        ' Example: F_Width=2, SCLx=30, TxtW=40 gives 50.
        Dim Footer_MidPoint As Integer = CInt(F_top + Max(TxtW * 0.5, 0.5 * F_Width * SCLx))

        Dim F_Left As Integer = CInt(Footer_MidPoint - Extra / 2)
        Dim F_upper As Integer = F_Voffset
        ' The stub spans from 25 pixels down to F_Bottom; the slab sits below it from F_Bottom to
        ' F_Botton, at least 5 pixels tall.
        Dim PilehH As Integer = F.L * SCLy

        Dim F_Bottom As Integer = F_Voffset + PilehH
        Dim F_center As Integer = CInt(Footer_MidPoint - 0.5 * F_Width * SCLx)


        swW = CInt(F_Width * SCLx)
        swW = Max(swW, 5)
        swH = CInt(Max(F.T * SCLy, 5.0)) 'min height of 5 
        Dim F_Botton As Integer = F_Bottom + swH
        Dim F_right As Integer = CInt(Footer_MidPoint + 0.5 * F_Width * SCLx)
        Dim fColor As Color
        fColor = Color.LightGray
        Dim lColor As Color
        MyBrush.Color = fColor
        Pen.DashStyle = Drawing2D.DashStyle.Dash
        Pen.Color = Color.Gray
        MyBrush2.Color = Color.LightGray


        ' A closed rectangle for the slab, from F_center to F_right.
        Dim GRP As New Drawing2D.GraphicsPath
        GRP.AddLine(F_center, F_Bottom, F_right, F_Bottom)
        GRP.AddLine(F_right, F_Bottom, F_right, F_Botton)
        GRP.AddLine(F_right, F_Botton, F_center, F_Botton)
        GRP.CloseFigure()
        If F.IsActive(MyN) Then
            g.FillPath(MyBrush, GRP)
            g.FillRectangle(MyBrush, F_Left, F_upper, Extra, PilehH)
            Pen.DashStyle = Drawing2D.DashStyle.Solid
            Pen.Color = Color.Black
            MyBrush2.Color = Color.Red
        End If

        g.DrawPath(Pen, GRP)
        g.DrawRectangle(Pen, F_Left, F_upper, Extra, PilehH)

        Dim H_offset As Integer = 0
        ' Load text sits 12 pixels above the stub top and the name 22 pixels above. H_offset ends
        ' at the top of the highest text drawn.
        If DRAW_LOAD Then
            Dim SZ As SizeF = g.MeasureString(MyStr, MyFont)
            g.DrawString(MyStr, MyFont, MyBrush2, Footer_MidPoint - SZ.Width * 0.5, CInt(F_Voffset - 12))
            H_offset = F_Voffset - 12
        End If

        If DRAW_NAME Then
            Dim SZ As SizeF = g.MeasureString(MyZstring, MyFont)
            g.DrawString(MyZstring, MyFont, MyBrush2, Footer_MidPoint - SZ.Width * 0.5, CInt(F_Voffset - 22))
            H_offset = F_Voffset - 22
        End If
        DP.ActualX = F.x
        DP.ActualY = F.z(MyN)
        DP.Handle.X = Footer_MidPoint
        DP.Handle.Y = F_Botton
        ' The 8 points trace a T: down the stub's left side, out along the slab top, down, across
        ' the slab bottom, up, back to the stub's right side and up to its top.
        ReDim DP.X(7)
        ReDim DP.Y(7)

        DP.X(0) = F_Left
        DP.X(1) = F_Left
        DP.X(2) = F_center
        DP.X(3) = F_center
        DP.X(4) = F_right
        DP.X(5) = F_right
        DP.X(6) = F_Left + Extra
        DP.X(7) = DP.X(6)
        DP.Y(0) = F_upper
        DP.Y(1) = F_Bottom
        DP.Y(2) = F_Bottom
        DP.Y(3) = F_Botton
        DP.Y(4) = F_Botton
        DP.Y(5) = F_Bottom
        DP.Y(6) = F_Bottom
        DP.Y(7) = F_upper
        ' Points 8-11 add a box from the stub top up to H_offset across the text width, with 5
        ' extra pixels on the left.
        If DRAW_LOAD Or DRAW_NAME Then

            ReDim Preserve DP.X(11)
            ReDim Preserve DP.Y(11)


            DP.X(8) = CInt(Footer_MidPoint + 0.5 * TxtW)
            DP.X(9) = DP.X(8)
            DP.X(10) = CInt(Footer_MidPoint - 0.5 * TxtW - 5)
            DP.X(11) = DP.X(10)

            DP.Y(8) = DP.Y(7)
            DP.Y(9) = H_offset
            DP.Y(10) = DP.Y(9)
            DP.Y(11) = DP.Y(8)
        End If
        Generate_DetectionPathDrawCoordinates(DP, MyG, StartPixelX, StartPixelY)
        Pen.Dispose()
        MyFont.Dispose()
        MyBrush.Dispose()
        MyBrush2.Dispose()
        GRP.Dispose()
    End Sub



End Module
