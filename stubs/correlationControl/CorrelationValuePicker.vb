' Stand-in for correlationControl.CorrelationValuePicker (the maker's ZedGraph-based curve picker control), written from the program's calls.
Namespace correlationControl

    ''' <summary>
    ''' A graph of correlation curves (a ZedGraph control) with a small option panel: a curve
    ''' selector and the check boxes the owner reads when it builds its curves (markers, envelope,
    ''' filled envelope, text labels). A click on an option raises this control's MouseUp, which the
    ''' owner answers by rebuilding the curves.
    ''' </summary>
    Public Class CorrelationValuePicker
        Inherits System.Windows.Forms.UserControl

        ' Print header, filled by the program from its project info; drawn above the graph when
        ' the graph is printed from the graph's context menu.
        Public Shared author As String
        Public Shared company As String
        Public Shared owner As String
        Public Shared version As String
        Public Shared fileName As String
        Public Shared logo As System.Drawing.Bitmap

        Public GraphControl As ZedGraph.ZedGraphControl
        Public chkShowMarkers As System.Windows.Forms.CheckBox
        Public showEnvelope As System.Windows.Forms.CheckBox
        Public fillEnvelope As System.Windows.Forms.CheckBox
        Public checkBox1 As System.Windows.Forms.CheckBox

        Private panelOptions As System.Windows.Forms.FlowLayoutPanel
        Private lblCurve As System.Windows.Forms.Label
        Private cboCurves As System.Windows.Forms.ComboBox
        Private txtTitle As System.Windows.Forms.TextBox
        ' Curves offered in the selector (same order as its items), and every curve added.
        Private curves As New List(Of GraphCurve)
        Private allCurves As New List(Of GraphCurve)
        Private mySymbolSize As Integer = 7
        Private selectorOnly As Boolean = False
        Private WithEvents printDoc As System.Drawing.Printing.PrintDocument

        Public Sub New()
            GraphControl = New ZedGraph.ZedGraphControl()
            chkShowMarkers = New System.Windows.Forms.CheckBox()
            showEnvelope = New System.Windows.Forms.CheckBox()
            fillEnvelope = New System.Windows.Forms.CheckBox()
            checkBox1 = New System.Windows.Forms.CheckBox()
            panelOptions = New System.Windows.Forms.FlowLayoutPanel()
            lblCurve = New System.Windows.Forms.Label()
            cboCurves = New System.Windows.Forms.ComboBox()
            txtTitle = New System.Windows.Forms.TextBox()

            SuspendLayout()
            GraphControl.Dock = System.Windows.Forms.DockStyle.Fill
            GraphControl.Name = "GraphControl"

            lblCurve.Text = "Curve:"
            lblCurve.AutoSize = True
            lblCurve.Margin = New System.Windows.Forms.Padding(3, 7, 0, 0)
            cboCurves.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            cboCurves.Width = 160
            txtTitle.Width = 200
            txtTitle.ReadOnly = True
            chkShowMarkers.Text = "Show markers"
            showEnvelope.Text = "Show envelope"
            fillEnvelope.Text = "Fill envelope"
            checkBox1.Text = "Show labels"
            checkBox1.Checked = True
            For Each c As System.Windows.Forms.CheckBox In New System.Windows.Forms.CheckBox() {chkShowMarkers, showEnvelope, fillEnvelope, checkBox1}
                c.AutoSize = True
                AddHandler c.MouseUp, AddressOf option_MouseUp
            Next

            panelOptions.Dock = System.Windows.Forms.DockStyle.Bottom
            panelOptions.AutoSize = True
            panelOptions.WrapContents = True
            panelOptions.Controls.AddRange(New System.Windows.Forms.Control() {lblCurve, cboCurves, txtTitle, chkShowMarkers, showEnvelope, fillEnvelope, checkBox1})

            Controls.Add(GraphControl)
            Controls.Add(panelOptions)
            Size = New System.Drawing.Size(400, 300)
            ResumeLayout(False)
            PerformLayout()

            AddHandler txtTitle.TextChanged, AddressOf txtTitle_TextChanged
            printDoc = New System.Drawing.Printing.PrintDocument()
            GraphControl.PrintDocument = printDoc
        End Sub

        Public Sub New(ByVal graphTitle As String, ByVal xAxisTitle As String, ByVal yAxisTitle As String)
            Me.New()
            Me.GraphTitle = graphTitle
            Me.XAxisTitle = xAxisTitle
            Me.YAxisTitle = yAxisTitle
        End Sub

        Public Property GraphTitle() As String
            Get
                Return GraphControl.GraphPane.Title.Text
            End Get
            Set(ByVal value As String)
                GraphControl.GraphPane.Title.Text = value
                If txtTitle.Text <> value Then txtTitle.Text = value
                GraphControl.Invalidate()
            End Set
        End Property

        Public Property XAxisTitle() As String
            Get
                Return GraphControl.GraphPane.XAxis.Title.Text
            End Get
            Set(ByVal value As String)
                GraphControl.GraphPane.XAxis.Title.Text = value
                GraphControl.Invalidate()
            End Set
        End Property

        Public Property YAxisTitle() As String
            Get
                Return GraphControl.GraphPane.YAxis.Title.Text
            End Get
            Set(ByVal value As String)
                GraphControl.GraphPane.YAxis.Title.Text = value
                GraphControl.Invalidate()
            End Set
        End Property

        ''' <summary>True: the title box in the option panel cannot be edited.</summary>
        Public Property titleReadOnly() As Boolean
            Get
                Return txtTitle.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                txtTitle.ReadOnly = value
            End Set
        End Property

        Public Property CurveSelectorVisible() As Boolean
            Get
                Return cboCurves.Visible
            End Get
            Set(ByVal value As Boolean)
                cboCurves.Visible = value
                lblCurve.Visible = value
            End Set
        End Property

        ''' <summary>Marker size of every curve added with addCurve, present and future.</summary>
        Public Property SymbolSize() As Integer
            Get
                Return mySymbolSize
            End Get
            Set(ByVal value As Integer)
                mySymbolSize = value
                For Each gc As GraphCurve In allCurves
                    If gc.myCurve IsNot Nothing Then gc.myCurve.Symbol.Size = value
                Next
                GraphControl.Invalidate()
            End Set
        End Property

        ''' <summary>X values of the curve chosen in the curve selector (Nothing if none).</summary>
        Public ReadOnly Property selectedCurveXValues() As Double()
            Get
                Dim gc As GraphCurve = selectedCurve()
                If gc Is Nothing Then Return Nothing
                Return gc.XValues
            End Get
        End Property

        ''' <summary>Y values of the curve chosen in the curve selector (Nothing if none).</summary>
        Public ReadOnly Property selectedCurveYValues() As Double()
            Get
                Dim gc As GraphCurve = selectedCurve()
                If gc Is Nothing Then Return Nothing
                Return gc.YValues
            End Get
        End Property

        Private Function selectedCurve() As GraphCurve
            Dim i As Integer = cboCurves.SelectedIndex
            If i < 0 OrElse i >= curves.Count Then Return Nothing
            Return curves(i)
        End Function

        ''' <summary>
        ''' Plots the curve: a ZedGraph line with the curve's label, colour, width and, when
        ''' ShowMarker is set, its symbol. The program passes autoResetColorIndex:=False for the
        ''' helper pieces of a curve it has drawn (envelope fill segments, one-point marker curves):
        ''' such a piece gets no legend entry (the caller may switch it on through
        ''' curve.myCurve.Label.IsVisible) and is not offered in the curve selector.
        ''' </summary>
        Public Sub addCurve(ByVal curve As GraphCurve, Optional ByVal autoResetColorIndex As Boolean = True)
            Dim li As ZedGraph.LineItem = GraphControl.GraphPane.AddCurve(curve.Label, curve.XValues, curve.YValues, curve.Color, curve.Symbol)
            li.Line.Width = curve.Width
            li.Symbol.IsVisible = curve.ShowMarker AndAlso curve.Symbol <> ZedGraph.SymbolType.None
            li.Symbol.Size = mySymbolSize
            li.Symbol.Fill = New ZedGraph.Fill(curve.Color)
            li.Label.IsVisible = autoResetColorIndex AndAlso Not String.IsNullOrEmpty(curve.Label)
            curve.myCurve = li
            allCurves.Add(curve)
            If autoResetColorIndex Then
                curves.Add(curve)
                cboCurves.Items.Add(If(String.IsNullOrEmpty(curve.Label), "(" & curves.Count & ")", curve.Label))
                If cboCurves.SelectedIndex < 0 Then cboCurves.SelectedIndex = 0
            End If
            GraphControl.AxisChange()
            GraphControl.Invalidate()
        End Sub

        ''' <summary>Removes every curve from the graph and the selector.</summary>
        Public Sub clearCurves()
            GraphControl.GraphPane.CurveList.Clear()
            curves.Clear()
            allCurves.Clear()
            cboCurves.Items.Clear()
            GraphControl.AxisChange()
            GraphControl.Invalidate()
        End Sub

        Public Sub showPanel(ByVal visible As Boolean)
            panelOptions.Visible = visible
        End Sub

        ''' <summary>True: the option panel shows the curve selector and nothing else.</summary>
        Public Sub showSelectorOnly(ByVal value As Boolean)
            selectorOnly = value
            txtTitle.Visible = Not value
            showEnvelope.Visible = Not value
            fillEnvelope.Visible = Not value
            checkBox1.Visible = Not value
            chkShowMarkers.Visible = Not value
            If value Then CurveSelectorVisible = True
        End Sub

        Public Sub showCheckShowMarkers(ByVal visible As Boolean)
            chkShowMarkers.Visible = visible
        End Sub

        ' The owner redraws after an Invalidate of the picker: rescale to the present curves.
        Protected Overrides Sub OnInvalidated(ByVal e As System.Windows.Forms.InvalidateEventArgs)
            MyBase.OnInvalidated(e)
            GraphControl.AxisChange()
            GraphControl.Invalidate()
        End Sub

        ' A click on an option is passed on as this control's MouseUp.
        Private Sub option_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            OnMouseUp(e)
        End Sub

        Private Sub txtTitle_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Not txtTitle.ReadOnly AndAlso GraphTitle <> txtTitle.Text Then GraphTitle = txtTitle.Text
        End Sub

        ' Printed page: header (logo, company, author, owner, version, file) then the graph.
        Private Sub printDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles printDoc.PrintPage
            Dim r As System.Drawing.Rectangle = e.MarginBounds
            Dim top As Single = r.Top
            Using f As New System.Drawing.Font("Arial", 9)
                Dim x As Single = r.Left
                If logo IsNot Nothing Then
                    Dim h As Single = 40
                    Dim w As Single = CSng(logo.Width * h / Math.Max(1, logo.Height))
                    e.Graphics.DrawImage(logo, x, top, w, h)
                    x += w + 10
                End If
                Dim lines As String() = {company, "Author: " & author & "    Owner: " & owner, "Version: " & version & "    File: " & fileName}
                Dim y As Single = top
                For Each s As String In lines
                    e.Graphics.DrawString(s, f, System.Drawing.Brushes.Black, x, y)
                    y += f.GetHeight(e.Graphics)
                Next
                top = Math.Max(top + 40, y) + 10
            End Using
            Dim area As New System.Drawing.RectangleF(r.Left, top, r.Width, r.Bottom - top)
            Using img As System.Drawing.Image = GraphControl.GetImage()
                Dim scale As Single = Math.Min(area.Width / img.Width, area.Height / img.Height)
                e.Graphics.DrawImage(img, area.Left, area.Top, img.Width * scale, img.Height * scale)
            End Using
            e.HasMorePages = False
        End Sub

    End Class

End Namespace
