' Stand-in for correlationControl.GraphCurve (the maker's curve description for CorrelationValuePicker), written from the program's calls.
Namespace correlationControl

    ''' <summary>
    ''' One curve to be plotted by a CorrelationValuePicker: label, colour, data and look.
    ''' myCurve is the ZedGraph LineItem that CorrelationValuePicker.addCurve makes from it.
    ''' </summary>
    Public Class GraphCurve

        Public Label As String
        Public Color As System.Drawing.Color
        Public XValues As Double()
        Public YValues As Double()

        ''' <summary>Line width in points.</summary>
        Public Width As Single = 1
        ''' <summary>Marker shape, drawn when ShowMarker is True.</summary>
        Public Symbol As ZedGraph.SymbolType = ZedGraph.SymbolType.Circle
        Public ShowMarker As Boolean = False

        ''' <summary>The plotted curve; Nothing until the curve is added to a picker.</summary>
        Public myCurve As ZedGraph.LineItem

        Public Sub New(ByVal label As String, ByVal color As System.Drawing.Color, ByVal x As Double(), ByVal y As Double())
            Me.Label = label
            Me.Color = color
            Me.XValues = x
            Me.YValues = y
        End Sub

    End Class

End Namespace
