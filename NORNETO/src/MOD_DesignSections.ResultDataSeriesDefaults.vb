' Resets the display settings for the result diagrams of the design sections. First, every entry
' of DesignSections gets its left and right stack diagram types set to the stacked-left and
' stacked-right styles. Then the series-settings array is re-created at the size of MyDR, and a
' fixed set of slots is filled with a title, colours, transparency, fill, arrows and a drawing
' shape. A few slots copy their FillSeries flag from slots filled earlier, so the order of the
' blocks matters. Last, the language routine runs over the whole array with LangNumber.
Imports DEEPEX
Imports NORNETO.ModGEO

Partial Module MOD_DesignSections


    ''' <summary>
    ''' MyDS is ByRef because ReDim below replaces the caller's array with a new one. MyDR is read
    ''' only for its upper bound. ResultTransparency is used as the alpha byte of every fill colour
    ''' and is never changed here.
    ''' </summary>
    Public Function ResetResultDataSeriesSettings(ByRef MyDS() As MODgraphs.DataSeriesSettings, ByRef MyDR() As Boolean, ByRef ResultTransparency As Integer)
        Dim i, UB As Integer

        ' This block has its own empty Catch. If DesignSections is Nothing or an entry can't be
        ' set, the stack types are left partly or wholly unset, but the series settings below are
        ' still rebuilt.
        Try

            ' Forces both sides of each section back to the default stacked styles. Any
            ' per-section choice of another stack type is lost on every reset.
            For i = 0 To DesignSections.GetUpperBound(0)
                DesignSections(i).StackDiagramsTypeL = MODgraphs.DSstackTypes.STACKED_LEFT
                DesignSections(i).StackDiagramsTypeR = MODgraphs.DSstackTypes.STACKED_RIGHT
            Next

        Catch ex As Exception

        End Try

        Try
            ' If MyDR is Nothing, this throws before the ReDim. The catch at the end then leaves
            ' the caller's MyDS untouched.
            UB = MyDR.GetUpperBound(0)
            ' ReDim without Preserve throws away all earlier settings. Each slot starts as a fresh
            ' element, and slots not filled below (5, 11 to 22 and 25) stay that way. Every index
            ' used below, up to 36, must fit. If MyDR's upper bound is 30, for example, slots 0 to
            ' 30 are filled, then the assignment to slot 31 throws. The empty catch hides this,
            ' and slots 31 to 36 stay fresh.
            ReDim MyDS(UB)

            ' Each block follows the same order. DefaultSingleDataSeriesSettings runs first, and
            ' the lines after it override single properties. Moving any line above that call would
            ' let the defaults overwrite it.
            i = 0
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Effective hor. soil pressures"
            MyDS(i).ShortTitle = "Soil sh'"
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.Red
            MyDS(i).MyPen.Color = Color.Red
            ' A new SolidBrush is created for each slot, so no brush object is shared between
            ' series.
            MyDS(i).MyFillBrush = New SolidBrush(Color.Yellow)
            ' Keeps the brush's red, green and blue and puts ResultTransparency in as alpha. With
            ' 128 and yellow (255, 255, 0), the fill becomes (128, 255, 255, 0), which is half
            ' transparent. Color.FromArgb throws ArgumentException for an alpha outside 0 to 255.
            ' That exception would end the whole block here at slot 0, before any later slot is
            ' set.
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).FillSeries = True
            ' Arrows pointing inward are used for the horizontal soil pressure, net wall pressure,
            ' water, surcharge and seismic series. Among the slots set here, only the displacement
            ' series at slot 10 sets ArrowsPointOut to True.
            MyDS(i).ShowArrows = True
            MyDS(i).ArrowsPointOut = False
            MyDS(i).CustomType = MODgraphs.DScustomType.FIVE_POINTS_AREA

            ' The vertical soil pressure series in slots 1 and 2 are filled areas with no arrows
            ' of their own. They rely on whatever DefaultSingleDataSeriesSettings sets for
            ' ShowArrows.
            i = 1
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Total vertical soil pressures"
            MyDS(i).ShortTitle = "Soil svt"
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.Brown
            MyDS(i).MyPen.Color = Color.Brown
            MyDS(i).MyFillBrush = New SolidBrush(Color.Brown)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = MODgraphs.DScustomType.FIVE_POINTS_AREA

            i = 2
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Effective vertical soil pressures"
            MyDS(i).ShortTitle = "Soil sv'"
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.Olive
            MyDS(i).MyPen.Color = Color.Olive
            MyDS(i).MyFillBrush = New SolidBrush(Color.Olive)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = MODgraphs.DScustomType.FIVE_POINTS_AREA

            ' The outline, text and fill colours differ here: orange text, magenta pen and a
            ' medium violet red fill.
            i = 3
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Net total wall pressures (factored)"
            MyDS(i).ShortTitle = "net hor. WL"
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.Orange
            MyDS(i).MyPen.Color = Color.Magenta
            MyDS(i).MyFillBrush = New SolidBrush(Color.MediumVioletRed)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).FillSeries = True
            MyDS(i).ShowArrows = True
            MyDS(i).ArrowsPointOut = False
            MyDS(i).CustomType = MODgraphs.DScustomType.FIVE_POINTS_AREA

            ' Slot 4 holds the net water series and slot 6 holds the plain water series. Slot 5 is
            ' never filled.
            i = 4
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Net Factored Water Pressures"
            MyDS(i).ShortTitle = "water uNet"
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.LightBlue
            MyDS(i).MyPen.Color = Color.DarkBlue
            MyDS(i).MyFillBrush = New SolidBrush(Color.LightSeaGreen)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = True
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = MODgraphs.DScustomType.FIVE_POINTS_AREA

            ' This has the same arrow and fill setup as slot 4, but with a lighter fill and a blue
            ' pen, so the two water series can be told apart when both are shown.
            i = 6
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Water Pressures"
            MyDS(i).ShortTitle = "water u"
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.LightBlue
            MyDS(i).MyPen.Color = Color.Blue
            MyDS(i).MyFillBrush = New SolidBrush(Color.LightBlue)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = True
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = MODgraphs.DScustomType.FIVE_POINTS_AREA

            i = 7
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Surcharge"
            MyDS(i).ShortTitle = "sur. q"
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.OrangeRed
            MyDS(i).MyPen.Color = Color.OrangeRed
            MyDS(i).MyFillBrush = New SolidBrush(Color.Orange)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = True
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = MODgraphs.DScustomType.FIVE_POINTS_AREA

            i = 8
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Wall Bending"
            MyDS(i).ShortTitle = "Moment"
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.Black
            MyDS(i).MyPen.Color = Color.Black
            MyDS(i).MyFillBrush = New SolidBrush(Color.LightGreen)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = MODgraphs.DScustomType.FIVE_POINTS_AREA

            ' Slot 9 never sets MyPen.Color. Its outline keeps whatever
            ' DefaultSingleDataSeriesSettings gave the pen, while the text is dark blue and the
            ' fill is dark cyan.
            i = 9
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Wall Shear"
            MyDS(i).ShortTitle = "Shear"
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.DarkBlue
            MyDS(i).MyFillBrush = New SolidBrush(Color.DarkCyan)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = MODgraphs.DScustomType.FIVE_POINTS_AREA

            ' Arrows point outward here, unlike the pressure series above.
            i = 10
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Wall Displacement"
            MyDS(i).ShortTitle = "Wall Dx"
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.LightGray
            MyDS(i).MyPen.Color = Color.Gray
            MyDS(i).MyFillBrush = New SolidBrush(Color.LightGray)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = True
            MyDS(i).ArrowsPointOut = True
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = MODgraphs.DScustomType.FIVE_POINTS_AREA

            ' The jump from 10 to 23 leaves slots 11 to 22 unfilled. Their contents after a reset
            ' are only what ReDim gives a new element.
            i = 23
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Seismic pressures"
            MyDS(i).ShortTitle = "EQ."
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.Orange
            MyDS(i).MyPen.Color = Color.OrangeRed
            MyDS(i).MyFillBrush = New SolidBrush(Color.Silver)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = True
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = MODgraphs.DScustomType.FIVE_POINTS_AREA

            ' Drawn as a plain unfilled line with no arrows. The fill brush is still built with
            ' the transparency, but FillSeries is False, so it is only kept in the settings.
            i = 24
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Surface Settlement"
            MyDS(i).ShortTitle = "Settlement Dz"
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.LightGray
            MyDS(i).MyPen.Color = Color.Gray
            MyDS(i).MyFillBrush = New SolidBrush(Color.LightGray)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = False
            MyDS(i).CustomType = MODgraphs.DScustomType.SIMPLE_LINE

            ' The capacity series in slots 26 and 27 set ForeColor to Color.Empty and rely on the
            ' pen colour alone: red for moment and dark red for shear. Slot 25 is skipped.
            i = 26
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Moment capacity"
            MyDS(i).ShortTitle = "Wall Mcap"
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.Empty
            MyDS(i).MyPen.Color = Color.Red
            MyDS(i).MyFillBrush = New SolidBrush(Color.LightGray)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = False
            MyDS(i).CustomType = MODgraphs.DScustomType.SIMPLE_LINE

            i = 27
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Shear capacity"
            MyDS(i).ShortTitle = "Wall Vcap"
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.Empty
            MyDS(i).MyPen.Color = Color.DarkRed
            MyDS(i).MyFillBrush = New SolidBrush(Color.LightGray)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = False
            MyDS(i).CustomType = MODgraphs.DScustomType.SIMPLE_LINE


            ' FillSeries is copied from slot 8 instead of being given a fixed value. Slot 8 has to
            ' be filled earlier in this method, and it sets True, so this series is filled too.
            ' Changing slot 8's flag also changes slots 28, 31, 33 and 34.
            i = 28
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Axial wall force (+comp)"
            MyDS(i).ShortTitle = "Axial force (+comp.)"
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.Violet
            MyDS(i).MyPen.Color = Color.DarkViolet
            MyDS(i).MyFillBrush = New SolidBrush(Color.Violet)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = MyDS(8).FillSeries
            MyDS(i).CustomType = MODgraphs.DScustomType.SIMPLE_LINE

            ' Copies FillSeries from slot 0, which is True above. The series still uses
            ' SIMPLE_LINE as its shape.
            i = 29
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Hydraulic Gradient"
            MyDS(i).ShortTitle = "iHYD"
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.DarkBlue
            MyDS(i).MyPen.Color = Color.DarkBlue
            MyDS(i).MyFillBrush = New SolidBrush(Color.CornflowerBlue)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = MyDS(0).FillSeries
            MyDS(i).CustomType = MODgraphs.DScustomType.SIMPLE_LINE

            ' Copies FillSeries from the shear slot 9, as slot 32 does, so the combined and shear
            ' ratio series are filled or unfilled together.
            i = 30
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Combined wall check ratio"
            MyDS(i).ShortTitle = "Wall comb."
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.DarkBlue
            MyDS(i).MyPen.Color = Color.DarkBlue
            MyDS(i).MyFillBrush = New SolidBrush(Color.CornflowerBlue)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = MyDS(9).FillSeries
            MyDS(i).CustomType = MODgraphs.DScustomType.FIVE_POINTS_AREA


            ' Same colours as the bending series in slot 8: black pen and text with a light green
            ' fill. FillSeries is also taken from slot 8.
            i = 31
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Moment wall check ratio"
            MyDS(i).ShortTitle = "Moment RAT."
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.Black
            MyDS(i).MyPen.Color = Color.Black
            MyDS(i).MyFillBrush = New SolidBrush(Color.LightGreen)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = MyDS(8).FillSeries
            MyDS(i).CustomType = MODgraphs.DScustomType.FIVE_POINTS_AREA

            ' Same colours as the shear series in slot 9: dark cyan fill, with dark blue pen and
            ' text. FillSeries is taken from slot 9.
            i = 32
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Shear wall check ratio"
            MyDS(i).ShortTitle = "Shear RAT."
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.DarkBlue
            MyDS(i).MyPen.Color = Color.DarkBlue
            MyDS(i).MyFillBrush = New SolidBrush(Color.DarkCyan)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = MyDS(9).FillSeries
            MyDS(i).CustomType = MODgraphs.DScustomType.FIVE_POINTS_AREA

            ' Slots 33 and 34 differ only in title and colours: green for the ultimate series and
            ' orange for the design series. Both copy FillSeries from slot 8.
            i = 33
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Ultimate Cumulative Axial Geotech capacity (+comp)"
            MyDS(i).ShortTitle = "ULT axial CAP.geo (+comp.)"
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.LightGreen
            MyDS(i).MyPen.Color = Color.DarkGreen
            MyDS(i).MyFillBrush = New SolidBrush(Color.Violet)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = MyDS(8).FillSeries
            MyDS(i).CustomType = MODgraphs.DScustomType.SIMPLE_LINE

            i = 34
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Design Cumulative Axial Geotech capacity (+comp)"
            MyDS(i).ShortTitle = "DES axial CAP.geo (+comp.)"
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.Orange
            MyDS(i).MyPen.Color = Color.DarkOrange
            MyDS(i).MyFillBrush = New SolidBrush(Color.Violet)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = MyDS(8).FillSeries
            MyDS(i).CustomType = MODgraphs.DScustomType.SIMPLE_LINE

            ' The two safety-factor series are unfilled lines. Slot 35 is solid black, and slot 36
            ' is set apart below by a grey dashed pen.
            i = 35
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "FS panel 3D"
            MyDS(i).ShortTitle = "Factor of safety 3D"
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.Black
            MyDS(i).MyPen.Color = Color.Black
            MyDS(i).MyFillBrush = New SolidBrush(Color.Violet)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = False
            MyDS(i).CustomType = MODgraphs.DScustomType.SIMPLE_LINE

            i = 36
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "FS panel 2D"
            MyDS(i).ShortTitle = "Factor of safety 2D"
            MyDS(i).MarkStyle = MODgraphs.DSmarkStyle.NO_MARKER
            MyDS(i).ForeColor = Color.Black
            MyDS(i).MyPen.Color = Color.Gray
            ' This dash style is set after DefaultSingleDataSeriesSettings, so the call above
            ' can't reset it. A later change to the default pen style won't affect this series.
            MyDS(i).MyPen.DashStyle = Drawing2D.DashStyle.Dash
            MyDS(i).MyFillBrush = New SolidBrush(Color.Violet)
            MyDS(i).MyFillBrush.Color = Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = False
            ' This is the last slot filled. The language routine that runs after this Try block
            ' sees every slot that was reached, even when an exception stopped the block early.
            MyDS(i).CustomType = MODgraphs.DScustomType.SIMPLE_LINE

        Catch ex As Exception

        End Try

        'aggiorna
        ResetResultDataSeriesSettingsLanguage(MyDS, LangNumber)

    End Function


End Module
