''' <summary>
''' Histogram of the results of a statistical (random parameter) analysis, e.g. one support
''' reaction over all iterations, with its normal distribution, the summary statistics and the
''' result of the run with the confidence parameters drawn as vertical lines. Shown modeless by the
''' caller (Show).
''' </summary>
Public Class FRM_StatisticsGraph

    Private MyType As Integer
    Private MyUnits As Integer
    Private MyValues() As Double
    Private MinBins As Integer
    Private MaxBins As Integer
    Private MyTitle As String
    Private ConfMin As Double
    Private ConfMax As Double
    Private ShowConfMin As Boolean
    Private ShowConfMax As Boolean

    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)

    End Sub

    ''' <summary>
    ''' nType 1 is a support reaction (per unit length, k/ft for UnitSystem 1 and kN/m for 2). vals
    ''' holds one sample per iteration. The number of histogram classes follows Sturges' rule held
    ''' between nMinBins and nMaxBins. sTitle is the graph title. ValMin and ValMax are the results
    ''' of the confidence-parameter run; each is drawn when its flag is True.
    ''' </summary>
    Public Sub New(ByVal nType As Integer, ByRef UnitSystem As Integer, ByRef vals() As Double, ByVal nMinBins As Integer, ByVal nMaxBins As Integer,
                   ByRef sTitle As String, ByRef ValMin As Double, ByRef ValMax As Double, ByVal ShowValMin As Boolean, ByVal ShowValMax As Boolean)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()

        MyType = nType
        MyUnits = UnitSystem
        If vals Is Nothing Then
            ReDim MyValues(-1)
        Else
            MyValues = CType(vals.Clone, Double())
        End If
        MinBins = Math.Max(1, nMinBins)
        MaxBins = Math.Max(MinBins, nMaxBins)
        MyTitle = sTitle
        ConfMin = ValMin
        ConfMax = ValMax
        ShowConfMin = ShowValMin
        ShowConfMax = ShowValMax

        CorrelationValuePicker1.showPanel(False)
        DrawGraph()
    End Sub

    Private Function UnitString() As String
        If MyType = 1 Then
            Select Case MyUnits
                Case 1
                    Return "k/ft"
                Case 2
                    Return "kN/m"
            End Select
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Mean, sample standard deviation, minimum and maximum of the samples. Returns False when there
    ''' are none.
    ''' </summary>
    Private Function GetStatistics(ByRef Mean As Double, ByRef Sigma As Double, ByRef VMin As Double, ByRef VMax As Double) As Boolean
        Dim N As Integer = MyValues.Length
        If N = 0 Then Return False
        Dim i As Integer
        Dim Sum As Double = 0
        VMin = MyValues(0)
        VMax = MyValues(0)
        For i = 0 To N - 1
            Sum += MyValues(i)
            VMin = Math.Min(VMin, MyValues(i))
            VMax = Math.Max(VMax, MyValues(i))
        Next
        Mean = Sum / N
        Sigma = 0
        If N > 1 Then
            Dim S2 As Double = 0
            For i = 0 To N - 1
                S2 += (MyValues(i) - Mean) ^ 2
            Next
            Sigma = Math.Sqrt(S2 / (N - 1))
        End If
        Return True
    End Function

    Private Sub DrawGraph()
        Dim U As String = UnitString()
        Dim Mean, Sigma, VMin, VMax As Double
        Dim N As Integer = MyValues.Length

        CorrelationValuePicker1.clearCurves()
        CorrelationValuePicker1.GraphTitle = MyTitle
        If MyType = 1 Then
            CorrelationValuePicker1.XAxisTitle = "Support reaction" & If(U <> "", " (" & U & ")", "")
        Else
            CorrelationValuePicker1.XAxisTitle = "Value" & If(U <> "", " (" & U & ")", "")
        End If
        CorrelationValuePicker1.YAxisTitle = "Frequency (%)"

        If GetStatistics(Mean, Sigma, VMin, VMax) = False Then
            TXT_Stats.Text = "No results to show."
            CorrelationValuePicker1.Invalidate()
            Exit Sub
        End If

        ' Histogram classes: Sturges' rule, e.g. 100 samples give 1 + log2(100) = 7.6, so 8 classes.
        Dim nBins As Integer = CInt(Math.Ceiling(1.0# + Math.Log(N, 2)))
        nBins = Math.Max(MinBins, Math.Min(MaxBins, nBins))
        Dim X0 As Double = VMin
        Dim DX As Double = (VMax - VMin) / nBins
        If DX <= 0 Then
            ' All samples equal: one class around the value.
            nBins = 1
            DX = Math.Max(Math.Abs(VMin) * 0.1, 1.0#)
            X0 = VMin - DX / 2
        End If
        Dim Counts(nBins - 1) As Integer
        Dim i As Integer, k As Integer
        For i = 0 To N - 1
            k = CInt(Math.Floor((MyValues(i) - X0) / DX))
            ' The maximum falls on the upper edge of the last class.
            k = Math.Max(0, Math.Min(nBins - 1, k))
            Counts(k) += 1
        Next
        Dim XC(nBins - 1) As Double, YC(nBins - 1) As Double
        Dim YMax As Double = 0
        For k = 0 To nBins - 1
            XC(k) = X0 + (k + 0.5) * DX
            YC(k) = Counts(k) * 100.0# / N
            YMax = Math.Max(YMax, YC(k))
        Next

        Dim Pane As ZedGraph.GraphPane = CorrelationValuePicker1.GraphControl.GraphPane
        Pane.BarSettings.MinClusterGap = 0.0F
        Dim Bars As ZedGraph.BarItem = Pane.AddBar("Iterations (" & N & ")", XC, YC, Color.SteelBlue)
        Bars.Bar.Fill = New ZedGraph.Fill(Color.LightSteelBlue)
        Bars.Bar.Border.Color = Color.SteelBlue

        ' Normal distribution with the same mean and deviation, scaled to the class width.
        If CHK_Normal.Checked And Sigma > 0 Then
            Dim nP As Integer = 60
            Dim XN(nP) As Double, YN(nP) As Double
            Dim XA As Double = Math.Min(VMin, Mean - 3 * Sigma)
            Dim XB As Double = Math.Max(VMax, Mean + 3 * Sigma)
            For i = 0 To nP
                XN(i) = XA + (XB - XA) * i / nP
                YN(i) = 100.0# * DX * Math.Exp(-0.5 * ((XN(i) - Mean) / Sigma) ^ 2) / (Sigma * Math.Sqrt(2 * Math.PI))
                YMax = Math.Max(YMax, YN(i))
            Next
            CorrelationValuePicker1.addCurve(New correlationControl.GraphCurve("Normal distribution", Color.DarkOrange, XN, YN))
        End If

        Dim YTop As Double = YMax * 1.1
        If ShowConfMax Then
            CorrelationValuePicker1.addCurve(New correlationControl.GraphCurve("Confidence parameters: " & Math.Round(ConfMax, 2), Color.Red, New Double() {ConfMax, ConfMax}, New Double() {0, YTop}))
        End If
        If ShowConfMin Then
            CorrelationValuePicker1.addCurve(New correlationControl.GraphCurve("Confidence parameters (min.): " & Math.Round(ConfMin, 2), Color.DarkRed, New Double() {ConfMin, ConfMin}, New Double() {0, YTop}))
        End If

        Dim S As String = ""
        Dim UU As String = If(U <> "", " " & U, "")
        S &= "Samples: " & N & vbCrLf
        S &= "Mean: " & Math.Round(Mean, 3) & UU & vbCrLf
        S &= "Standard deviation: " & Math.Round(Sigma, 3) & UU & vbCrLf
        If Mean <> 0 Then S &= "Coefficient of variation: " & Math.Round(100 * Sigma / Math.Abs(Mean), 1) & " %" & vbCrLf
        S &= "Minimum: " & Math.Round(VMin, 3) & UU & vbCrLf
        S &= "Maximum: " & Math.Round(VMax, 3) & UU & vbCrLf
        S &= "Classes: " & nBins & ", width " & Math.Round(DX, 3) & UU & vbCrLf
        If ShowConfMax Then
            Dim nAbove As Integer = 0
            For i = 0 To N - 1
                If MyValues(i) > ConfMax Then nAbove += 1
            Next
            S &= vbCrLf & "Confidence parameters result: " & Math.Round(ConfMax, 3) & UU & vbCrLf
            S &= "Samples above it: " & Math.Round(nAbove * 100.0# / N, 1) & " %" & vbCrLf
        End If
        If ShowConfMin Then
            S &= "Confidence parameters result (min.): " & Math.Round(ConfMin, 3) & UU & vbCrLf
        End If
        TXT_Stats.Text = S

        CorrelationValuePicker1.Invalidate()
    End Sub

    Private Sub CHK_Normal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_Normal.CheckedChanged
        If MyValues Is Nothing Then Exit Sub
        DrawGraph()
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Me.Close()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub

End Class
