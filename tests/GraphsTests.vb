Public Class GraphsTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' The section view sets its GraphSetting up as FormMainNew does (SetDefaultGlobal from the
    ' project box, then SetDrawingScales for the drawing area and origin). A ground surface drawn
    ' through DrawDataSeries must then lie on the pixel row of its elevation, and a dimension line
    ' drawn below it must show up MyOffset pixels off the measured points.
    <Fact>
    Public Sub SectionView_DrawsSurfaceAndDimensionWhereTheScalesPutThem()
        Dim Info As MODprojectInfo.ProjectInformation
        Info.Left = 0 : Info.Right = 40 : Info.Top = 100 : Info.Bottom = 80
        Dim GR As New MODgraphs.GraphSetting
        ModMain.SetDefaultGlobal(GR, Info)
        Dim Xo As Integer = 40, Zo As Integer = 50
        MODgraphs.SetDrawingScales(GR, 440, 250, Xo, Zo)  ' 400 px for 40 m, 200 px for 20 m
        Assert.Equal(10.0, GR.ScaleX, 6)
        Assert.Equal(10.0, GR.ScaleY, 6)

        Dim D As New MODgraphs.DataSeriesSettings
        MODgraphs.DefaultSingleDataSeriesSettings(D, Color.Red)
        D.MyPen.Width = 3
        Dim Surface(1) As ModMain.Dpoint
        Surface(0).X = 0 : Surface(0).Y = 95
        Surface(1).X = 40 : Surface(1).Y = 95

        Dim bmp As New Bitmap(500, 320)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Try
            g.Clear(Color.White)
            MODgraphs.DrawDataSeries(g, Xo, Zo, D, GR, Surface, -1, New Font("Arial", 8))
            ' elevation 95 is 5 m below the top: row 50 + 5 * 10 = 100
            Assert.Equal(Color.Red.ToArgb, bmp.GetPixel(240, 100).ToArgb)
            Assert.Equal(Color.White.ToArgb, bmp.GetPixel(240, 95).ToArgb)
            Assert.Equal(Color.White.ToArgb, bmp.GetPixel(240, 105).ToArgb)

            ' 10 m wide dimension between x = 10 and x = 20 at elevation 90 (row 150), 10 px off
            Dim x1 As Double = GR.ToPixelX(Xo, 10), x2 As Double = GR.ToPixelX(Xo, 20), z As Double = GR.ToPixelY(Zo, 90)
            MODgraphs.DrawDimension(g, x1, z, x2, z, 10, 0, " ", Color.Blue, New Font("Arial", 8))
            Assert.Equal(Color.Blue.ToArgb, bmp.GetPixel(190, 160).ToArgb)
            Assert.Equal(Color.White.ToArgb, bmp.GetPixel(190, 150).ToArgb)
        Finally
            g.Dispose()
            bmp.Dispose()
        End Try
    End Sub

    ' With no translation file for the language, InitFormLocale must leave the form's own
    ' (English) texts as the designer set them.
    <Fact>
    Public Sub InitFormLocale_KeepsOwnTextsWithoutTranslationFile()
        Dim F As New Form, B As New Button
        Try
            F.Name = "FRM_LocaleTest" : F.Text = "Wall data"
            B.Name = "BTN_OK" : B.Text = "OK"
            F.Controls.Add(B)
            MOD_Localization.Lang.initialize()
            MOD_Localization.SetCurrentLanguage(1)
            MOD_Localization.InitFormLocale(F)
            Assert.Equal("Wall data", F.Text)
            Assert.Equal("OK", B.Text)
        Finally
            F.Dispose()
        End Try
        MOD_Localization.SetCurrentLanguage(0)
    End Sub

    ' With envelopes shown, the moment chart's X axis (screen and report: SetGraphLIMS, printed
    ' page: SetGraphLIMSP) is taken from MmaxN and MmaxP. Moments are plotted as -M/S, so the
    ' largest positive moment (MmaxN = -500) lies left at -500 and the largest negative one
    ' (MmaxP = 100) right at +100: both must lie on the axis.
    <Fact>
    Public Sub MomentChart_EnvelopeLimitsCoverThePlottedMoments()
        Dim W As New ModMain.Wall
        W.Nd = 2 : W.S = 1 : W.Top = 10 : W.L = 20
        ReDim W.M(2, 0) : ReDim W.EL(2)
        W.M(0, 0) = 0 : W.M(1, 0) = 500 : W.M(2, 0) = -100
        W.EL(0) = 10 : W.EL(1) = 0 : W.EL(2) = -10
        W.MmaxN = -500 : W.MmaxP = 100
        Dim GRI As MOD_Reports.Graph_I
        GRI.IncludedGR = New Integer() {4}
        Dim Info As MODprojectInfo.ProjectInformation
        Info.UnitSystem = 2
        Dim OldEnv As Boolean = ModMain.Show_Envelopes
        ModMain.Show_Envelopes = True
        Try
            Dim GS As New MODgraphs.GraphSetting, GP As New MODgraphs.GraphSetting
            ModMain.SetGraphLIMS(W, 0, GRI, GS, Info)
            ModMain.SetGraphLIMSP(W, 0, GRI, GP, Info)
            For i As Integer = 0 To W.Nd
                Dim v As Double = -W.M(i, 0) / W.S
                Assert.InRange(v, GS.Xmin, GS.Xmax)
                Assert.InRange(v, GP.Xmin, GP.Xmax)
            Next
        Finally
            ModMain.Show_Envelopes = OldEnv
        End Try
    End Sub

    ' The axial force diagram (series 28, violet) must be filled with its own fill brush, not with
    ' the wall bending fill of series 8. Wall of 3 nodes, P = 10 everywhere, drawn 5 px per unit
    ' right of the wall line at x = 50: the fill covers x 50..100, rows 20..120.
    <Fact>
    Public Sub WallAxialForce_IsFilledWithTheAxialSeriesBrush()
        Dim Saved() As MODgraphs.DataSeriesSettings = ModMain.DrawResultsSettings
        Dim SavedMinMax As Boolean = ModMain.Show_MinMax
        Dim Sets(36) As MODgraphs.DataSeriesSettings
        MODgraphs.DefaultSingleDataSeriesSettings(Sets(8), Color.Black)
        Sets(8).MyFillBrush = New SolidBrush(Color.LightGreen)
        MODgraphs.DefaultSingleDataSeriesSettings(Sets(28), Color.DarkViolet)
        Sets(28).MyFillBrush = New SolidBrush(Color.Violet)
        Sets(28).FillSeries = True
        Dim W As New ModMain.Wall
        W.S = 1 : W.X = 0
        ReDim W.P(2, 0) : ReDim W.EL(2)
        W.P(0, 0) = 10 : W.P(1, 0) = 10 : W.P(2, 0) = 10
        W.EL(0) = 10 : W.EL(1) = 5 : W.EL(2) = 0
        Dim GR As New MODgraphs.GraphSetting
        GR.ReverseY = True : GR.Xmin = 0 : GR.Ymax = 10 : GR.ScaleX = 10 : GR.ScaleY = 10
        Dim bmp As New Bitmap(200, 150)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Try
            ModMain.DrawResultsSettings = Sets
            ModMain.Show_MinMax = False
            g.Clear(Color.White)
            ModMain.Draw_WallAxialForce(g, 0, W, GR, 5, 50, 20, False, GR, New Font("Arial", 8))
            Assert.Equal(Color.Violet.ToArgb, bmp.GetPixel(75, 70).ToArgb)
        Finally
            ModMain.DrawResultsSettings = Saved
            ModMain.Show_MinMax = SavedMinMax
            g.Dispose()
            bmp.Dispose()
        End Try
    End Sub
End Class
