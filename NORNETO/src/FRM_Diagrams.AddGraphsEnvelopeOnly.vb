' Builds wall envelope plots against height on a correlation chart. For each chosen design section
' and element it turns the stored positive and negative envelope arrays into one outline curve,
' with optional translucent horizontal fill strokes and sparse marker points. The diag argument
' picks the data source (the section's MyWall entries or its WallElements), and type picks which
' envelope arrays are drawn and which titles are set. While looping it tracks the smallest and
' largest x value across every plotted curve, with the elevation of each, and then places
' coordinate text at those points. All the work runs inside a Try with an empty Catch, so any
' exception stops plotting quietly and leaves the curves already added on the chart.
Imports ZedGraph
Imports DEEPEX
Imports DevExpress.XtraPrinting
Imports NORNETO.Smcs
Imports CBIOS4NET


Partial Public Class FRM_Diagrams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends curves to gr without clearing it. A dsIndex or elIndex of -1 means use the current
    ''' selection from selectedDesignSections or selectedElements; any other value plots only that
    ''' one index. widthFactor scales only the width of each element's main outline, not the fill
    ''' strokes or markers.
    ''' </summary>
    Public Sub addGraphsEnvelopeOnly(ByRef gr As correlationControl.CorrelationValuePicker, ByVal diag As String, ByVal type As String, _
                                     ByVal widthFactor As Double, ByVal dsIndex As Integer, ByVal elIndex As Integer)
        Try
            ' Running extremes of the plotted x values, each with the elevation where it occurred.
            ' They start at ±99999999999 so that the first real point replaces them. The label
            ' block later tests the elevations against ±99000000000 to tell whether any point was
            ' recorded. They span every section and element in this call, so the labels mark the
            ' overall extremes rather than per-curve ones.
            Dim lNegX As Double = 99999999999.0
            Dim lPosX As Double = -99999999999.0
            Dim lNegXY As Double = 99999999999.0
            Dim lPosXY As Double = -99999999999.0
            ' A second set of extremes with the same sentinel scheme. The label block that reads
            ' them anchors its text by the bottom edge instead of the top.
            Dim rNegX As Double = 99999999999.0
            Dim rPosX As Double = -99999999999.0
            Dim rNegXY As Double = 99999999999.0
            Dim rPosXY As Double = -99999999999.0
            Dim smcsType As Boolean = False

            Dim ds As Collection = Nothing
            Dim el As Collection = Nothing
            ' Collection From {index} builds a one-item collection, so the single-index case and
            ' the selection case share the same For Each loops. Those loops read each item as
            ' Integer.
            If dsIndex = -1 Then ds = selectedDesignSections() Else ds = New Collection From {dsIndex}
            If elIndex = -1 Then el = selectedElements() Else el = New Collection From {elIndex}

            ' Forces a linear x scale on the form's graph member before any curve is added.
            graph.GraphControl.GraphPane.XAxis.Type = AxisType.Linear
            ' Both envelope options start disabled. Each plotting case below re-enables
            ' fillEnvelope, so it only becomes usable when at least one element was plotted;
            ' showEnvelope stays disabled.
            gr.showEnvelope.Enabled = False : gr.fillEnvelope.Enabled = False
            ' For the two wall diagram kinds the user may toggle markers. For any other diag the
            ' marker box is forced on and locked, and no curves are drawn by this method, so that
            ' branch only changes the checkbox.
            Select Case diag
                Case Reports.lstr(2300)
                    gr.chkShowMarkers.Enabled = True
                Case Reports.lstr(2350)
                    gr.chkShowMarkers.Enabled = True
                Case Else
                    gr.chkShowMarkers.Checked = True
                    gr.chkShowMarkers.Enabled = False
            End Select
            '+++++++++++++++ANALYSES++++++++++++
            For Each myDS As Integer In ds
                ' Every element index is tried against each selected section. For the lstr(2300)
                ' diagram, the bounds test on MyWall skips indices that section does not have
                ' instead of letting the array access throw.
                For Each myEL As Integer In el
                    '++++++++++++WALL DESIGN SECTIONS++++++++++++
                    If diag = Reports.lstr(2300) And (myEL >= ModMain.DesignSections(myDS).MyWall.GetLowerBound(0) And myEL <= ModMain.DesignSections(myDS).MyWall.GetUpperBound(0)) Then
                        ' lstr(2308) draws the Menv arrays, lstr(2309) the Venv arrays and
                        ' lstr(2320) the DXenv arrays. Any other type draws nothing for this
                        ' element.
                        Select Case type
                            Case Reports.lstr(2308)
                                ' Records whether a marker curve already carries the legend label,
                                ' so each element shows one legend entry instead of one per marker
                                ' plus the outline.
                                Dim firstM As Boolean = False
                                Dim curveString As String = generateCurveString(myDS, -1, myEL, True)
                                ' Color, symbol and label text are fetched once per element, so
                                ' the outline, fill strokes and markers of that element all match.
                                Dim curveColor As Color = generateCurveColor()
                                Dim curveSymbol As SymbolType = generateCurveSymbol()
                                gr.fillEnvelope.Enabled = True
                                ' Alpha 100 of 255 makes the fill strokes a translucent version of
                                ' the outline colour.
                                Dim fillColor As Color = Color.FromArgb(CInt(100), CInt(curveColor.R), CInt(curveColor.G), CInt(curveColor.B))
                                ' nPts is the last index of EL, so there are nPts+1 stations and
                                ' the arrays hold 2*(nPts+1) points, one per station on each side.
                                ' An empty EL gives nPts = -1, empty arrays and no loop passes, so
                                ' only an empty outline is added.
                                Dim nPts As Integer = ModMain.DesignSections(myDS).MyWall(myEL).EL.GetUpperBound(0), newEL(nPts * 2 + 1) As Double, newM(nPts * 2 + 1) As Double
                                Dim jj As Integer
                                ' Builds one continuous outline: the negative envelope from the
                                ' last station back to the first, then the positive envelope from
                                ' the first station onward. With nPts = 2, k = 0 fills indices 2
                                ' and 3, k = 1 fills 1 and 4, and k = 2 fills 0 and 5. That gives
                                ' MenvN(2), MenvN(1), MenvN(0), MenvP(0), MenvP(1), MenvP(2), so
                                ' the line crosses between the sides at the first station.
                                For k As Integer = 0 To nPts
                                    'New data
                                    jj = k * 2
                                    ' Both sides are divided by the wall's S and have their sign
                                    ' flipped. An S of zero yields infinite or NaN values rather
                                    ' than an exception. NaN never passes the comparisons below,
                                    ' so it cannot become an extreme.
                                    newM(nPts - k) = -ModMain.DesignSections(myDS).MyWall(myEL).MenvN(k) / ModMain.DesignSections(myDS).MyWall(myEL).S : newEL(nPts - k) = ModMain.DesignSections(myDS).MyWall(myEL).EL(k)
                                    newM(nPts + k + 1) = -ModMain.DesignSections(myDS).MyWall(myEL).MenvP(k) / ModMain.DesignSections(myDS).MyWall(myEL).S : newEL(nPts + k + 1) = ModMain.DesignSections(myDS).MyWall(myEL).EL(k)
                                    'Minimum and maximum
                                    If newM(nPts - k) < lNegX Then lNegX = newM(nPts - k) : lNegXY = newEL(nPts - k)
                                    If newM(nPts - k) > lPosX Then lPosX = newM(nPts - k) : lPosXY = newEL(nPts - k)
                                    If newM(nPts + k + 1) < lNegX Then lNegX = newM(nPts + k + 1) : lNegXY = newEL(nPts + k + 1)
                                    If newM(nPts + k + 1) > lPosX Then lPosX = newM(nPts + k + 1) : lPosXY = newEL(nPts + k + 1)
                                    'Draw envelopes
                                    If graph.fillEnvelope.Checked And (k Mod 5) = 0 Then
                                        Dim envM(1), envEL(1) As Double, tmpCurve As correlationControl.GraphCurve
                                        envM(0) = newM(nPts - k) : envEL(0) = newEL(nPts - k)
                                        envM(1) = newM(nPts + k + 1) : envEL(1) = newEL(nPts + k + 1)
                                        ' Fill strokes are created with empty label text and the
                                        ' translucent colour.
                                        tmpCurve = New correlationControl.GraphCurve("", fillColor, envM, envEL)
                                        tmpCurve.Width = curveWidth
                                        gr.addCurve(tmpCurve, autoResetColorIndex:=False)
                                    End If
                                    ' Markers are sparser than the fill strokes: every twentieth
                                    ' station gets a single-point curve on each side. For example,
                                    ' 61 stations (nPts = 60) give marker pairs at k = 0, 20, 40
                                    ' and 60.
                                    If gr.chkShowMarkers.Checked And (k Mod 20) = 0 Then
                                        Dim symbM(0) As Double, symbEL(0) As Double, tmpCurve As correlationControl.GraphCurve
                                        'Left envelope
                                        symbM(0) = newM(nPts - k) : symbEL(0) = newEL(nPts - k)
                                        tmpCurve = New correlationControl.GraphCurve("Menv " & curveString, curveColor, symbM, symbEL)
                                        tmpCurve.Width = 1 : tmpCurve.ShowMarker = True : tmpCurve.Symbol = curveSymbol
                                        gr.addCurve(tmpCurve, autoResetColorIndex:=False)
                                        ' The symbol size is set on the wrapped curve after it has
                                        ' been added to gr.
                                        tmpCurve.myCurve.Symbol.Size = 5
                                        'Right envelope
                                        symbM(0) = newM(nPts + k + 1) : symbEL(0) = newEL(nPts + k + 1)
                                        tmpCurve = New correlationControl.GraphCurve("Menv " & curveString, curveColor, symbM, symbEL)
                                        tmpCurve.Width = 1 : tmpCurve.ShowMarker = True : tmpCurve.Symbol = curveSymbol
                                        gr.addCurve(tmpCurve, autoResetColorIndex:=False)
                                        tmpCurve.myCurve.Symbol.Size = 5
                                        ' Only the first right-hand marker of the element gets its
                                        ' label made visible. firstM then stays True for the
                                        ' remaining stations.
                                        If Not firstM Then tmpCurve.myCurve.Label.IsVisible = True : firstM = True
                                    End If
                                Next
                                ' Titles and axis units are built from the project unit settings.
                                ' Every element plotted with this type rewrites them with the same
                                ' text.
                                gr.GraphTitle = Reports.lstr(2003) 'Flektionsmoment
                                gr.XAxisTitle = Reports.lstr(2049) & " (" & MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL & ")" 'Flektionsmoment
                                gr.YAxisTitle = Reports.lstr(2033) & " (" & MODprojectInfo.GeneralInfo.UnitL & ")" 'Höjd
                                ' The full outline uses the whole mirrored array and is added
                                ' after all helper curves, with width curveWidth times
                                ' widthFactor.
                                Dim pptNewCurve As New correlationControl.GraphCurve("Menv " & curveString, curveColor, newM, newEL)
                                pptNewCurve.Width = curveWidth * widthFactor
                                gr.addCurve(pptNewCurve)
                                ' When a marker already shows the legend entry, the outline's
                                ' label is hidden so the element appears once. With markers off,
                                ' the outline's label is left as GraphCurve created it.
                                If firstM Then pptNewCurve.myCurve.Label.IsVisible = False

                            Case Reports.lstr(2309)
                                ' Same flow as the moment case, but each station contributes two
                                ' values per side (the VI and VJ arrays), giving four outline
                                ' points per station.
                                Dim firstV As Boolean = False
                                Dim curveString As String = generateCurveString(myDS, -1, myEL, True)
                                Dim curveColor As Color = generateCurveColor()
                                Dim curveSymbol As SymbolType = generateCurveSymbol()
                                gr.fillEnvelope.Enabled = True
                                Dim fillColor As Color = Color.FromArgb(CInt(100), CInt(curveColor.R), CInt(curveColor.G), CInt(curveColor.B))
                                ' The arrays hold 4*(nPts+1) points, indices 0 to 4*nPts+3. cc =
                                ' 2*nPts+1 is the last index of the left half, and the two halves
                                ' are filled outward from it.
                                Dim nPts As Integer = ModMain.DesignSections(myDS).MyWall(myEL).EL.GetUpperBound(0), newEL(nPts * 4 + 3) As Double, newV(nPts * 4 + 3) As Double
                                Dim cc As Integer = nPts * 2 + 1, jj As Integer
                                ' With nPts = 1 (cc = 3), k = 0 writes indices 3, 2, 4, 5 and k =
                                ' 1 writes 1, 0, 6, 7. That gives VJenvP(1), VIenvP(1), VJenvP(0),
                                ' VIenvP(0), VIenvN(0), VJenvN(0), VIenvN(1), VJenvN(1). Each
                                ' elevation appears twice in a row, so the outline steps sideways
                                ' between the VI and VJ values at a station.
                                For k As Integer = 0 To nPts
                                    'New data
                                    jj = k * 2
                                    ' Values are divided by S without the sign flip used for
                                    ' moments. Here the left half holds the positive envelope and
                                    ' the right half the negative one.
                                    newV(cc - jj) = ModMain.DesignSections(myDS).MyWall(myEL).VIenvP(k) / ModMain.DesignSections(myDS).MyWall(myEL).S : newEL(cc - jj) = ModMain.DesignSections(myDS).MyWall(myEL).EL(k)
                                    newV(cc - jj - 1) = ModMain.DesignSections(myDS).MyWall(myEL).VJenvP(k) / ModMain.DesignSections(myDS).MyWall(myEL).S : newEL(cc - jj - 1) = ModMain.DesignSections(myDS).MyWall(myEL).EL(k)
                                    newV(cc + jj + 1) = ModMain.DesignSections(myDS).MyWall(myEL).VIenvN(k) / ModMain.DesignSections(myDS).MyWall(myEL).S : newEL(cc + jj + 1) = ModMain.DesignSections(myDS).MyWall(myEL).EL(k)
                                    newV(cc + jj + 2) = ModMain.DesignSections(myDS).MyWall(myEL).VJenvN(k) / ModMain.DesignSections(myDS).MyWall(myEL).S : newEL(cc + jj + 2) = ModMain.DesignSections(myDS).MyWall(myEL).EL(k)
                                    'Minimum and maximum
                                    If newV(cc - jj) < lNegX Then lNegX = newV(cc - jj) : lNegXY = newEL(cc - jj)
                                    If newV(cc - jj - 1) < lNegX Then lNegX = newV(cc - jj - 1) : lNegXY = newEL(cc - jj - 1)
                                    If newV(cc - jj) > lPosX Then lPosX = newV(cc - jj) : lPosXY = newEL(cc - jj)
                                    If newV(cc - jj - 1) > lPosX Then lPosX = newV(cc - jj - 1) : lPosXY = newEL(cc - jj - 1)
                                    If newV(cc + jj + 1) < lNegX Then lNegX = newV(cc + jj + 1) : lNegXY = newEL(cc + jj + 1)
                                    If newV(cc + jj + 2) < lNegX Then lNegX = newV(cc + jj + 2) : lNegXY = newEL(cc + jj + 2)
                                    If newV(cc + jj + 1) > lPosX Then lPosX = newV(cc + jj + 1) : lPosXY = newEL(cc + jj + 1)
                                    If newV(cc + jj + 2) > lPosX Then lPosX = newV(cc + jj + 2) : lPosXY = newEL(cc + jj + 2)
                                    'Draw envelopes
                                    If graph.fillEnvelope.Checked And (k Mod 5) = 0 Then
                                        Dim envV(1), envEL(1) As Double, tmpCurve As correlationControl.GraphCurve
                                        envV(0) = newV(cc - jj) : envEL(0) = newEL(cc - jj)
                                        envV(1) = newV(cc + jj + 1) : envEL(1) = newEL(cc + jj + 1)
                                        tmpCurve = New correlationControl.GraphCurve("", fillColor, envV, envEL)
                                        tmpCurve.Width = curveWidth
                                        gr.addCurve(tmpCurve, autoResetColorIndex:=False)
                                    End If
                                    If gr.chkShowMarkers.Checked And (k Mod 20) = 0 Then
                                        Dim symbV(0) As Double, symbEL(0) As Double
                                        Dim tmpCurve As correlationControl.GraphCurve
                                        symbV(0) = newV(cc - jj) : symbEL(0) = newEL(cc - jj)
                                        tmpCurve = New correlationControl.GraphCurve("Venv " & curveString, curveColor, symbV, symbEL)
                                        tmpCurve.Width = 1 : tmpCurve.ShowMarker = True : tmpCurve.Symbol = curveSymbol
                                        gr.addCurve(tmpCurve, autoResetColorIndex:=False)
                                        tmpCurve.myCurve.Symbol.Size = 5
                                        symbV(0) = newV(cc + jj + 1) : symbEL(0) = newEL(cc + jj + 1)
                                        tmpCurve = New correlationControl.GraphCurve("Venv " & curveString, curveColor, symbV, symbEL)
                                        tmpCurve.Width = 1 : tmpCurve.ShowMarker = True : tmpCurve.Symbol = curveSymbol
                                        gr.addCurve(tmpCurve, autoResetColorIndex:=False)
                                        tmpCurve.myCurve.Symbol.Size = 5
                                        ' As in the moment case, only the first right-hand marker
                                        ' keeps a visible legend label.
                                        If Not firstV Then tmpCurve.myCurve.Label.IsVisible = True : firstV = True
                                    End If
                                Next
                                gr.GraphTitle = Reports.lstr(2004) 'Tvärkraft
                                gr.XAxisTitle = Reports.lstr(2001) & " (" & MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL & ")" 'Tvärkraft
                                gr.YAxisTitle = Reports.lstr(2033) & " (" & MODprojectInfo.GeneralInfo.UnitL & ")" 'Höjd
                                Dim pptNewCurve As New correlationControl.GraphCurve("Venv " & curveString, curveColor, newV, newEL)
                                ' Only this outline is scaled by widthFactor.
                                pptNewCurve.Width = curveWidth * widthFactor
                                gr.addCurve(pptNewCurve)
                                If firstV Then pptNewCurve.myCurve.Label.IsVisible = False

                            ' Same mirrored layout as the moment case, but DXenvN and DXenvP are
                            ' plotted as stored, with no division by S and no sign change.
                            Case Reports.lstr(2320)
                                Dim firstDX As Boolean = False
                                Dim curveString As String = generateCurveString(myDS, -1, myEL, True)
                                Dim curveColor As Color = generateCurveColor()
                                Dim curveSymbol As SymbolType = generateCurveSymbol()
                                gr.fillEnvelope.Enabled = True
                                Dim fillColor As Color = Color.FromArgb(CInt(100), CInt(curveColor.R), CInt(curveColor.G), CInt(curveColor.B))
                                Dim nPts As Integer = ModMain.DesignSections(myDS).MyWall(myEL).EL.GetUpperBound(0), newEL(nPts * 2 + 1) As Double, newDX(nPts * 2 + 1) As Double
                                For k As Integer = 0 To nPts
                                    'New data
                                    Dim jj As Integer = k * 2
                                    ' Negative displacements fill the left half in reverse station
                                    ' order; positive ones fill the right half in forward order.
                                    newDX(nPts - k) = ModMain.DesignSections(myDS).MyWall(myEL).DXenvN(k) : newEL(nPts - k) = ModMain.DesignSections(myDS).MyWall(myEL).EL(k)
                                    newDX(nPts + k + 1) = ModMain.DesignSections(myDS).MyWall(myEL).DXenvP(k) : newEL(nPts + k + 1) = ModMain.DesignSections(myDS).MyWall(myEL).EL(k)
                                    'Minimum and maximum
                                    If newDX(nPts - k) < lNegX Then lNegX = newDX(nPts - k) : lNegXY = newEL(nPts - k)
                                    If newDX(nPts - k) > lPosX Then lPosX = newDX(nPts - k) : lPosXY = newEL(nPts - k)
                                    If newDX(nPts + k + 1) < lNegX Then lNegX = newDX(nPts + k + 1) : lNegXY = newEL(nPts + k + 1)
                                    If newDX(nPts + k + 1) > lPosX Then lPosX = newDX(nPts + k + 1) : lPosXY = newEL(nPts + k + 1)
                                    'Draw envelope
                                    If graph.fillEnvelope.Checked And (k Mod 5) = 0 Then
                                        Dim envDX(1), envEL(1) As Double, tmpCurve As correlationControl.GraphCurve
                                        envDX(0) = newDX(nPts - k) : envEL(0) = newEL(nPts - k)
                                        envDX(1) = newDX(nPts + k + 1) : envEL(1) = newEL(nPts + k + 1)
                                        tmpCurve = New correlationControl.GraphCurve("", fillColor, envDX, envEL)
                                        tmpCurve.Width = curveWidth
                                        gr.addCurve(tmpCurve, autoResetColorIndex:=False)
                                    End If
                                    If gr.chkShowMarkers.Checked And (k Mod 20) = 0 Then
                                        Dim symbDX(0) As Double, symbEL(0) As Double
                                        Dim tmpCurve As correlationControl.GraphCurve
                                        symbDX(0) = newDX(nPts - k) : symbEL(0) = newEL(nPts - k)
                                        tmpCurve = New correlationControl.GraphCurve("DXenv " & curveString, curveColor, symbDX, symbEL)
                                        tmpCurve.Width = 1 : tmpCurve.ShowMarker = True : tmpCurve.Symbol = curveSymbol
                                        gr.addCurve(tmpCurve, autoResetColorIndex:=False)
                                        tmpCurve.myCurve.Symbol.Size = 5
                                        symbDX(0) = newDX(nPts + k + 1) : symbEL(0) = newEL(nPts + k + 1)
                                        tmpCurve = New correlationControl.GraphCurve("DXenv " & curveString, curveColor, symbDX, symbEL)
                                        tmpCurve.Width = 1 : tmpCurve.ShowMarker = True : tmpCurve.Symbol = curveSymbol
                                        gr.addCurve(tmpCurve, autoResetColorIndex:=False)
                                        tmpCurve.myCurve.Symbol.Size = 5
                                        If Not firstDX Then tmpCurve.myCurve.Label.IsVisible = True : firstDX = True
                                    End If
                                Next
                                ' The title reuses the same text key as the type selector.
                                gr.GraphTitle = Reports.lstr(2320)
                                ' The x unit is UnitD alone, whereas the moment and shear cases
                                ' use a unit per length.
                                gr.XAxisTitle = Reports.lstr(2050) & " (" & MODprojectInfo.GeneralInfo.UnitD & ")" 'Förskjutning
                                gr.YAxisTitle = Reports.lstr(2033) & " (" & MODprojectInfo.GeneralInfo.UnitL & ")" 'Höjd
                                Dim pptNewCurve As New correlationControl.GraphCurve("DXenv " & curveString, curveColor, newDX, newEL)
                                pptNewCurve.Width = curveWidth * widthFactor
                                gr.addCurve(pptNewCurve)
                                If firstDX Then pptNewCurve.myCurve.Label.IsVisible = False
                        End Select
                    End If
                Next

                ' Second pass over the same elements, for the lstr(2350) diagram, with data taken
                ' from the section's WallElements. WallElementsExists takes the place of the
                ' array-bounds test used above. Only the Menv and Venv types are handled, so
                ' lstr(2320) draws nothing here.
                For Each myEL As Integer In el
                    If diag = Reports.lstr(2350) And WallElementsExists(myDS, myEL) Then
                        ' S is looked up once per element from the WallSections entry named by the
                        ' element's first WallProperty value. Every division in both cases below
                        ' uses it, whereas the first pass reads S from the MyWall entry itself.
                        Dim S As Double = ModMain.WallSections(ModMain.DesignSections(myDS).WallElements(myEL).WallProperty(0)).S
                        Select Case type
                            Case Reports.lstr(2308)
                                ' In this moment case, firstV plays the role firstM plays above:
                                ' it marks that a marker already holds the legend label.
                                Dim firstV As Boolean = False
                                Dim curveString As String = generateCurveString(myDS, -1, myEL, True)
                                Dim curveColor As Color = generateCurveColor()
                                Dim curveSymbol As SymbolType = generateCurveSymbol()
                                gr.fillEnvelope.Enabled = True
                                Dim fillColor As Color = Color.FromArgb(CInt(100), CInt(curveColor.R), CInt(curveColor.G), CInt(curveColor.B))
                                ' Same mirrored layout as the MyWall moment case: negative
                                ' envelope reversed, then positive envelope forward, both negated
                                ' and divided by the looked-up S.
                                Dim nPts As Integer = ModMain.DesignSections(myDS).WallElements(myEL).EL.GetUpperBound(0), newEL(nPts * 2 + 1) As Double, newM(nPts * 2 + 1) As Double
                                Dim jj As Integer
                                For k As Integer = 0 To nPts
                                    'New data
                                    jj = k * 2
                                    newM(nPts - k) = -ModMain.DesignSections(myDS).WallElements(myEL).MenvN(k) / S : newEL(nPts - k) = ModMain.DesignSections(myDS).WallElements(myEL).EL(k)
                                    newM(nPts + k + 1) = -ModMain.DesignSections(myDS).WallElements(myEL).MenvP(k) / S : newEL(nPts + k + 1) = ModMain.DesignSections(myDS).WallElements(myEL).EL(k)
                                    'Minimum and maximum
                                    If newM(nPts - k) < lNegX Then lNegX = newM(nPts - k) : lNegXY = newEL(nPts - k)
                                    If newM(nPts - k) > lPosX Then lPosX = newM(nPts - k) : lPosXY = newEL(nPts - k)
                                    If newM(nPts + k + 1) < lNegX Then lNegX = newM(nPts + k + 1) : lNegXY = newEL(nPts + k + 1)
                                    If newM(nPts + k + 1) > lPosX Then lPosX = newM(nPts + k + 1) : lPosXY = newEL(nPts + k + 1)
                                    'Draw envelopes
                                    If graph.fillEnvelope.Checked And (k Mod 5) = 0 Then
                                        Dim envM(1), envEL(1) As Double, tmpCurve As correlationControl.GraphCurve
                                        envM(0) = newM(nPts - k) : envEL(0) = newEL(nPts - k)
                                        envM(1) = newM(nPts + k + 1) : envEL(1) = newEL(nPts + k + 1)
                                        tmpCurve = New correlationControl.GraphCurve("", fillColor, envM, envEL)
                                        tmpCurve.Width = curveWidth
                                        gr.addCurve(tmpCurve, autoResetColorIndex:=False)
                                    End If
                                    ' Marker pair every twentieth station; the first right-hand
                                    ' marker carries the legend label.
                                    If gr.chkShowMarkers.Checked And (k Mod 20) = 0 Then
                                        Dim symbM(0) As Double, symbEL(0) As Double, tmpCurve As correlationControl.GraphCurve
                                        'Left envelope
                                        symbM(0) = newM(nPts - k) : symbEL(0) = newEL(nPts - k)
                                        tmpCurve = New correlationControl.GraphCurve("Menv " & curveString, curveColor, symbM, symbEL)
                                        tmpCurve.Width = 1 : tmpCurve.ShowMarker = True : tmpCurve.Symbol = curveSymbol
                                        gr.addCurve(tmpCurve, autoResetColorIndex:=False)
                                        tmpCurve.myCurve.Symbol.Size = 5
                                        'Right envelope
                                        symbM(0) = newM(nPts + k + 1) : symbEL(0) = newEL(nPts + k + 1)
                                        tmpCurve = New correlationControl.GraphCurve("Menv " & curveString, curveColor, symbM, symbEL)
                                        tmpCurve.Width = 1 : tmpCurve.ShowMarker = True : tmpCurve.Symbol = curveSymbol
                                        gr.addCurve(tmpCurve, autoResetColorIndex:=False)
                                        tmpCurve.myCurve.Symbol.Size = 5
                                        If Not firstV Then tmpCurve.myCurve.Label.IsVisible = True : firstV = True
                                    End If
                                Next
                                gr.GraphTitle = Reports.lstr(2003) 'Flektionsmoment
                                gr.XAxisTitle = Reports.lstr(2049) & " (" & MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL & ")" 'Flektionsmoment
                                gr.YAxisTitle = Reports.lstr(2033) & " (" & MODprojectInfo.GeneralInfo.UnitL & ")" 'Höjd
                                Dim pptNewCurve As New correlationControl.GraphCurve("Menv " & curveString, curveColor, newM, newEL)
                                pptNewCurve.Width = curveWidth * widthFactor
                                gr.addCurve(pptNewCurve)
                                ' Hides the outline label only if a marker took the legend entry.
                                If firstV Then pptNewCurve.myCurve.Label.IsVisible = False

                            Case Reports.lstr(2309)
                                Dim firstV As Boolean = False
                                Dim curveString As String = generateCurveString(myDS, -1, myEL, True)
                                Dim curveColor As Color = generateCurveColor()
                                Dim curveSymbol As SymbolType = generateCurveSymbol()
                                gr.fillEnvelope.Enabled = True
                                Dim fillColor As Color = Color.FromArgb(CInt(100), CInt(curveColor.R), CInt(curveColor.G), CInt(curveColor.B))
                                ' Same four-points-per-station layout as the MyWall shear case,
                                ' with VI and VJ values per side around cc.
                                Dim nPts As Integer = ModMain.DesignSections(myDS).WallElements(myEL).EL.GetUpperBound(0), newEL(nPts * 4 + 3) As Double, newV(nPts * 4 + 3) As Double
                                Dim cc As Integer = nPts * 2 + 1, jj As Integer
                                For k As Integer = 0 To nPts
                                    'New data
                                    jj = k * 2
                                    ' The positive VI and VJ values go leftward from cc and the
                                    ' negative ones rightward, all divided by the looked-up S.
                                    newV(cc - jj) = ModMain.DesignSections(myDS).WallElements(myEL).VIenvP(k) / S : newEL(cc - jj) = ModMain.DesignSections(myDS).WallElements(myEL).EL(k)
                                    newV(cc - jj - 1) = ModMain.DesignSections(myDS).WallElements(myEL).VJenvP(k) / S : newEL(cc - jj - 1) = ModMain.DesignSections(myDS).WallElements(myEL).EL(k)
                                    newV(cc + jj + 1) = ModMain.DesignSections(myDS).WallElements(myEL).VIenvN(k) / S : newEL(cc + jj + 1) = ModMain.DesignSections(myDS).WallElements(myEL).EL(k)
                                    newV(cc + jj + 2) = ModMain.DesignSections(myDS).WallElements(myEL).VJenvN(k) / S : newEL(cc + jj + 2) = ModMain.DesignSections(myDS).WallElements(myEL).EL(k)
                                    'Minimum and maximum
                                    If newV(cc - jj) < lNegX Then lNegX = newV(cc - jj) : lNegXY = newEL(cc - jj)
                                    If newV(cc - jj - 1) < lNegX Then lNegX = newV(cc - jj - 1) : lNegXY = newEL(cc - jj - 1)
                                    If newV(cc - jj) > lPosX Then lPosX = newV(cc - jj) : lPosXY = newEL(cc - jj)
                                    If newV(cc - jj - 1) > lPosX Then lPosX = newV(cc - jj - 1) : lPosXY = newEL(cc - jj - 1)
                                    If newV(cc + jj + 1) < lNegX Then lNegX = newV(cc + jj + 1) : lNegXY = newEL(cc + jj + 1)
                                    If newV(cc + jj + 2) < lNegX Then lNegX = newV(cc + jj + 2) : lNegXY = newEL(cc + jj + 2)
                                    If newV(cc + jj + 1) > lPosX Then lPosX = newV(cc + jj + 1) : lPosXY = newEL(cc + jj + 1)
                                    If newV(cc + jj + 2) > lPosX Then lPosX = newV(cc + jj + 2) : lPosXY = newEL(cc + jj + 2)
                                    'Draw envelopes
                                    If graph.fillEnvelope.Checked And (k Mod 5) = 0 Then
                                        Dim envV(1), envEL(1) As Double, tmpCurve As correlationControl.GraphCurve
                                        envV(0) = newV(cc - jj) : envEL(0) = newEL(cc - jj)
                                        envV(1) = newV(cc + jj + 1) : envEL(1) = newEL(cc + jj + 1)
                                        tmpCurve = New correlationControl.GraphCurve("", fillColor, envV, envEL)
                                        tmpCurve.Width = curveWidth
                                        gr.addCurve(tmpCurve, autoResetColorIndex:=False)
                                    End If
                                    If gr.chkShowMarkers.Checked And (k Mod 20) = 0 Then
                                        Dim symbV(0) As Double, symbEL(0) As Double
                                        Dim tmpCurve As correlationControl.GraphCurve
                                        symbV(0) = newV(cc - jj) : symbEL(0) = newEL(cc - jj)
                                        tmpCurve = New correlationControl.GraphCurve("Venv " & curveString, curveColor, symbV, symbEL)
                                        tmpCurve.Width = 1 : tmpCurve.ShowMarker = True : tmpCurve.Symbol = curveSymbol
                                        gr.addCurve(tmpCurve, autoResetColorIndex:=False)
                                        tmpCurve.myCurve.Symbol.Size = 5
                                        symbV(0) = newV(cc + jj + 1) : symbEL(0) = newEL(cc + jj + 1)
                                        tmpCurve = New correlationControl.GraphCurve("Venv " & curveString, curveColor, symbV, symbEL)
                                        tmpCurve.Width = 1 : tmpCurve.ShowMarker = True : tmpCurve.Symbol = curveSymbol
                                        gr.addCurve(tmpCurve, autoResetColorIndex:=False)
                                        tmpCurve.myCurve.Symbol.Size = 5
                                        If Not firstV Then tmpCurve.myCurve.Label.IsVisible = True : firstV = True
                                    End If
                                Next
                                gr.GraphTitle = Reports.lstr(2004) 'Tvärkraft
                                gr.XAxisTitle = Reports.lstr(2001) & " (" & MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL & ")" 'Tvärkraft
                                gr.YAxisTitle = Reports.lstr(2033) & " (" & MODprojectInfo.GeneralInfo.UnitL & ")" 'Höjd
                                Dim pptNewCurve As New correlationControl.GraphCurve("Venv " & curveString, curveColor, newV, newEL)
                                pptNewCurve.Width = curveWidth * widthFactor
                                gr.addCurve(pptNewCurve)

                                ' Hides the outline label only when a marker already carries it.
                                If firstV Then pptNewCurve.myCurve.Label.IsVisible = False
                        End Select
                    End If
                Next
            Next

            'Show limits
            If lNegXY < 99000000000.0 And lPosXY > -99000000000.0 Then
                ' Reached only when both elevation trackers have left their sentinels, meaning at
                ' least one point was compared. The text sits at the extreme point in axis units,
                ' with its top-left corner on the point. With lNegX = -12.3456 at elevation 3.5 it
                ' reads "(-12.35; 3.5)", the numbers formatted with the current culture.
                Dim tmpText As New TextObj("(" & Math.Round(lNegX, 2) & "; " & Math.Round(lNegXY, 2) & ")", lNegX, lNegXY, CoordType.AxisXYScale, AlignH.Left, AlignV.Top)
                ' B_BehindLegend keeps the legend drawn over these labels. Border and fill are
                ' hidden so only the size-8 text shows.
                tmpText.ZOrder = ZOrder.B_BehindLegend : tmpText.FontSpec.Border.IsVisible = False : tmpText.FontSpec.Fill.IsVisible = False : tmpText.FontSpec.Size = 8
                gr.GraphControl.GraphPane.GraphObjList.Add(tmpText)
                ' Label for the largest x value, built the same way.
                tmpText = New TextObj("(" & Math.Round(lPosX, 2) & "; " & Math.Round(lPosXY, 2) & ")", lPosX, lPosXY, CoordType.AxisXYScale, AlignH.Left, AlignV.Top)
                tmpText.ZOrder = ZOrder.B_BehindLegend : tmpText.FontSpec.Border.IsVisible = False : tmpText.FontSpec.Fill.IsVisible = False : tmpText.FontSpec.Size = 8
                gr.GraphControl.GraphPane.GraphObjList.Add(tmpText)
            End If

            'Show limits
            If rNegXY < 99000000000.0 And rPosXY > -99000000000.0 Then
                ' Same as the labels above, but AlignV.Bottom puts the text above its anchor
                ' point.
                Dim tmpText As New TextObj("(" & Math.Round(rNegX, 2) & "; " & Math.Round(rNegXY, 2) & ")", rNegX, rNegXY, CoordType.AxisXYScale, AlignH.Left, AlignV.Bottom)
                tmpText.ZOrder = ZOrder.B_BehindLegend : tmpText.FontSpec.Border.IsVisible = False : tmpText.FontSpec.Fill.IsVisible = False : tmpText.FontSpec.Size = 8
                gr.GraphControl.GraphPane.GraphObjList.Add(tmpText)
                tmpText = New TextObj("(" & Math.Round(rPosX, 2) & "; " & Math.Round(rPosXY, 2) & ")", rPosX, rPosXY, CoordType.AxisXYScale, AlignH.Left, AlignV.Bottom)
                tmpText.ZOrder = ZOrder.B_BehindLegend : tmpText.FontSpec.Border.IsVisible = False : tmpText.FontSpec.Fill.IsVisible = False : tmpText.FontSpec.Size = 8
                gr.GraphControl.GraphPane.GraphObjList.Add(tmpText)
            End If

            ' Sets the visibility of every TextObj in the pane to follow gr.checkBox1, including
            ' labels left by earlier calls. The inner Try keeps a failure in this loop from
            ' skipping anything else, since the method ends here anyway.
            Try
                For Each tmpObj As GraphObj In gr.GraphControl.GraphPane.GraphObjList
                    If TypeOf tmpObj Is TextObj Then tmpObj.IsVisible = gr.checkBox1.Checked
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub
End Class
