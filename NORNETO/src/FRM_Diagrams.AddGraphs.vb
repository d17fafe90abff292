Imports ZedGraph
Imports correlationControl

Partial Public Class FRM_Diagrams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds one or more curves for diagram diag and result type to gr, then labels the lowest and
    ''' highest tracked points. type is matched against lstr entries. dsIndex, stIndex and elIndex
    ''' of -1 mean "use the current selection"; any other value limits that loop to the one index
    ''' given. Any exception ends the drawing silently through the outer Catch, and curves added
    ''' before it stay on the chart.
    ''' </summary>
    Sub addGraphs(ByRef gr As correlationControl.CorrelationValuePicker, ByVal diag As String, ByVal type As String, Optional ByVal widthFactor As Double = 1, Optional ByVal dsIndex As Integer = -1, Optional ByVal stIndex As Integer = -1, Optional ByVal elIndex As Integer = -1)
        'type = "Menv" | "Venv" | "Mmax" | "Mmin" | "R" | "RCapMIN" | "RCapSTR" | "Wpres" | "Spress" |"Net" | "Dx" | "SigmaV" | "SigmaVt"
        '       "Wsoil" | "Wnet" | "Wpresl" | "Wpresr" 

        Try
            ' Two trackers run side by side. min/max with minx/maxx is the primary pair.
            ' minx2/maxx2 with minx1/maxx1 is the secondary pair for right-wall curves, the
            ' right-wall settlement curve and the Mmax curve. What a pair holds depends on the
            ' branch. In stage diagrams min is the value and minx the stage. In profile diagrams
            ' minx is the extreme x value and min the elevation where it occurs.
            Dim min, max As Double

            ' 9.9999999999 * 10^10 is 99,999,999,999, about 1e11. Any real result replaces it on
            ' the first comparison. The check at the end uses 9.9e10, which lies below this start
            ' value, so a pair still at its start value never gets a label.
            min = 9.9999999999 * (10 ^ (+10))
            ' A single value can move both ends of the pair, because the two tests in each branch
            ' are separate Ifs and not an If/Else. Example: if the first value read is -3.2, it is
            ' below the min start and above this max start. So min and max both become -3.2, and
            ' their x partners both take that point's position. After that, later values can only
            ' push min lower or max higher.
            max = -(9.9999999999 * (10 ^ (+10)))

            ' In every branch minx and min are assigned in the same If block, and so are maxx and
            ' max. The x and y of each primary label therefore always come from one plotted point.
            ' The start values stay only when no branch of this call reaches the primary pair at
            ' all.
            Dim minx, maxx As Double
            minx = 9.9999999999 * (10 ^ (+10))
            maxx = -(9.9999999999 * (10 ^ (+10)))

            ' minx1 and maxx1 hold the x position, and minx2 and maxx2 hold the value, of the
            ' secondary pair. The labels at the end read them in that order, so a new branch that
            ' feeds this pair has to assign them the same way.
            Dim minx1, maxx1 As Double
            ' minx1 and minx2 are always assigned in the same If block, and so are maxx1 and
            ' maxx2. Only right-wall safety factors, the right-wall settlement curve and the Mmax
            ' curve move them off their start values.
            minx1 = 9.9999999999 * (10 ^ (+10))
            maxx1 = -(9.9999999999 * (10 ^ (+10)))

            ' The end-of-call test reads minx2 and maxx2 only. Diagrams whose branches never touch
            ' this pair, such as M, V and the pressure diagrams, leave both at their start values
            ' and get no secondary labels.
            Dim minx2, maxx2 As Double
            minx2 = 9.9999999999 * (10 ^ (+10))
            maxx2 = -(9.9999999999 * (10 ^ (+10)))

            'the envelope is added only once
            Dim envelopeAdded As Boolean
            ' This flag is local to one call. Each nested addGraphs call starts with its own
            ' False, so "once" holds per call, not per chart.
            envelopeAdded = False

            'description: add 1 or more graphs to the Zedgraph object

            'getting all input data

            Dim dsCollection As Collection
            ' Holds the stage indices chosen for display. Both stage loops iterate it, and each
            ' one checks every index against the current section's Stages bounds before using it.
            ' The safety-factor and Dx.Max branches do not read it and plot every stage of the
            ' section.
            Dim stCollection As Collection
            ' Holds the element indices. The element loop and the stage/element loop each filter
            ' them against MyWall bounds or supportExists. The two Dx.Max diagrams ignore this
            ' collection and call selectedElements themselves.
            Dim elCollection As Collection

            'setting arrays
            Dim MenvPosEL() As Double
            ' These are declared once for the whole call. Each envelope pass reallocates them with
            ' ReDim and no Preserve, so every element's outline gets its own array and the
            ' previous element's outline data are not overwritten.
            Dim MenvNegEL() As Double

            ' In the Mmin/Mmax branch Min_ holds the stage indices (x) and Max_ the moment values
            ' (y).
            Dim Min_() As Double
            Dim Max_() As Double

            'arrays for results (graph values)
            Dim GraphAsse() As Double
            ' GraphAsse and GraphDato are used only by the settlement branch: GraphAsse holds X
            ' and GraphDato the negated settlement.
            Dim GraphDato() As Double

            'variables to draw a graph and additional traces
            Dim myCurveColor As System.Drawing.Color
            ' Set for each curve group from generateCurveSymbol. Only the single-point marker
            ' curves receive it. The main outline curves never set Symbol.
            Dim myCurveSymbol As SymbolType
            ' n holds the section S that divides every Net Support result. It is set per stage.
            Dim n As Double

            'selecting design sections
            If dsIndex = -1 Then
                ' The nested envelope calls pass no indices, so they always take this path and
                ' follow the current on-screen selection, not the indices of the calling pass.
                dsCollection = selectedDesignSections()
            Else
                ' The all-pressures branch relies on this path. It passes d, ix and el, so each of
                ' its nested calls draws at most one section, stage and element.
                dsCollection = New Collection
                ' A single given index is wrapped in a one-item Collection, so the loops below run
                ' the same way in both cases. Items are read back as Integer by For Each.
                dsCollection.Add(dsIndex)
            End If

            ' A given stage index outside the current section's Stages bounds draws nothing,
            ' because both stage loops test the bounds before using an index.
            If stIndex = -1 Then
                stCollection = selectedStages()
            Else
                stCollection = New Collection
                stCollection.Add(stIndex)
            End If

            ' A given element index still passes through the element filters below. An index
            ' outside MyWall, or a support index that fails supportExists, draws nothing.
            If elIndex = -1 Then
                elCollection = selectedElements()
            Else
                elCollection = New Collection
                elCollection.Add(elIndex)
            End If

            'resetting axis type
            graph.graphControl.GraphPane.XAxis.Type = AxisType.Linear

            'resetting bands
            gr.showEnvelope.Enabled = False
            ' Both options start disabled on every call. Only the envelope, capacity and V
            ' branches switch them back on, so for every other type they stay greyed out.
            gr.fillEnvelope.Enabled = False

            'enabling markers option only for some diagrams
            Select Case diag
                ' Only these two diagrams leave the marker option to the user. Their Enabled state
                ' is set, but Checked is left as the user had it.
                Case lstr(2300)
                    ' Nested calls pass lstr(2300) as diag, so they also take this case and leave
                    ' the marker box enabled on the chart they draw into.
                    gr.chkShowMarkers.Enabled = True

                Case lstr(2350) ' Net Support
                    ' Net Support keeps the user's choice. Most of its branches also test
                    ' ShowMyMarks, so markers can still appear with the box unticked.
                    gr.chkShowMarkers.Enabled = True

                Case Else
                    ' Every diagram except lstr(2300) and Net Support has the box forced checked
                    ' and locked. Branches that test chkShowMarkers.Checked therefore always draw
                    ' markers for those diagrams.
                    gr.chkShowMarkers.Checked = True
                    ' The box is ticked and then disabled, so it stays ticked and locked until a
                    ' later call for lstr(2300) or Net Support enables it again.
                    gr.chkShowMarkers.Enabled = False
            End Select

            'generating graphs
            For Each d As Integer In dsCollection 'for each design section

                ' The stage-based safety factor branches (this one and the five after it) plot one
                ' point per stage that has a result, with the stage index as x and the factor as
                ' y.
                If type = lstr(2323) Then '"Fs-Hyd" ------------------------------------------------
                    ' This is an upper bound, not a count. A section with 5 stages gives 4, and
                    ' both loops below run ix from 0 to 4.
                    Dim lenghtx As Integer
                    ' StagesR is read with the bounds of Stages in the right-wall loop. The right
                    ' wall must therefore have at least as many stages as the left.
                    lenghtx = DesignSections(d).Stages.GetUpperBound(0)

                    ' The Nothing initializer runs again on every design-section pass, so the
                    ' IsNot Nothing test below reports only on the current section. ReDim Preserve
                    ' on a Nothing array simply allocates it.
                    Dim fshyd() As Double = Nothing
                    Dim ascisse() As Double = Nothing

                    ' The right wall has its own arrays, so filling them does not touch the data
                    ' already handed to the left-wall curve.
                    Dim fshydR() As Double = Nothing
                    Dim ascisseR() As Double = Nothing

                    ' The loop reads every stage of the section and ignores stCollection, so the
                    ' stage selection has no effect on safety-factor diagrams.
                    For ix = 0 To lenghtx
                        If DesignSections(d).Stages(ix).FShydIsCalculated Then
                            ' ReDim Preserve grows both arrays up to the current stage index and
                            ' keeps the earlier entries. The array index therefore always equals
                            ' the stage number, and the last element is the last stage with a
                            ' result.
                            ReDim Preserve fshyd(ix)
                            ReDim Preserve ascisse(ix)
                            ' Example: four stages, all calculated, with factors 1.8, 1.5, 2.1 and
                            ' 1.6. The minimum is 1.5 at stage 1 and the maximum 2.1 at stage 2,
                            ' so the primary labels read (1; 1.5) and (2; 2.1) when no other
                            ' section feeds the pair.
                            fshyd(ix) = DesignSections(d).Stages(ix).FShyd
                            ascisse(ix) = ix
                            'searching for min and max values
                            If fshyd(ix) < min Then
                                ' The tests are strict, so on a tie the earlier stage keeps the
                                ' label. Equal minima at stages 1 and 3 leave minx at 1. The pair
                                ' is shared by every design section of the call, so with several
                                ' sections the label marks the overall extreme.
                                minx = ascisse(ix)
                                min = fshyd(ix)
                            End If
                            If fshyd(ix) > max Then
                                maxx = ascisse(ix)
                                max = fshyd(ix)
                            End If
                        End If
                    Next
                    ' This variable is reused for the right-wall curve. The left curve has already
                    ' been passed to gr.addCurve before the variable is reassigned.
                    Dim newCurve As GraphCurve = Nothing
                    ' ascisse stays Nothing when no stage has a calculated factor. In that case no
                    ' left-wall curve is added and the primary labels stay unset.
                    If ascisse IsNot Nothing Then
                        ' Stage -1 and element -1 go to generateCurveString, so the legend text
                        ' names only the design section. generateCurveColor is called once for
                        ' each curve.
                        newCurve = New GraphCurve("FS-HYD " & generateCurveString(d, -1, -1, True), generateCurveColor(), ascisse, fshyd)
                        ' Safety-factor curves use curveWidth alone. widthFactor is not applied
                        ' anywhere in these stage branches.
                        newCurve.Width = curveWidth
                        newCurve.Symbol = SymbolType.Circle
                        newCurve.ShowMarker = True
                        ' Main curves go through the one-argument addCurve, while fill lines and
                        ' marker points use the overload with False.
                        gr.addCurve(newCurve)
                    End If

                    ' VB And evaluates both sides, so MyWall.Length is read even when UseRightWall
                    ' is False. Right-wall factors feed the secondary pair, which gives them their
                    ' own extreme labels.
                    If DesignSections(d).UseRightWall And DesignSections(d).MyWall.Length > 1 Then
                        ' The loop bound is the left wall's upper bound, reused here for StagesR.
                        For ix = 0 To lenghtx
                            If DesignSections(d).StagesR(ix).FShydIsCalculated Then
                                ReDim Preserve fshydR(ix)
                                ReDim Preserve ascisseR(ix)
                                fshydR(ix) = DesignSections(d).StagesR(ix).FShyd
                                ascisseR(ix) = ix
                                'searching for min and max values
                                If fshydR(ix) < minx2 Then
                                    ' minx1 takes the stage number and minx2 the factor, the order
                                    ' in which the secondary labels read them.
                                    minx1 = ascisseR(ix)
                                    minx2 = fshydR(ix)
                                End If
                                If fshydR(ix) > maxx2 Then
                                    maxx1 = ascisseR(ix)
                                    maxx2 = fshydR(ix)
                                End If
                            End If
                        Next
                        If ascisseR IsNot Nothing Then
                            ' The legend text is the same as the left-wall curve's. Only the curve
                            ' colour can tell the two walls apart.
                            newCurve = New GraphCurve("FS-HYD " & generateCurveString(d, -1, -1, True), generateCurveColor(), ascisseR, fshydR)
                            ' The width, circle symbol and markers match the left curve. Only the
                            ' data and the colour call differ.
                            newCurve.Width = curveWidth
                            newCurve.Symbol = SymbolType.Circle
                            newCurve.ShowMarker = True
                            gr.addCurve(newCurve)
                        End If
                    End If

                    ' Titles are set on every design-section pass, and the last section processed
                    ' leaves the final text.
                    gr.GraphTitle = lstr(2018) '"FS-Hydraulic Heave"
                    ' Every safety-factor branch uses the same stage X title, lstr(2020). The
                    ' support and Mmin/Mmax curves use it too.
                    gr.XAxisTitle = lstr(2020) '" Stages  (#)"
                    gr.YAxisTitle = lstr(2019) '" FS-Hydraulic Heave"


                ElseIf type = lstr(2324) Then '"Fs-Toe Minimum" ------------------------------------
                    ' This branch is built like the hydraulic-heave branch. It adds one point per
                    ' stage that passes the flag test, feeds the primary pair from the left wall
                    ' and the secondary pair from the right wall.
                    Dim lenghtx As Integer
                    lenghtx = DesignSections(d).Stages.GetUpperBound(0)

                    Dim toe() As Double = Nothing
                    Dim ascisse() As Double = Nothing

                    Dim toeR() As Double = Nothing
                    Dim ascisseR() As Double = Nothing

                    For ix = 0 To lenghtx
                        ' A left-wall stage is plotted here only when UseConventional is True for
                        ' it. No separate calculated flag is checked.
                        If DesignSections(d).Stages(ix).UseConventional Then
                            ReDim Preserve toe(ix)
                            ReDim Preserve ascisse(ix)
                            ' ToeFS is plotted exactly as stored, with no scaling and no division
                            ' by S.
                            toe(ix) = DesignSections(d).Stages(ix).ToeFS
                            ascisse(ix) = ix
                            'searching for min and max values
                            If toe(ix) < min Then
                                minx = ascisse(ix)
                                min = toe(ix)
                            End If
                            If toe(ix) > max Then
                                maxx = ascisse(ix)
                                max = toe(ix)
                            End If
                        End If
                    Next
                    Dim newCurve As GraphCurve = Nothing
                    If ascisse IsNot Nothing Then
                        ' The legend prefix FS-ToeMin is followed by the section string. The
                        ' right-wall curve below uses the same prefix.
                        newCurve = New GraphCurve("FS-ToeMin " & generateCurveString(d, -1, -1, True), generateCurveColor(), ascisse, toe)
                        newCurve.Width = curveWidth
                        newCurve.Symbol = SymbolType.Circle
                        newCurve.ShowMarker = True
                        gr.addCurve(newCurve)
                    End If

                    ' Right-wall toe factors are read only when a second wall exists and is in
                    ' use. They update the secondary pair.
                    If DesignSections(d).UseRightWall And DesignSections(d).MyWall.Length > 1 Then
                        For ix = 0 To lenghtx
                            ' Each StagesR entry needs its own UseConventional flag. The left
                            ' wall's flag at the same index is not consulted.
                            If DesignSections(d).StagesR(ix).UseConventional Then
                                ReDim Preserve toeR(ix)
                                ReDim Preserve ascisseR(ix)
                                toeR(ix) = DesignSections(d).StagesR(ix).ToeFS
                                ascisseR(ix) = ix
                                'searching for min and max values
                                If toeR(ix) < minx2 Then
                                    ' The right-wall minimum goes to the secondary pair, with the
                                    ' stage in minx1 and the factor in minx2.
                                    minx1 = ascisseR(ix)
                                    minx2 = toeR(ix)
                                End If
                                If toeR(ix) > maxx2 Then
                                    maxx1 = ascisseR(ix)
                                    maxx2 = toeR(ix)
                                End If
                            End If
                        Next
                        If ascisseR IsNot Nothing Then
                            newCurve = New GraphCurve("FS-ToeMin " & generateCurveString(d, -1, -1, True), generateCurveColor(), ascisseR, toeR)
                            newCurve.Width = curveWidth
                            newCurve.Symbol = SymbolType.Circle
                            newCurve.ShowMarker = True
                            gr.addCurve(newCurve)
                        End If
                    End If

                    ' The title and Y title come from lstr, and the X title is the shared stage
                    ' title.
                    gr.GraphTitle = lstr(2021) '"FS-ToeMin"
                    gr.XAxisTitle = lstr(2020) '" Stages  (#)"
                    gr.YAxisTitle = lstr(2022) '" FS-ToeMin"


                ElseIf type = lstr(2325) Then '"Fs-Toe Passive" -----------------------------------------
                    ' The passive branch repeats the toe structure but selects stages on two flags
                    ' instead of one.
                    Dim lenghtx As Integer
                    lenghtx = DesignSections(d).Stages.GetUpperBound(0)

                    Dim toePas() As Double = Nothing
                    Dim ascisse() As Double = Nothing

                    Dim toePasR() As Double = Nothing
                    Dim ascisseR() As Double = Nothing

                    For ix = 0 To lenghtx
                        ' VB And does not short-circuit, so Use_FS_PAS is read even when
                        ' UseConventional is False. The stage counts only when both are True.
                        If DesignSections(d).Stages(ix).UseConventional And DesignSections(d).Stages(ix).Use_FS_PAS Then
                            ReDim Preserve toePas(ix)
                            ReDim Preserve ascisse(ix)
                            ' Example: stages 0 and 1 with passive factors 1.40 and 1.25. The
                            ' minimum label reads (1; 1.25) and the maximum label (0; 1.4).
                            toePas(ix) = DesignSections(d).Stages(ix).ToeFSpas
                            ascisse(ix) = ix
                            'searching for min and max values
                            If toePas(ix) < min Then
                                minx = ascisse(ix)
                                min = toePas(ix)
                            End If
                            If toePas(ix) > max Then
                                maxx = ascisse(ix)
                                max = toePas(ix)
                            End If
                        End If
                    Next
                    Dim newCurve As GraphCurve = Nothing
                    If ascisse IsNot Nothing Then
                        ' The legend prefix is FS-ToePas, and the right-wall curve repeats it.
                        newCurve = New GraphCurve("FS-ToePas " & generateCurveString(d, -1, -1, True), generateCurveColor(), ascisse, toePas)
                        newCurve.Width = curveWidth
                        newCurve.Symbol = SymbolType.Circle
                        newCurve.ShowMarker = True
                        gr.addCurve(newCurve)
                    End If

                    ' The right-wall passive factor needs the same two flags on the StagesR entry
                    ' as the left wall needs on Stages.
                    If DesignSections(d).UseRightWall And DesignSections(d).MyWall.Length > 1 Then
                        For ix = 0 To lenghtx
                            If DesignSections(d).StagesR(ix).UseConventional And DesignSections(d).StagesR(ix).Use_FS_PAS Then
                                ReDim Preserve toePasR(ix)
                                ReDim Preserve ascisseR(ix)
                                ' ToeFSpas is read from the right-wall stage at the same index as
                                ' on the left.
                                toePasR(ix) = DesignSections(d).StagesR(ix).ToeFSpas
                                ascisseR(ix) = ix
                                'searching for min and max values
                                If toePasR(ix) < minx2 Then
                                    ' Right-wall passive extremes update only the secondary pair,
                                    ' so the left-wall primary labels are left as they were.
                                    minx1 = ascisseR(ix)
                                    minx2 = toePasR(ix)
                                End If
                                If toePasR(ix) > maxx2 Then
                                    maxx1 = ascisseR(ix)
                                    maxx2 = toePasR(ix)
                                End If
                            End If
                        Next
                        If ascisseR IsNot Nothing Then
                            newCurve = New GraphCurve("FS-ToePas " & generateCurveString(d, -1, -1, True), generateCurveColor(), ascisseR, toePasR)
                            newCurve.Width = curveWidth
                            newCurve.Symbol = SymbolType.Circle
                            newCurve.ShowMarker = True
                            gr.addCurve(newCurve)
                        End If
                    End If

                    ' The titles are set from lstr on every design-section pass.
                    gr.GraphTitle = lstr(2023) '"FS-ToePassive"
                    gr.XAxisTitle = lstr(2020) '" Stages  (#)"
                    gr.YAxisTitle = lstr(2024) '" FS-ToePassive"

                ElseIf type = lstr(2326) Then '"Fs-Toe Rotational" -------------------------------------------
                    ' The rotational branch selects stages that have both UseConventional and
                    ' Use_FS_ROT set.
                    Dim lenghtx As Integer
                    lenghtx = DesignSections(d).Stages.GetUpperBound(0)

                    Dim toeRot() As Double = Nothing
                    Dim ascisse() As Double = Nothing

                    Dim toeRotR() As Double = Nothing
                    Dim ascisseR() As Double = Nothing

                    For ix = 0 To lenghtx
                        ' Both flags are evaluated because VB And does not short-circuit. A stage
                        ' is plotted only when both are True.
                        If DesignSections(d).Stages(ix).UseConventional And DesignSections(d).Stages(ix).Use_FS_ROT Then
                            ReDim Preserve toeRot(ix)
                            ReDim Preserve ascisse(ix)
                            ' ToeFSrot is plotted as stored. Example: factors 2.2 and 1.9 at
                            ' stages 2 and 4 put the minimum label at (4; 1.9).
                            toeRot(ix) = DesignSections(d).Stages(ix).ToeFSrot
                            ascisse(ix) = ix
                            'searching for min and max values
                            If toeRot(ix) < min Then
                                minx = ascisse(ix)
                                min = toeRot(ix)
                            End If
                            If toeRot(ix) > max Then
                                maxx = ascisse(ix)
                                max = toeRot(ix)
                            End If
                        End If
                    Next
                    Dim newCurve As GraphCurve = Nothing
                    If ascisse IsNot Nothing Then
                        ' The legend prefix is FS-ToeRot, with no stage or element in the curve
                        ' string.
                        newCurve = New GraphCurve("FS-ToeRot " & generateCurveString(d, -1, -1, True), generateCurveColor(), ascisse, toeRot)
                        newCurve.Width = curveWidth
                        newCurve.Symbol = SymbolType.Circle
                        newCurve.ShowMarker = True
                        gr.addCurve(newCurve)
                    End If

                    ' Right-wall rotational factors feed the secondary pair, like every other
                    ' right-wall factor.
                    If DesignSections(d).UseRightWall And DesignSections(d).MyWall.Length > 1 Then

                        For ix = 0 To lenghtx
                            If DesignSections(d).StagesR(ix).UseConventional And DesignSections(d).StagesR(ix).Use_FS_ROT Then
                                ReDim Preserve toeRotR(ix)
                                ReDim Preserve ascisseR(ix)
                                ' The right-wall rotational factor is read from StagesR at the
                                ' same stage index.
                                toeRotR(ix) = DesignSections(d).StagesR(ix).ToeFSrot
                                ascisseR(ix) = ix
                                'searching for min and max values
                                If toeRotR(ix) < minx2 Then
                                    ' The secondary pair takes the right-wall minimum: stage in
                                    ' minx1, factor in minx2.
                                    minx1 = ascisseR(ix)
                                    minx2 = toeRotR(ix)
                                End If
                                If toeRotR(ix) > maxx2 Then
                                    maxx1 = ascisseR(ix)
                                    maxx2 = toeRotR(ix)
                                End If
                            End If
                        Next
                        If ascisseR IsNot Nothing Then
                            newCurve = New GraphCurve("FS-ToeRot " & generateCurveString(d, -1, -1, True), generateCurveColor(), ascisseR, toeRotR)
                            newCurve.Width = curveWidth
                            newCurve.Symbol = SymbolType.Circle
                            newCurve.ShowMarker = True
                            gr.addCurve(newCurve)
                        End If
                    End If
                    ' The X title is again the shared stage title, lstr(2020).
                    gr.GraphTitle = lstr(2025) '"FS-ToeRotational"
                    gr.XAxisTitle = lstr(2020) '" Stages  (#)"
                    gr.YAxisTitle = lstr(2026) '" FS-ToeRotational"

                ElseIf type = lstr(2327) Then '"Fs-Toe Embedment" ------------------------------------------
                    ' The embedment branch selects stages that have both UseConventional and
                    ' Use_FS_Embed set.
                    Dim lenghtx As Integer
                    lenghtx = DesignSections(d).Stages.GetUpperBound(0)

                    Dim toeEmb() As Double = Nothing
                    Dim ascisse() As Double = Nothing

                    Dim toeEmbR() As Double = Nothing
                    Dim ascisseR() As Double = Nothing

                    For ix = 0 To lenghtx
                        ' Both flags are evaluated in full, and the stage is plotted only when
                        ' both are True.
                        If DesignSections(d).Stages(ix).UseConventional And DesignSections(d).Stages(ix).Use_FS_Embed Then
                            ReDim Preserve toeEmb(ix)
                            ReDim Preserve ascisse(ix)
                            ' ToeFSembed is plotted without scaling. Example: 1.6 at stage 0 and
                            ' 1.3 at stage 3 give the minimum label (3; 1.3).
                            toeEmb(ix) = DesignSections(d).Stages(ix).ToeFSembed
                            ascisse(ix) = ix
                            'searching for min and max values
                            If toeEmb(ix) < min Then
                                minx = ascisse(ix)
                                min = toeEmb(ix)
                            End If
                            If toeEmb(ix) > max Then
                                maxx = ascisse(ix)
                                max = toeEmb(ix)
                            End If
                        End If
                    Next
                    Dim newCurve As GraphCurve = Nothing
                    If ascisse IsNot Nothing Then
                        ' The legend prefix here is FS-ToeLength.
                        newCurve = New GraphCurve("FS-ToeLength " & generateCurveString(d, -1, -1, True), generateCurveColor(), ascisse, toeEmb)
                        newCurve.Width = curveWidth
                        newCurve.Symbol = SymbolType.Circle
                        newCurve.ShowMarker = True
                        gr.addCurve(newCurve)
                    End If

                    ' Right-wall embedment factors feed the secondary pair. Their legend text
                    ' matches the left-wall curve.
                    If DesignSections(d).UseRightWall And DesignSections(d).MyWall.Length > 1 Then
                        For ix = 0 To lenghtx
                            If DesignSections(d).StagesR(ix).UseConventional And DesignSections(d).StagesR(ix).Use_FS_Embed Then
                                ReDim Preserve toeEmbR(ix)
                                ReDim Preserve ascisseR(ix)
                                ' The right-wall embedment factor is read at the same stage index.
                                toeEmbR(ix) = DesignSections(d).StagesR(ix).ToeFSembed
                                ascisseR(ix) = ix
                                'searching for min and max values
                                If toeEmbR(ix) < minx2 Then
                                    ' The right-wall minimum goes to minx1 (stage) and minx2
                                    ' (factor).
                                    minx1 = ascisseR(ix)
                                    minx2 = toeEmbR(ix)
                                End If
                                If toeEmbR(ix) > maxx2 Then
                                    maxx1 = ascisseR(ix)
                                    maxx2 = toeEmbR(ix)
                                End If
                            End If
                        Next
                        If ascisseR IsNot Nothing Then
                            newCurve = New GraphCurve("FS-ToeLength " & generateCurveString(d, -1, -1, True), generateCurveColor(), ascisseR, toeEmbR)
                            newCurve.Width = curveWidth
                            newCurve.Symbol = SymbolType.Circle
                            newCurve.ShowMarker = True
                            gr.addCurve(newCurve)
                        End If
                    End If

                    ' The titles are replaced on every design-section pass, so the last section
                    ' leaves the final text.
                    gr.GraphTitle = lstr(2027) '"FS-ToeEmbedment"
                    gr.XAxisTitle = lstr(2020) '" Stages  (#)"
                    gr.YAxisTitle = lstr(2028) '" FS-ToeEmbedment"

                ElseIf type = lstr(2328) Then '"Fs-Toe Mobilization" ------------------------------------
                    ' The mobilization branch keeps the same one-point-per-stage layout as the
                    ' other toe diagrams.
                    Dim lenghtx As Integer
                    lenghtx = DesignSections(d).Stages.GetUpperBound(0)

                    Dim toeMob() As Double = Nothing
                    Dim ascisse() As Double = Nothing

                    Dim toeMobR() As Double = Nothing
                    Dim ascisseR() As Double = Nothing

                    For ix = 0 To lenghtx
                        ' Mobilization is selected by UseSprings, whereas the other toe diagrams
                        ' test UseConventional.
                        If DesignSections(d).Stages(ix).UseSprings Then
                            ReDim Preserve toeMob(ix)
                            ReDim Preserve ascisse(ix)
                            ' ToeFS_Mob is plotted as stored. Example: 1.1 at stage 1 and 1.4 at
                            ' stage 2 give the labels (1; 1.1) and (2; 1.4).
                            toeMob(ix) = DesignSections(d).Stages(ix).ToeFS_Mob
                            ascisse(ix) = ix
                            'searching for min and max values
                            If toeMob(ix) < min Then
                                minx = ascisse(ix)
                                min = toeMob(ix)
                            End If
                            If toeMob(ix) > max Then
                                maxx = ascisse(ix)
                                max = toeMob(ix)
                            End If
                        End If
                    Next
                    Dim newCurve As GraphCurve = Nothing
                    If ascisse IsNot Nothing Then
                        ' The legend prefix is FS-ToeMob.
                        newCurve = New GraphCurve("FS-ToeMob " & generateCurveString(d, -1, -1, True), generateCurveColor(), ascisse, toeMob)
                        newCurve.Width = curveWidth
                        newCurve.Symbol = SymbolType.Circle
                        newCurve.ShowMarker = True
                        gr.addCurve(newCurve)
                    End If

                    ' Right-wall mobilization values come from StagesR at the same stage index.
                    If DesignSections(d).UseRightWall And DesignSections(d).MyWall.Length > 1 Then
                        For ix = 0 To lenghtx
                            ' A right-wall stage needs UseSprings on its own StagesR entry.
                            If DesignSections(d).StagesR(ix).UseSprings Then
                                ReDim Preserve toeMobR(ix)
                                ReDim Preserve ascisseR(ix)
                                toeMobR(ix) = DesignSections(d).StagesR(ix).ToeFS_Mob
                                ascisseR(ix) = ix
                                'searching for min and max values
                                If toeMobR(ix) < minx2 Then
                                    ' Right-wall mobilization extremes feed the secondary pair.
                                    minx1 = ascisseR(ix)
                                    minx2 = toeMobR(ix)
                                End If
                                If toeMobR(ix) > maxx2 Then
                                    maxx1 = ascisseR(ix)
                                    maxx2 = toeMobR(ix)
                                End If
                            End If
                        Next
                        If ascisseR IsNot Nothing Then
                            newCurve = New GraphCurve("FS-ToeMob " & generateCurveString(d, -1, -1, True), generateCurveColor(), ascisseR, toeMobR)
                            newCurve.Width = curveWidth
                            newCurve.Symbol = SymbolType.Circle
                            newCurve.ShowMarker = True
                            gr.addCurve(newCurve)
                        End If
                    End If

                    ' The titles are set from lstr, with the shared stage X title.
                    gr.GraphTitle = lstr(2029) '"FS-ToeMobilization"
                    gr.XAxisTitle = lstr(2020) '" Stages  (#)"
                    gr.YAxisTitle = lstr(2030) '" FS-ToeMobilization"

                ElseIf type = lstr(2329) Then '"Fs-Basal"--------------------------------------------------
                    ' The basal branch keeps the same stage layout, with the left wall on the
                    ' primary pair and the right wall on the secondary pair.
                    Dim lenghtx As Integer
                    lenghtx = DesignSections(d).Stages.GetUpperBound(0)

                    Dim Basal() As Double = Nothing
                    Dim ascisse() As Double = Nothing

                    Dim BasalR() As Double = Nothing
                    Dim ascisseR() As Double = Nothing

                    For ix = 0 To lenghtx
                        ' Basal stability is gated by its own calculated flag, independent of the
                        ' method flags used by the toe diagrams.
                        If DesignSections(d).Stages(ix).FS_BasalIsCalculated Then
                            ReDim Preserve Basal(ix)
                            ReDim Preserve ascisse(ix)
                            ' FS_BasalStability is plotted as stored. Example: 3.0 at stage 0 and
                            ' 2.4 at stage 1 give the minimum label (1; 2.4).
                            Basal(ix) = DesignSections(d).Stages(ix).FS_BasalStability
                            ascisse(ix) = ix
                            'searching for min and max values
                            If Basal(ix) < min Then
                                minx = ascisse(ix)
                                min = Basal(ix)
                            End If
                            If Basal(ix) > max Then
                                maxx = ascisse(ix)
                                max = Basal(ix)
                            End If
                        End If
                    Next
                    Dim newCurve As GraphCurve = Nothing
                    If ascisse IsNot Nothing Then
                        ' The legend prefix is FS Basal, written with a space rather than a dash.
                        newCurve = New GraphCurve("FS Basal " & generateCurveString(d, -1, -1, True), generateCurveColor(), ascisse, Basal)
                        newCurve.Width = curveWidth
                        newCurve.Symbol = SymbolType.Circle
                        newCurve.ShowMarker = True
                        gr.addCurve(newCurve)
                    End If

                    ' Right-wall basal values update the secondary pair and get their own labels.
                    If DesignSections(d).UseRightWall And DesignSections(d).MyWall.Length > 1 Then
                        For ix = 0 To lenghtx
                            ' Each right-wall stage needs its own FS_BasalIsCalculated flag.
                            If DesignSections(d).StagesR(ix).FS_BasalIsCalculated Then
                                ReDim Preserve BasalR(ix)
                                ReDim Preserve ascisseR(ix)
                                BasalR(ix) = DesignSections(d).StagesR(ix).FS_BasalStability
                                ascisseR(ix) = ix
                                'searching for min and max values
                                If BasalR(ix) < minx2 Then
                                    ' Right-wall basal values feed minx1/minx2 and maxx1/maxx2.
                                    minx1 = ascisseR(ix)
                                    minx2 = BasalR(ix)
                                End If
                                If BasalR(ix) > maxx2 Then
                                    maxx1 = ascisseR(ix)
                                    maxx2 = BasalR(ix)
                                End If
                            End If
                        Next
                        If ascisseR IsNot Nothing Then
                            newCurve = New GraphCurve("FS Basal " & generateCurveString(d, -1, -1, True), generateCurveColor(), ascisseR, BasalR)
                            newCurve.Width = curveWidth
                            newCurve.Symbol = SymbolType.Circle
                            newCurve.ShowMarker = True
                            gr.addCurve(newCurve)
                        End If
                    End If

                    ' The titles come from lstr, with the shared stage X title.
                    gr.GraphTitle = lstr(2031) '"FS-Basal"
                    gr.XAxisTitle = lstr(2020) '" Stages  (#)"
                    gr.YAxisTitle = lstr(2032) '" FS-Basal"

                ElseIf type = lstr(2342) Then
                    'Dx.Max/Hexc (%)---------------------------------------------------------
                    Dim elCollection1 As Collection
                    ' This reads the element selection even when elIndex was passed, so a
                    ' single-element call still draws every selected wall.
                    elCollection1 = selectedElements()
                    ' The initializer runs on every design-section pass, so first_time is True
                    ' again for the first element of each section.
                    Dim first_time As Boolean = True
                    ' This variable is passed to addClough for both walls of the section. It has
                    ' no initializer, and a VB local declared inside a loop without one keeps its
                    ' value from the previous pass, so its value carries over between design
                    ' sections.
                    Dim max_me As MODgraphs.GraphSetting


                    For Each el As Integer In elCollection1
                        ' Element 0 takes the left-wall stages. Element 1 takes StagesR only when
                        ' the right wall is in use. Any other index adds nothing.
                        If el = 0 Then
                            ' The call here passes True. The Dx.Max branch below passes False, and
                            ' that flag is the only difference between the two calls.
                            addClough(gr, DesignSections(d).Stages, DesignSections(d).ProjectInfo, True, max_me, first_time, DesignSections(d).MyInfo)
                        ElseIf el = 1 And DesignSections(d).UseRightWall = True Then
                            ' The right wall goes through the same call with StagesR. ProjectInfo
                            ' and MyInfo belong to the section and are shared by both walls.
                            addClough(gr, DesignSections(d).StagesR, DesignSections(d).ProjectInfo, True, max_me, first_time, DesignSections(d).MyInfo)
                        End If

                        ' first_time is cleared after the first selected element even when that
                        ' element added nothing.
                        first_time = False
                    Next

                    ' The log axis is set after the curves are added. The reset to linear at the
                    ' start of every call, nested calls on graph included, undoes it for the next
                    ' diagram.
                    graph.graphControl.GraphPane.XAxis.Type = AxisType.Log
                    ' The graph title and X title come from lstr. The Y title is a fixed text,
                    ' replaced just below for one language setting.
                    gr.GraphTitle = lstr(2046)
                    gr.XAxisTitle = lstr(2048)
                    gr.YAxisTitle = "Dx.Max/Hexcavation (%)"

                    ' A LangNumber of 1 replaces the title with its localized text.
                    If (LangNumber = 1) Then gr.YAxisTitle = "Dx.Max/H.scavo (%)"

                ElseIf type = lstr(2343) Then
                    'Dx.Max-----------------------------------------------------------------------
                    Dim elCollection1 As Collection
                    ' As in the ratio diagram, the element selection is read afresh, so elIndex
                    ' has no effect here.
                    elCollection1 = selectedElements()

                    ' first_time goes back to True for each design section, because the
                    ' initializer runs again on every pass.
                    Dim first_time As Boolean = True
                    Dim max_me As MODgraphs.GraphSetting

                    For Each el As Integer In elCollection1
                        If el = 0 Then
                            ' The False here is the only argument that differs from the ratio
                            ' diagram's call for the same wall.
                            addClough(gr, DesignSections(d).Stages, DesignSections(d).ProjectInfo, False, max_me, first_time, DesignSections(d).MyInfo)
                        ElseIf el = 1 And DesignSections(d).UseRightWall = True Then
                            addClough(gr, DesignSections(d).StagesR, DesignSections(d).ProjectInfo, False, max_me, first_time, DesignSections(d).MyInfo)
                        End If

                        first_time = False
                    Next

                    ' Same log axis as the ratio diagram. The Y title carries the displacement
                    ' unit UnitD.
                    graph.graphControl.GraphPane.XAxis.Type = AxisType.Log
                    gr.GraphTitle = lstr(2047)
                    ' The X title is cleared. The Y title takes the displacement unit UnitD from
                    ' the project's general info.
                    gr.XAxisTitle = ""
                    gr.YAxisTitle = "Dx.Max (" + MODprojectInfo.GeneralInfo.UnitD + ")"
                End If

                'gathering data for every selected stage
                For Each ix As Integer In stCollection
                    ' Stage indices come from the selection and can exceed this section's stage
                    ' count. Out-of-range ones are skipped, so each section plots only the stages
                    ' it has.
                    If ix >= DesignSections(d).Stages.GetLowerBound(0) And ix <= DesignSections(d).Stages.GetUpperBound(0) Then ' Non è necessario cercare fuori dal range di stages

                        ' The settlement type is tested inside the stage loop, so each selected
                        ' stage in range can add its own curves. Every other type passes through
                        ' this loop without drawing.
                        If type = lstr(2322) Then

                            ' VERTICAL SETTLEMENTS------------------------------------------------------------------------------------
                            If DesignSections(d).Stages(ix).SETTL_Calculated Then

                                Dim errore As Boolean

                                ' True only when a second wall exists and is in use. It gates
                                ' nothing but the second settlement curve.
                                errore = (DesignSections(d).MyWall.Length > 1) And DesignSections(d).UseRightWall

                                Dim lim3 As Integer
                                ' This bound is taken from SETTL_dv. SETTL_xy must have at least
                                ' as many points, or the loop fails and the outer handler ends the
                                ' drawing.
                                lim3 = DesignSections(d).Stages(ix).SETTL_dv.GetUpperBound(0)

                                ' Without Preserve, each stage gets new arrays of lim3+1 entries.
                                ' The curve added for the previous stage keeps its own data.
                                ReDim GraphAsse(lim3)
                                ReDim GraphDato(lim3)

                                'creating stage x+ curve----------------------------------------------------------------------------
                                For vi = 0 To lim3
                                    ' Settlement is negated before plotting, and the labels show
                                    ' this negated value.
                                    GraphDato(vi) = -DesignSections(d).Stages(ix).SETTL_dv(vi)
                                    ' Only the X member of each SETTL_xy point is used, as the
                                    ' horizontal position. Its Y member is not read.
                                    GraphAsse(vi) = DesignSections(d).Stages(ix).SETTL_xy(vi).X

                                    ' For this curve the primary pair is chosen by X, not by
                                    ' settlement. min and max are the settlements at the smallest
                                    ' and largest X, so the labels mark the two ends of the
                                    ' profile.
                                    If GraphAsse(vi) < minx Then
                                        ' Example: points at X = 0, 5, 10 with settlements 2, 8, 3
                                        ' give GraphDato -2, -8, -3. minx becomes 0 with min -2,
                                        ' and maxx becomes 10 with max -3, so the labels read (0;
                                        ' -2) and (10; -3). A later stage with the same end X does
                                        ' not replace them, because the tests are strict.
                                        minx = GraphAsse(vi)
                                        min = GraphDato(vi)
                                    End If

                                    If GraphAsse(vi) > maxx Then
                                        maxx = GraphAsse(vi)
                                        max = GraphDato(vi)
                                    End If
                                Next

                                Dim newCurve As GraphCurve = Nothing
                                ' The stage number goes into the legend text, so curves for
                                ' different stages can be told apart.
                                newCurve = New GraphCurve("Dz " & generateCurveString(d, ix, -1, True), generateCurveColor(), GraphAsse, GraphDato)
                                ' Settlement curves use plain curveWidth with circle markers on
                                ' every point. widthFactor is not applied.
                                newCurve.Width = curveWidth
                                newCurve.Symbol = SymbolType.Circle
                                newCurve.ShowMarker = True
                                gr.addCurve(newCurve)

                                'creating stage x- curve (if it exists)
                                If errore Then
                                    ' The right-wall bound is read separately, so the two walls
                                    ' may have different numbers of settlement points.
                                    lim3 = DesignSections(d).StagesR(ix).SETTL_dv.GetUpperBound(0)

                                    ' ReDim without Preserve allocates new arrays. The arrays
                                    ' already handed to the left-wall curve are left as they were.
                                    ReDim GraphAsse(lim3)
                                    ReDim GraphDato(lim3)

                                    For vi = 0 To lim3
                                        ' The right-wall values are negated in the same way as the
                                        ' left, so both curves share one sign convention.
                                        GraphDato(vi) = -DesignSections(d).StagesR(ix).SETTL_dv(vi)
                                        GraphAsse(vi) = DesignSections(d).StagesR(ix).SETTL_xy(vi).X

                                        ' The right-wall curve picks its extremes by settlement
                                        ' value and stores the X where they occur in minx1/maxx1.
                                        ' This is the reverse of the left-wall curve.
                                        If GraphDato(vi) < minx2 Then
                                            minx1 = GraphAsse(vi)
                                            minx2 = GraphDato(vi)
                                        End If

                                        If GraphDato(vi) > maxx2 Then
                                            maxx1 = GraphAsse(vi)
                                            maxx2 = GraphDato(vi)
                                        End If
                                    Next

                                    ' The legend text is built with the same arguments as the
                                    ' left-wall curve, so only the separate colour call tells the
                                    ' two walls apart.
                                    newCurve = New GraphCurve("Dz " & generateCurveString(d, ix, -1, True), generateCurveColor(), GraphAsse, GraphDato)
                                    newCurve.Width = curveWidth
                                    newCurve.Symbol = SymbolType.Circle
                                    newCurve.ShowMarker = True
                                    gr.addCurve(newCurve)
                                End If


                                ' These titles are set only when a stage has calculated
                                ' settlements. If none does, whatever titles the chart already had
                                ' are left in place.
                                gr.GraphTitle = lstr(2017)   '"Vertical Settlements"
                                ' X is the horizontal position of each settlement point, in UnitL.
                                gr.XAxisTitle = "X" + " " + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"
                                gr.YAxisTitle = lstr(2017) + " (" + MODprojectInfo.GeneralInfo.UnitD + ")" 'Vertical Settlements
                            End If
                        End If
                    End If
                Next

                'gathering data for every selected element
                For Each el As Integer In elCollection

                    ' And binds tighter than Or, so this reads (diag is not lstr(2303) And el lies
                    ' within MyWall) Or (diag is lstr(2303) And supportExists(d, el)). VB And and
                    ' Or evaluate every operand, so supportExists is called for every element and
                    ' the MyWall bounds are read even for the support diagram.
                    If diag <> lstr(2303) And el >= DesignSections(d).MyWall.GetLowerBound(0) And el <= DesignSections(d).MyWall.GetUpperBound(0) Or diag = lstr(2303) And supportExists(d, el) Then


                        ' Moment envelope: one outline per element from MenvN and MenvP, with
                        ' optional fill lines and markers.
                        If type = lstr(2308) Then ' M Envelope **************************************************************
                            ' The explicit reset is needed. A VB local declared inside a loop
                            ' keeps its value from the previous pass, so without it a later
                            ' element would start with True. Its first marker would then not be
                            ' made visible, and its outline label would still be hidden.
                            Dim firstOnly As Boolean
                            firstOnly = False

                            ' Stage -1 is passed because the envelope covers all stages. The
                            ' element is included, so envelopes of different elements get
                            ' different legend text.
                            Dim className As String
                            className = generateCurveString(d, -1, el, True)

                            ' One colour and one symbol are drawn per element and shared by its
                            ' outline, fill lines and markers.
                            myCurveColor = generateCurveColor()
                            myCurveSymbol = generateCurveSymbol()

                            ' Only envelope-style branches re-enable the fill option.
                            gr.fillEnvelope.Enabled = True

                            ' Alpha 100 of 255, about 39% opaque, in the curve's own hue. The fill
                            ' lines stay lighter than the outline.
                            Dim curveColor1 As System.Drawing.Color = System.Drawing.Color.FromArgb(100, myCurveColor.R, myCurveColor.G, myCurveColor.B)
                            Dim lim1 As Integer

                            ' The elevation array sets the node count. MenvN, MenvP and the other
                            ' per-node arrays are read at the same indices 0..lim1.
                            lim1 = DesignSections(d).myWall(el).EL.GetUpperBound(0)
                            ' The array has two points per node, 2*(lim1+1) entries. With lim1 =
                            ' 100 that is 202 points. MenvPosEL receives every x value and
                            ' MenvNegEL every elevation, for both halves alike.
                            ReDim MenvPosEL(lim1 * 2 + 1)
                            ReDim MenvNegEL(lim1 * 2 + 1)
                            Dim conto As Integer
                            For i As Integer = 0 To lim1
                                conto = i * 2
                                ' The left half is written backwards and the right half forwards.
                                ' One polyline therefore runs along the negative envelope from
                                ' node lim1 to node 0 and returns along the positive one. Example
                                ' with lim1 = 2: indices 0..5 hold MenvN(2), MenvN(1), MenvN(0),
                                ' MenvP(0), MenvP(1), MenvP(2), each negated and divided by S.
                                MenvPosEL(lim1 - i) = -DesignSections(d).MyWall(el).MenvN(i) / DesignSections(d).MyWall(el).S  'employing negative M here (work with P+)
                                ' The elevation is written into both halves, so each x value is
                                ' paired with the elevation of its own node.
                                MenvNegEL(lim1 - i) = DesignSections(d).MyWall(el).EL(i)
                                ' The positive envelope is negated as well, so a positive moment
                                ' plots left of the axis and a negative one right. Example:
                                ' MenvN(0) = -120, MenvP(0) = 80 and S = 2 give 60 at index lim1
                                ' and -40 at index lim1+1.
                                MenvPosEL(lim1 + i + 1) = -DesignSections(d).MyWall(el).MenvP(i) / DesignSections(d).MyWall(el).S  'employing negative M here (work with P+)
                                MenvNegEL(lim1 + i + 1) = DesignSections(d).MyWall(el).EL(i)

                                'searching for min and max values
                                If MenvPosEL(lim1 - i) < minx Then
                                    ' Across the whole outline, minx/min track the leftmost point
                                    ' with its elevation and maxx/max the rightmost. Both halves
                                    ' are tested for each node.
                                    minx = MenvPosEL(lim1 - i)
                                    min = MenvNegEL(lim1 - i)
                                End If
                                If MenvPosEL(lim1 - i) > maxx Then
                                    maxx = MenvPosEL(lim1 - i)
                                    max = MenvNegEL(lim1 - i)
                                End If
                                If MenvPosEL(lim1 + i + 1) < minx Then
                                    minx = MenvPosEL(lim1 + i + 1)
                                    min = MenvNegEL(lim1 + i + 1)
                                End If
                                If MenvPosEL(lim1 + i + 1) > maxx Then
                                    maxx = MenvPosEL(lim1 + i + 1)
                                    max = MenvNegEL(lim1 + i + 1)
                                End If

                                ' Every 5th node gets a two-point line joining its negative and
                                ' positive envelope values at one elevation, and together these
                                ' lines form the fill. The test reads graph.fillEnvelope, not gr.
                                ' Example: lim1 = 100 gives 101 nodes and 21 fill lines.
                                If graph.fillEnvelope.Checked = True Then
                                    ' i Mod 5 = 0 is true for node 0 and every fifth node after
                                    ' it, so node 0 always gets a fill line when the option is
                                    ' ticked.
                                    If i Mod 5 = 0 Then
                                        ' Each fill line gets new two-element arrays, so it holds
                                        ' only its own pair of points.
                                        Dim FillOnly(1) As Double
                                        Dim FillOnlyEL(1) As Double
                                        FillOnly(0) = MenvPosEL(lim1 - i)
                                        FillOnlyEL(0) = MenvNegEL(lim1 - i)
                                        FillOnly(1) = MenvPosEL(lim1 + i + 1)
                                        FillOnlyEL(1) = MenvNegEL(lim1 + i + 1)

                                        ' A fill line has an empty label and uses the translucent
                                        ' curveColor1, not the outline colour.
                                        Dim newCurveFill As GraphCurve = New GraphCurve("", curveColor1, FillOnly, FillOnlyEL)

                                        ' Fill lines use curveWidth without widthFactor, so they
                                        ' stay thin next to a doubled outline.
                                        newCurveFill.Width = curveWidth
                                        gr.addCurve(newCurveFill, False)
                                    End If
                                End If

                                If gr.chkShowMarkers.Checked = True Then
                                    ' Markers sit on every 20th node of both halves: nodes 0, 20,
                                    ' 40 and so on. With lim1 = 100 that is 6 nodes and 12
                                    ' markers.
                                    If i Mod 20 = 0 Then
                                        ' These are one-point arrays. Each marker is a separate
                                        ' curve that holds a single point.
                                        Dim dataX(0), dataY(0) As Double
                                        Dim caso As GraphCurve

                                        dataX(0) = MenvPosEL(lim1 - i)
                                        dataY(0) = MenvNegEL(lim1 - i)
                                        ' Markers carry the same legend text as the outline. The
                                        ' firstOnly logic decides which of the curves is actually
                                        ' listed.
                                        caso = New GraphCurve("Menv " + className, myCurveColor, dataX, dataY)
                                        caso.Width = 1
                                        caso.ShowMarker = True
                                        caso.Symbol = myCurveSymbol
                                        gr.addCurve(caso, False)
                                        ' The symbol size is set through myCurve after the curve
                                        ' has been added to gr.
                                        caso.myCurve.Symbol.Size = 5

                                        dataX(0) = MenvPosEL(lim1 + i + 1)
                                        dataY(0) = MenvNegEL(lim1 + i + 1)
                                        caso = New GraphCurve("Menv " + className, myCurveColor, dataX, dataY)
                                        caso.Width = 1
                                        caso.ShowMarker = True
                                        caso.Symbol = myCurveSymbol
                                        gr.addCurve(caso, False)
                                        caso.myCurve.Symbol.Size = 5

                                        'setting legend
                                        If Not firstOnly Then
                                            ' Only the first marker curve shows a legend label.
                                            ' The outline's label is hidden further down, which
                                            ' leaves one legend entry per envelope.
                                            caso.myCurve.Label.IsVisible = True
                                            firstOnly = True
                                        End If
                                    End If
                                End If
                            Next

                            'set axes titles
                            gr.GraphTitle = lstr(2003) '"Bending moment"
                            ' The X title joins UnitM and UnitL because every value was divided by
                            ' S.
                            gr.XAxisTitle = lstr(2049) + " (" + MODprojectInfo.GeneralInfo.UnitM + "/" + MODprojectInfo.GeneralInfo.UnitL + ")"
                            gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                            Dim caso1 As GraphCurve
                            ' The outline is built from the full arrays of 2*(lim1+1) points and
                            ' is added after its fill lines and markers.
                            caso1 = New GraphCurve("Menv " + className, myCurveColor, MenvPosEL, MenvNegEL)
                            ' Only the outline takes widthFactor; fill and marker curves keep
                            ' their own widths. Nested envelope calls pass 2.
                            caso1.Width = curveWidth * widthFactor
                            gr.addCurve(caso1)
                            ' When a marker already carries the label, the outline's label is
                            ' hidden so the envelope is not listed twice.
                            If firstOnly Then caso1.myCurve.Label.IsVisible = False


                        ElseIf type = lstr(2309) Then 'V Envelope--------------------------------------------------------------------------


                            ' The flag is reset for each element for the same reason as in the
                            ' moment envelope: a VB loop local would otherwise keep True from the
                            ' previous element.
                            Dim firstOnly As Boolean
                            firstOnly = False

                            Dim className As String
                            className = generateCurveString(d, -1, el, True)

                            myCurveColor = generateCurveColor()
                            myCurveSymbol = generateCurveSymbol()

                            gr.fillEnvelope.Enabled = True

                            Dim curveColor1 As System.Drawing.Color = System.Drawing.Color.FromArgb(100, myCurveColor.R, myCurveColor.G, myCurveColor.B)
                            ' lim1 is the last node index. lim2 is the midpoint index, set after
                            ' the ReDim below.
                            Dim lim1, lim2 As Integer
                            lim1 = DesignSections(d).myWall(el).EL.GetUpperBound(0)

                            ' There are four entries per node: an I-end and a J-end value for each
                            ' half. With lim1 = 100 the arrays hold 404 points.
                            ReDim MenvPosEL(lim1 * 4 + 3)
                            ReDim MenvNegEL(lim1 * 4 + 3)
                            ' lim2 splits the arrays: indices 0..lim2 hold the positive half and
                            ' lim2+1 onward the negative half.
                            lim2 = lim1 * 2 + 1

                            Dim conto As Integer
                            For i As Integer = 0 To lim1
                                ' conto = 2i advances each half by two slots per node.
                                conto = i * 2
                                ' The positive half is filled backwards in I/J pairs and the
                                ' negative half forwards. Example with lim1 = 1: indices 0..7 hold
                                ' VJenvP(1), VIenvP(1), VJenvP(0), VIenvP(0), VIenvN(0),
                                ' VJenvN(0), VIenvN(1), VJenvN(1). Both ends of a node share its
                                ' elevation, so shear jumps show as horizontal steps. Values are
                                ' divided by S but not negated, unlike the moment envelope.
                                MenvPosEL(lim2 - conto) = DesignSections(d).MyWall(el).VIenvP(i) / DesignSections(d).MyWall(el).S
                                MenvPosEL(lim2 - conto - 1) = DesignSections(d).MyWall(el).VJenvP(i) / DesignSections(d).MyWall(el).S

                                MenvNegEL(lim2 - conto) = DesignSections(d).MyWall(el).EL(i)
                                MenvNegEL(lim2 - conto - 1) = DesignSections(d).MyWall(el).EL(i)

                                ' Example with lim1 = 2: lim2 = 5, and for i = 2 conto = 4.
                                ' VIenvP(2) goes to index 1 and VJenvP(2) to 0, while VIenvN(2)
                                ' goes to 10 and VJenvN(2) to 11, the last index.
                                MenvPosEL(lim2 + conto + 1) = DesignSections(d).MyWall(el).VIenvN(i) / DesignSections(d).MyWall(el).S
                                MenvPosEL(lim2 + conto + 2) = DesignSections(d).MyWall(el).VJenvN(i) / DesignSections(d).MyWall(el).S

                                MenvNegEL(lim2 + conto + 1) = DesignSections(d).MyWall(el).EL(i)
                                MenvNegEL(lim2 + conto + 2) = DesignSections(d).MyWall(el).EL(i)

                                'searching for min and max values
                                If MenvPosEL(lim2 - conto) < minx Then
                                    ' All four values of the node are tested, so a label can fall
                                    ' on either end of a shear step.
                                    minx = MenvPosEL(lim2 - conto)
                                    min = MenvNegEL(lim2 - conto)
                                End If
                                If MenvPosEL(lim2 - conto - 1) < minx Then
                                    minx = MenvPosEL(lim2 - conto - 1)
                                    min = MenvNegEL(lim2 - conto - 1)
                                End If
                                If MenvPosEL(lim2 - conto) > maxx Then
                                    maxx = MenvPosEL(lim2 - conto)
                                    max = MenvNegEL(lim2 - conto)
                                End If
                                If MenvPosEL(lim2 - conto - 1) > maxx Then
                                    maxx = MenvPosEL(lim2 - conto - 1)
                                    max = MenvNegEL(lim2 - conto - 1)
                                End If
                                If MenvPosEL(lim2 + conto + 1) < minx Then
                                    minx = MenvPosEL(lim2 + conto + 1)
                                    min = MenvNegEL(lim2 + conto + 1)
                                End If
                                If MenvPosEL(lim2 + conto + 2) < minx Then
                                    minx = MenvPosEL(lim2 + conto + 2)
                                    min = MenvNegEL(lim2 + conto + 2)
                                End If
                                If MenvPosEL(lim2 + conto + 1) > maxx Then
                                    maxx = MenvPosEL(lim2 + conto + 1)
                                    max = MenvNegEL(lim2 + conto + 1)
                                End If
                                If MenvPosEL(lim2 + conto + 2) > maxx Then
                                    maxx = MenvPosEL(lim2 + conto + 2)
                                    max = MenvNegEL(lim2 + conto + 2)
                                End If

                                ' Fill lines join the I-end values of both halves at every 5th
                                ' node. The J ends get no fill line.
                                If graph.fillEnvelope.Checked = True Then
                                    If i Mod 5 = 0 Then
                                        Dim FillOnly(1) As Double
                                        Dim FillOnlyEL(1) As Double
                                        FillOnly(0) = MenvPosEL(lim2 - conto)
                                        FillOnlyEL(0) = MenvNegEL(lim2 - conto)
                                        FillOnly(1) = MenvPosEL(lim2 + conto + 1)
                                        FillOnlyEL(1) = MenvNegEL(lim2 + conto + 1)

                                        ' The fill lines use the same translucent colour and
                                        ' curveWidth as the moment envelope's fill lines.
                                        Dim newCurveFill As GraphCurve = New GraphCurve("", curveColor1, FillOnly, FillOnlyEL)
                                        newCurveFill.Width = curveWidth
                                        gr.addCurve(newCurveFill, False)
                                    End If
                                End If

                                If gr.chkShowMarkers.Checked = True Then
                                    ' Markers use the I-end point of each half only, at every 20th
                                    ' node.
                                    If i Mod 20 = 0 Then
                                        Dim dataX(0), dataY(0) As Double
                                        Dim caso As GraphCurve

                                        dataX(0) = MenvPosEL(lim2 - conto)
                                        dataY(0) = MenvNegEL(lim2 - conto)
                                        caso = New GraphCurve("Venv " + className, myCurveColor, dataX, dataY)
                                        caso.Width = 1
                                        caso.ShowMarker = True
                                        caso.Symbol = myCurveSymbol
                                        gr.addCurve(caso, False)
                                        caso.myCurve.Symbol.Size = 5

                                        dataX(0) = MenvPosEL(lim2 + conto + 1)
                                        dataY(0) = MenvNegEL(lim2 + conto + 1)
                                        caso = New GraphCurve("Venv " + className, myCurveColor, dataX, dataY)
                                        caso.Width = 1
                                        caso.ShowMarker = True
                                        caso.Symbol = myCurveSymbol
                                        gr.addCurve(caso, False)
                                        caso.myCurve.Symbol.Size = 5

                                        'setting legend
                                        If Not firstOnly Then
                                            caso.myCurve.Label.IsVisible = True
                                            firstOnly = True
                                        End If
                                    End If
                                End If
                            Next

                            'set axis titles
                            gr.GraphTitle = lstr(2004) '"shear force"
                            ' The title is shear per length, UnitF over UnitL, because the values
                            ' were divided by S.
                            gr.XAxisTitle = lstr(2001) + " (" + MODprojectInfo.GeneralInfo.UnitF + "/" + MODprojectInfo.GeneralInfo.UnitL + ")"
                            gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"


                            Dim caso1 As GraphCurve
                            caso1 = New GraphCurve("Venv " + className, myCurveColor, MenvPosEL, MenvNegEL)
                            ' The outline width is scaled by widthFactor, which the nested
                            ' envelope calls set to 2.
                            caso1.Width = curveWidth * widthFactor
                            gr.addCurve(caso1)
                            ' One legend entry per shear envelope, as with the moment envelope.
                            If firstOnly Then caso1.myCurve.Label.IsVisible = False

                        ElseIf type = lstr(2310) Then 'M+ & M- ST--------------------------------------------------------------------------

                            Dim lim1 As Integer
                            ' Bounds are taken from MmaxST, and MminST is read with the same
                            ' bounds.
                            lim1 = DesignSections(d).MyWall(el).MmaxST.GetUpperBound(0)

                            ' Both arrays get lim1+1 entries, one per stage value in MmaxST. They
                            ' are filled for the Mmin curve first.
                            ReDim Min_(lim1)
                            ReDim Max_(lim1)

                            'creating Min diagram


                            For i = 0 To lim1
                                ' The stage number is the x value (Min_) and the moment per S is
                                ' the y value (Max_). The Mmin curve feeds the primary pair.
                                Max_(i) = DesignSections(d).MyWall(el).MminST(i) / DesignSections(d).MyWall(el).S
                                ' Example: MminST = -40, -90, -60 with S = 2 gives -20, -45, -30
                                ' at stages 0, 1, 2. The primary labels read (1; -45) and (0;
                                ' -20).
                                Min_(i) = i

                                'searching for min and max values
                                If Max_(i) < min Then
                                    minx = Min_(i)
                                    min = Max_(i)
                                End If
                                If Max_(i) > max Then
                                    maxx = Min_(i)
                                    max = Max_(i)
                                End If
                            Next

                            Dim newCurve As GraphCurve = Nothing
                            ' The Mmin legend names the element and no stage. generateCurveColor
                            ' gives this curve its own colour call.
                            newCurve = New GraphCurve("Mmin " + generateCurveString(d, -1, el, True), generateCurveColor(), Min_, Max_)
                            newCurve.Width = curveWidth
                            newCurve.Symbol = SymbolType.Circle
                            newCurve.ShowMarker = True
                            gr.addCurve(newCurve)

                            'creating Max diagram
                            For i = 0 To lim1
                                ' The Mmax curve feeds the secondary pair, so each curve gets its
                                ' own pair of extreme labels.
                                Max_(i) = DesignSections(d).MyWall(el).MmaxST(i) / DesignSections(d).MyWall(el).S
                                ' Example: MmaxST = 30, 70, 50 with S = 2 gives 15, 35, 25. The
                                ' secondary labels read (0; 15) and (1; 35).
                                Min_(i) = i

                                'searching for min and max values
                                If Max_(i) < minx2 Then
                                    minx1 = Min_(i)
                                    minx2 = Max_(i)
                                End If
                                If Max_(i) > maxx2 Then
                                    maxx1 = Min_(i)
                                    maxx2 = Max_(i)
                                End If
                            Next

                            ' The Mmax curve is built from Min_ and Max_ after the second loop has
                            ' refilled them.
                            newCurve = New GraphCurve("Mmax " + generateCurveString(d, -1, el, True), generateCurveColor(), Min_, Max_)
                            newCurve.Width = curveWidth
                            newCurve.Symbol = SymbolType.Circle
                            newCurve.ShowMarker = True
                            gr.addCurve(newCurve)

                            'set axes titles
                            gr.GraphTitle = lstr(2005) '"bending moment"
                            ' In this branch the moment unit goes on the Y axis and stages on the
                            ' X axis, the opposite of the envelope branches.
                            gr.YAxisTitle = lstr(2049) + " (" + MODprojectInfo.GeneralInfo.UnitM + "/" + MODprojectInfo.GeneralInfo.UnitL + ")"
                            gr.XAxisTitle = lstr(2020) '"Stages"
                        ElseIf type = lstr(2330) Then 'R------------------------------------------------------------------------------------

                            ' The stage count comes from the section, not from the support's
                            ' arrays. IsActive, Fx and the other support arrays are read for every
                            ' stage from 0 to lim1.
                            Dim lim1 As Integer
                            lim1 = DesignSections(d).Stages.GetUpperBound(0)

                            ' The extra parentheses do not change the bound. SPri and Ascissa get
                            ' lim1+1 entries, one per stage of the section, all starting at 0.
                            Dim SPri((lim1)) As Double
                            ' Ascissa holds the stage numbers 0..lim1 as X values.
                            Dim Ascissa((lim1)) As Double

                            For i = 0 To lim1
                                ' A stage where the support is inactive keeps the 0 the array
                                ' starts with. That 0 is still plotted and still takes part in the
                                ' min/max search. The force is divided by the support's S,
                                ' matching the per-UnitL axis title.
                                If DesignSections(d).Supports(el).IsActive(i) Then SPri(i) = DesignSections(d).Supports(el).Fx(i) / DesignSections(d).Supports(el).S 'assign values
                                Ascissa(i) = i

                                'check min & max values
                                If SPri(i) < min Then
                                    ' Example: Fx = 0 (inactive), 200, 260 with S = 2 gives 0,
                                    ' 100, 130. The labels read (0; 0) and (2; 130).
                                    minx = Ascissa(i)
                                    min = SPri(i)
                                End If
                                If SPri(i) > max Then
                                    maxx = Ascissa(i)
                                    max = SPri(i)
                                End If
                            Next

                            'init GraphCurve
                            Dim newcurve As GraphCurve
                            ' Support curves pass False as the last argument of
                            ' generateCurveString, while wall curves pass True.
                            newcurve = New GraphCurve("R " + generateCurveString(d, -1, el, False), generateCurveColor(), Ascissa, SPri)
                            newcurve.Width = curveWidth
                            newcurve.Symbol = SymbolType.Circle
                            newcurve.ShowMarker = True
                            gr.addCurve(newcurve)

                            'set titles
                            gr.GraphTitle = lstr(2034) '"forces on strutt"
                            gr.XAxisTitle = lstr(2020) '"stages"
                            ' The axis title carries force per UnitL because values were divided
                            ' by S.
                            gr.YAxisTitle = lstr(2034) + " (" + MODprojectInfo.GeneralInfo.UnitF + "/" + MODprojectInfo.GeneralInfo.UnitL + ")"
                        ElseIf type = lstr(2331) Then 'RCapMin-----------------------------------------------------------------------------

                            ' This branch uses the same per-stage layout as the R branch.
                            Dim lim1 As Integer
                            lim1 = DesignSections(d).Stages.GetUpperBound(0)

                            Dim SPri((lim1)) As Double
                            Dim Ascissa((lim1)) As Double

                            For i = 0 To lim1
                                ' Capacity is the lower of the structural and geotechnical values
                                ' at each stage, divided by S.
                                If DesignSections(d).Supports(el).IsActive(i) Then SPri(i) = Math.Min(DesignSections(d).Supports(el).PallSTR(i), DesignSections(d).Supports(el).PallGEO(i)) / DesignSections(d).Supports(el).S 'assign values
                                ' Example: PallSTR = 500, PallGEO = 420 and S = 2 give Math.Min
                                ' 420 and a plotted 210.
                                Ascissa(i) = i

                                'check min & max values
                                If SPri(i) < min Then
                                    minx = Ascissa(i)
                                    min = SPri(i)
                                End If
                                If SPri(i) > max Then
                                    maxx = Ascissa(i)
                                    max = SPri(i)
                                End If
                            Next

                            'init GraphCurve
                            Dim newcurve As GraphCurve
                            ' The legend prefix is RCapMIN, with element el and no stage.
                            newcurve = New GraphCurve("RCapMIN " + generateCurveString(d, -1, el, False), generateCurveColor(), Ascissa, SPri)
                            newcurve.Width = curveWidth
                            newcurve.Symbol = SymbolType.Circle
                            newcurve.ShowMarker = True
                            gr.addCurve(newcurve)

                            'set titles
                            gr.GraphTitle = lstr(2035)
                            gr.XAxisTitle = lstr(2020) '"stages"
                            gr.YAxisTitle = lstr(2040) + " (" + MODprojectInfo.GeneralInfo.UnitF + "/" + MODprojectInfo.GeneralInfo.UnitL + ")"
                        ElseIf type = lstr(2332) Then 'RCapStr -------------------------------------------------------------------------------

                            ' This branch uses the same per-stage layout, reading only PallSTR.
                            Dim lim1 As Integer
                            lim1 = DesignSections(d).Stages.GetUpperBound(0)

                            Dim SPri((lim1)) As Double
                            Dim Ascissa((lim1)) As Double

                            For i = 0 To lim1
                                ' Structural capacity only, divided by S.
                                If DesignSections(d).Supports(el).IsActive(i) Then SPri(i) = DesignSections(d).Supports(el).PallSTR(i) / DesignSections(d).Supports(el).S 'assign values
                                ' Example: PallSTR = 500 with S = 2 plots 250 at that stage.
                                Ascissa(i) = i

                                'check min & max values
                                If SPri(i) < min Then
                                    minx = Ascissa(i)
                                    min = SPri(i)
                                End If
                                If SPri(i) > max Then
                                    maxx = Ascissa(i)
                                    max = SPri(i)
                                End If
                            Next

                            'init GraphCurve
                            Dim newcurve As GraphCurve
                            ' The legend prefix is RCapSTR.
                            newcurve = New GraphCurve("RCapSTR " + generateCurveString(d, -1, el, False), generateCurveColor(), Ascissa, SPri)
                            newcurve.Width = curveWidth
                            newcurve.Symbol = SymbolType.Circle
                            newcurve.ShowMarker = True
                            gr.addCurve(newcurve)

                            'set titles
                            gr.GraphTitle = lstr(2036)
                            gr.XAxisTitle = lstr(2020) '"stages"
                            gr.YAxisTitle = lstr(2037) + " (" + MODprojectInfo.GeneralInfo.UnitF + "/" + MODprojectInfo.GeneralInfo.UnitL + ")"
                        ElseIf type = lstr(2333) Then 'RCapGeo --------------------------------------------------------------------


                            ' Only distributed supports get a GEO curve. Other support types add
                            ' no curve here but still set the titles.
                            If DesignSections(d).Supports(el).Type = enuSupportType.distributed Then
                                ' The arrays are declared inside the distributed test, so other
                                ' support types allocate nothing here.
                                Dim lim1 As Integer
                                lim1 = DesignSections(d).Stages.GetUpperBound(0)

                                Dim SPri((lim1)) As Double
                                Dim Ascissa((lim1)) As Double

                                For i = 0 To lim1
                                    If DesignSections(d).Supports(el).IsActive(i) Then SPri(i) = DesignSections(d).Supports(el).PallGEO(i) / DesignSections(d).Supports(el).S 'assign values
                                    ' Example: PallGEO = 420 with S = 2 plots 210 for an active
                                    ' stage.
                                    Ascissa(i) = i

                                    'check min & max values
                                    If SPri(i) < min Then
                                        minx = Ascissa(i)
                                        min = SPri(i)
                                    End If
                                    If SPri(i) > max Then
                                        maxx = Ascissa(i)
                                        max = SPri(i)
                                    End If
                                Next

                                'init GraphCurve
                                Dim newcurve As GraphCurve
                                ' The legend prefix is RCapGEO.
                                newcurve = New GraphCurve("RCapGEO " + generateCurveString(d, -1, el, False), generateCurveColor(), Ascissa, SPri)
                                newcurve.Width = curveWidth
                                newcurve.Symbol = SymbolType.Circle
                                newcurve.ShowMarker = True
                                gr.addCurve(newcurve)
                            End If

                            'set titles
                            gr.GraphTitle = lstr(2038)
                            gr.XAxisTitle = lstr(2020) '"stages"
                            gr.YAxisTitle = lstr(2039) + " (" + MODprojectInfo.GeneralInfo.UnitF + "/" + MODprojectInfo.GeneralInfo.UnitL + ")"
                        ElseIf type = lstr(2334) Then 'R (Monitoring) ----------------------------------------------------------

                            ' The monitoring variants repeat the design branches with the division
                            ' by S left out.
                            Dim lim1 As Integer
                            lim1 = DesignSections(d).Stages.GetUpperBound(0)

                            Dim SPri((lim1)) As Double
                            Dim Ascissa((lim1)) As Double

                            For i = 0 To lim1
                                ' Monitoring variant: the raw force without division by S,
                                ' matching the UnitF-only axis title.
                                If DesignSections(d).Supports(el).IsActive(i) Then SPri(i) = DesignSections(d).Supports(el).Fx(i) 'assign values
                                ' Example: Fx = 260 plots as 260, where the design R branch with S
                                ' = 2 would plot 130.
                                Ascissa(i) = i

                                'check min & max values
                                If SPri(i) < min Then
                                    minx = Ascissa(i)
                                    min = SPri(i)
                                End If
                                If SPri(i) > max Then
                                    maxx = Ascissa(i)
                                    max = SPri(i)
                                End If
                            Next

                            'init GraphCurve
                            Dim newcurve As GraphCurve
                            ' The legend prefix R is the same as in the design branch. The Y
                            ' title, UnitF alone, is what tells the two apart.
                            newcurve = New GraphCurve("R " + generateCurveString(d, -1, el, False), generateCurveColor(), Ascissa, SPri)
                            newcurve.Width = curveWidth
                            newcurve.Symbol = SymbolType.Circle
                            newcurve.ShowMarker = True
                            gr.addCurve(newcurve)

                            'set titles
                            gr.GraphTitle = lstr(2034) '"forces on strutt"
                            gr.XAxisTitle = lstr(2020) '"stages"
                            gr.YAxisTitle = lstr(2034) + " (" + MODprojectInfo.GeneralInfo.UnitF + ")"
                        ElseIf type = lstr(2335) Then 'RCapMin (Monitoring)----------------------------------------------------------------

                            ' This branch uses the same per-stage layout, with no division by S.
                            Dim lim1 As Integer
                            lim1 = DesignSections(d).Stages.GetUpperBound(0)

                            Dim SPri((lim1)) As Double
                            Dim Ascissa((lim1)) As Double

                            For i = 0 To lim1
                                ' Monitoring capacity is the lower of the structural and
                                ' geotechnical values, without division by S.
                                If DesignSections(d).Supports(el).IsActive(i) Then SPri(i) = Math.Min(DesignSections(d).Supports(el).PallSTR(i), DesignSections(d).Supports(el).PallGEO(i)) 'assign values
                                ' Example: PallSTR = 500 and PallGEO = 420 plot as 420.
                                Ascissa(i) = i

                                'check min & max values
                                If SPri(i) < min Then
                                    minx = Ascissa(i)
                                    min = SPri(i)
                                End If
                                If SPri(i) > max Then
                                    maxx = Ascissa(i)
                                    max = SPri(i)
                                End If
                            Next

                            'init GraphCurve
                            Dim newcurve As GraphCurve
                            ' The legend prefix RCapMIN is shared with the design variant.
                            newcurve = New GraphCurve("RCapMIN " + generateCurveString(d, -1, el, False), generateCurveColor(), Ascissa, SPri)
                            newcurve.Width = curveWidth
                            newcurve.Symbol = SymbolType.Circle
                            newcurve.ShowMarker = True
                            gr.addCurve(newcurve)

                            'set titles
                            gr.GraphTitle = lstr(2035)
                            gr.XAxisTitle = lstr(2020) '"stages"
                            gr.YAxisTitle = lstr(2040) + " (" + MODprojectInfo.GeneralInfo.UnitF + ")"
                        ElseIf type = lstr(2336) Then 'RCapStr (Monitoring)------------------------------------------------------------

                            ' Same layout, reading only PallSTR.
                            Dim lim1 As Integer
                            lim1 = DesignSections(d).Stages.GetUpperBound(0)

                            Dim SPri((lim1)) As Double
                            Dim Ascissa((lim1)) As Double

                            For i = 0 To lim1
                                ' Structural capacity as stored, without division by S.
                                If DesignSections(d).Supports(el).IsActive(i) Then SPri(i) = DesignSections(d).Supports(el).PallSTR(i) 'assign values
                                Ascissa(i) = i

                                'check min & max values
                                If SPri(i) < min Then
                                    minx = Ascissa(i)
                                    min = SPri(i)
                                End If
                                If SPri(i) > max Then
                                    maxx = Ascissa(i)
                                    max = SPri(i)
                                End If
                            Next

                            'init GraphCurve
                            Dim newcurve As GraphCurve
                            ' The legend prefix RCapSTR is shared with the design variant.
                            newcurve = New GraphCurve("RCapSTR " + generateCurveString(d, -1, el, False), generateCurveColor(), Ascissa, SPri)
                            newcurve.Width = curveWidth
                            newcurve.Symbol = SymbolType.Circle
                            newcurve.ShowMarker = True
                            gr.addCurve(newcurve)

                            'set titles
                            gr.GraphTitle = lstr(2036)
                            gr.XAxisTitle = lstr(2020) '"stages"
                            gr.YAxisTitle = lstr(2037) + " (" + MODprojectInfo.GeneralInfo.UnitF + ")"
                        ElseIf type = lstr(2337) Then 'RCapGeo (Monitoring)------------------------------------------------------------


                            ' As in the design variant, only distributed supports get a GEO curve.
                            If DesignSections(d).Supports(el).Type = enuSupportType.distributed Then

                                ' This path is reached only for distributed supports.
                                Dim lim1 As Integer
                                lim1 = DesignSections(d).Stages.GetUpperBound(0)

                                Dim SPri((lim1)) As Double
                                Dim Ascissa((lim1)) As Double

                                For i = 0 To lim1
                                    If DesignSections(d).Supports(el).IsActive(i) Then SPri(i) = DesignSections(d).Supports(el).PallGEO(i) 'assign values
                                    ' The GEO capacity is plotted as stored, against the stage
                                    ' number.
                                    Ascissa(i) = i

                                    'check min & max values
                                    If SPri(i) < min Then
                                        minx = Ascissa(i)
                                        min = SPri(i)
                                    End If
                                    If SPri(i) > max Then
                                        maxx = Ascissa(i)
                                        max = SPri(i)
                                    End If
                                Next

                                'init GraphCurve
                                Dim newcurve As GraphCurve
                                ' The legend prefix RCapGEO is shared with the design variant.
                                newcurve = New GraphCurve("RCapGEO " + generateCurveString(d, -1, el, False), generateCurveColor(), Ascissa, SPri)
                                newcurve.Width = curveWidth
                                newcurve.Symbol = SymbolType.Circle
                                newcurve.ShowMarker = True
                                gr.addCurve(newcurve)
                            End If

                            'set titles
                            gr.GraphTitle = lstr(2038)
                            gr.XAxisTitle = lstr(2020) '"stages"
                            gr.YAxisTitle = lstr(2039) + " (" + MODprojectInfo.GeneralInfo.UnitF + ")"

                        ElseIf type = lstr(2338) Then 'R/Cap

                            ' The ratio branches keep the same per-stage layout and read one
                            ' stored ratio array each.
                            Dim lim1 As Integer
                            lim1 = DesignSections(d).Stages.GetUpperBound(0)

                            Dim SPri((lim1)) As Double
                            Dim Ascissa((lim1)) As Double

                            For i = 0 To lim1
                                ' The stress ratio is plotted as stored. Inactive stages plot as 0
                                ' like every support curve.
                                If DesignSections(d).Supports(el).IsActive(i) Then SPri(i) = DesignSections(d).Supports(el).StressCheck(i) 'assign values
                                ' Example: StressCheck values 0.4, 0.85, 0.7 at stages 0..2 give
                                ' the labels (0; 0.4) and (1; 0.85), with no scaling.
                                Ascissa(i) = i

                                'check min & max values
                                If SPri(i) < min Then
                                    minx = Ascissa(i)
                                    min = SPri(i)
                                End If
                                If SPri(i) > max Then
                                    maxx = Ascissa(i)
                                    max = SPri(i)
                                End If
                            Next

                            'init GraphCurve
                            Dim newcurve As GraphCurve
                            ' The legend prefix is R/CAP, with element el and no stage.
                            newcurve = New GraphCurve("R/CAP " + generateCurveString(d, -1, el, False), generateCurveColor(), Ascissa, SPri)
                            newcurve.Width = curveWidth
                            newcurve.Symbol = SymbolType.Circle
                            newcurve.ShowMarker = True
                            gr.addCurve(newcurve)

                            'set titles
                            gr.GraphTitle = lstr(2041)
                            gr.XAxisTitle = lstr(2020) '"stages"
                            gr.YAxisTitle = lstr(2042) '"(%)"

                        ElseIf type = lstr(2339) Then 'R/STR

                            ' Same layout, reading StressCheckSTR.
                            Dim lim1 As Integer
                            lim1 = DesignSections(d).Stages.GetUpperBound(0)

                            Dim SPri((lim1)) As Double
                            Dim Ascissa((lim1)) As Double

                            For i = 0 To lim1
                                ' Structural ratio as stored, for active stages only.
                                If DesignSections(d).Supports(el).IsActive(i) Then SPri(i) = DesignSections(d).Supports(el).StressCheckSTR(i) 'assign values
                                ' No division by S is applied, so the stored ratio appears
                                ' unchanged on the Y axis.
                                Ascissa(i) = i

                                'check min & max values
                                If SPri(i) < min Then
                                    minx = Ascissa(i)
                                    min = SPri(i)
                                End If
                                If SPri(i) > max Then
                                    maxx = Ascissa(i)
                                    max = SPri(i)
                                End If
                            Next

                            'init GraphCurve
                            Dim newcurve As GraphCurve
                            ' The legend prefix is R/STR.
                            newcurve = New GraphCurve("R/STR " + generateCurveString(d, -1, el, False), generateCurveColor(), Ascissa, SPri)
                            newcurve.Width = curveWidth
                            newcurve.Symbol = SymbolType.Circle
                            newcurve.ShowMarker = True
                            gr.addCurve(newcurve)

                            'set titles
                            gr.GraphTitle = lstr(2052)
                            gr.XAxisTitle = lstr(2020) '"stages"
                            gr.YAxisTitle = lstr(2053) '"(%)"

                        ElseIf type = lstr(2340) Then 'R/GEO

                            ' Only distributed supports get a geotechnical ratio curve.
                            If DesignSections(d).Supports(el).Type = enuSupportType.distributed Then

                                ' This path is reached only for distributed supports.
                                Dim lim1 As Integer
                                lim1 = DesignSections(d).Stages.GetUpperBound(0)

                                Dim SPri((lim1)) As Double
                                Dim Ascissa((lim1)) As Double

                                For i = 0 To lim1
                                    If DesignSections(d).Supports(el).IsActive(i) Then SPri(i) = DesignSections(d).Supports(el).StressCheckGEO(i) 'assign values
                                    ' StressCheckGEO is plotted as stored for active stages.
                                    Ascissa(i) = i

                                    'check min & max values
                                    If SPri(i) < min Then
                                        minx = Ascissa(i)
                                        min = SPri(i)
                                    End If
                                    If SPri(i) > max Then
                                        maxx = Ascissa(i)
                                        max = SPri(i)
                                    End If
                                Next

                                'init GraphCurve
                                Dim newcurve As GraphCurve
                                ' The legend prefix is R/GEO.
                                newcurve = New GraphCurve("R/GEO " + generateCurveString(d, -1, el, False), generateCurveColor(), Ascissa, SPri)
                                newcurve.Width = curveWidth
                                newcurve.Symbol = SymbolType.Circle
                                newcurve.ShowMarker = True
                                gr.addCurve(newcurve)
                            End If

                            'set titles
                            gr.GraphTitle = lstr(2043)
                            gr.XAxisTitle = lstr(2020) '"stages"
                            gr.YAxisTitle = lstr(2044) ' (%)"

                        ElseIf type = lstr(2341) Then 'R/Unknown -----------------------------------------------------------------------------------

                            ' Same layout as the R branch.
                            Dim lim1 As Integer
                            lim1 = DesignSections(d).Stages.GetUpperBound(0)

                            Dim SPri((lim1)) As Double
                            Dim Ascissa((lim1)) As Double

                            For i = 0 To lim1
                                ' The value is the same force per S as the R branch, plotted under
                                ' the generic "<unknown>" legend text.
                                If DesignSections(d).Supports(el).IsActive(i) Then SPri(i) = DesignSections(d).Supports(el).Fx(i) / DesignSections(d).Supports(el).S 'assign values on supports
                                ' Example: Fx = 90 with S = 1.5 plots 60, the same value the R
                                ' branch would give.
                                Ascissa(i) = i

                                'check min & max values
                                If SPri(i) < min Then
                                    minx = Ascissa(i)
                                    min = SPri(i)
                                End If
                                If SPri(i) > max Then
                                    maxx = Ascissa(i)
                                    max = SPri(i)
                                End If
                            Next

                            'init GraphCurve
                            Dim newcurve As GraphCurve
                            ' The legend prefix is the literal "<unknown>".
                            newcurve = New GraphCurve("<unknown> " + generateCurveString(d, -1, el, False), generateCurveColor(), Ascissa, SPri)
                            newcurve.Width = curveWidth
                            newcurve.Symbol = SymbolType.Circle
                            newcurve.ShowMarker = True
                            gr.addCurve(newcurve)

                            'set titles
                            gr.GraphTitle = lstr(2045)
                            gr.XAxisTitle = lstr(2020) '"stages"
                            ' The Y title is only the unit pair, with no lstr text before it.
                            gr.YAxisTitle = MODprojectInfo.GeneralInfo.UnitF + "/" + MODprojectInfo.GeneralInfo.UnitL
                        End If

                    End If

                Next

                'gathering data for every selected stage and element
                For Each ix As Integer In stCollection
                    ' For each selected stage within the section's bounds, every selected element
                    ' is tried against the wall or support filter below.
                    If ix >= DesignSections(d).Stages.GetLowerBound(0) And ix <= DesignSections(d).Stages.GetUpperBound(0) Then

                        ' The element collection is walked again for every stage, so each
                        ' stage/element pair adds its own curve.
                        For Each el As Integer In elCollection

                            ' Same precedence as the element filter above: (not lstr(2303), not
                            ' lstr(2350), el within MyWall) Or (support diagram And
                            ' supportExists). The support half reads boxDiagram.Text instead of
                            ' diag, so nested calls follow the diagram chosen on screen. Net
                            ' Support results go to the ElseIf further down.
                            If diag <> lstr(2303) And diag <> lstr(2350) And el >= DesignSections(d).MyWall.GetLowerBound(0) And el <= DesignSections(d).MyWall.GetUpperBound(0) Or boxDiagram.Text = lstr(2303) And supportExists(d, el) Then

                                ' M draws one point per node for stage ix, from the
                                ' two-dimensional M array indexed by node and stage.
                                If type = lstr(2305) Then 'M -------------------------------------------------------------------------
                                    Dim firstOnly As Boolean
                                    firstOnly = False

                                    Dim className As String
                                    ' Both stage and element go into the legend, since each pair
                                    ' produces its own curve.
                                    className = generateCurveString(d, ix, el, True)

                                    myCurveSymbol = generateCurveSymbol()
                                    myCurveColor = generateCurveColor()

                                    Dim lim1 As Integer
                                    ' The node count comes from EL of this wall element. M is read
                                    ' at the same node indices.
                                    lim1 = DesignSections(d).MyWall(el).EL.GetUpperBound(0)

                                    Dim xData(lim1) As Double
                                    Dim yData(lim1) As Double

                                    For i As Integer = 0 To lim1
                                        ' Moment is negated and divided by S as in the moment
                                        ' envelope. Stage curves and envelope therefore share one
                                        ' sign convention when drawn together.
                                        xData(i) = -DesignSections(d).MyWall(el).M(i, ix) / DesignSections(d).MyWall(el).S
                                        yData(i) = DesignSections(d).MyWall(el).EL(i)

                                        'searching for min and max values
                                        If xData(i) < minx Then
                                            ' Example: M(3, ix) = 150 with S = 1.5 gives x = -100
                                            ' at elevation EL(3).
                                            minx = xData(i)
                                            min = yData(i)
                                        End If
                                        If xData(i) > maxx Then
                                            maxx = xData(i)
                                            max = yData(i)
                                        End If

                                        ' ShowMyMarks forces markers even when the check box is
                                        ' off.
                                        If gr.chkShowMarkers.Checked Or ShowMyMarks Then
                                            ' Markers sit at nodes 0, 20, 40 and so on. With lim1
                                            ' = 45 that is nodes 0, 20 and 40.
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                dataX(0) = xData(i)
                                                dataY(0) = yData(i)
                                                ' The marker legend text matches the main curve's
                                                ' text "M " plus the curve string.
                                                caso = New GraphCurve("M " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    'adding the envelope once
                                    If Not envelopeAdded And graph.showEnvelope.Checked Then
                                        ' The nested call draws the moment envelope into graph at
                                        ' double width. It uses the current selections, not the
                                        ' indices given to this call, and adds its own extreme
                                        ' labels. Its own envelopeAdded flag starts False, but it
                                        ' only draws the envelope type and so does not nest again.
                                        addGraphs(graph, lstr(2300), lstr(2308), 2)
                                        ' The flag is set after the nested call returns, so later
                                        ' stage and element passes of this call skip the envelope.
                                        envelopeAdded = True
                                    End If

                                    Dim caso1 As GraphCurve
                                    ' The stage curve is added after the nested envelope call has
                                    ' returned.
                                    caso1 = New GraphCurve("M " + className, myCurveColor, xData, yData)
                                    ' widthFactor scales the M curve. It stays 1 for direct calls.
                                    caso1.Width = curveWidth * widthFactor
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False

                                    'set axes titles
                                    gr.GraphTitle = lstr(2000)
                                    ' The X title uses UnitM/UnitL, matching the division by S.
                                    gr.XAxisTitle = lstr(2049) + " (" + MODprojectInfo.GeneralInfo.UnitM + "/" + MODprojectInfo.GeneralInfo.UnitL + ")"
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                ElseIf type = lstr(2352) Then 'Mcap -----------------------------------------------------------------
                                    Dim firstOnly As Boolean
                                    ' Reset for each pair, because a VB loop local otherwise keeps
                                    ' its value from the previous pass.
                                    firstOnly = False

                                    Dim className As String
                                    ' The label is built with stage -1, so the legend text carries
                                    ' no stage although the data belong to stage ix.
                                    className = generateCurveString(d, -1, el, True)

                                    myCurveColor = generateCurveColor()
                                    myCurveSymbol = generateCurveSymbol()

                                    ' Only the option on gr is enabled here. The fill lines below
                                    ' follow graph.fillEnvelope.Checked.
                                    gr.fillEnvelope.Enabled = True

                                    Dim curveColor1 As System.Drawing.Color = System.Drawing.Color.FromArgb(100, myCurveColor.R, myCurveColor.G, myCurveColor.B)
                                    Dim lim1 As Integer
                                    lim1 = DesignSections(d).MyWall(el).EL.GetUpperBound(0)

                                    ' There are 2*(lim1+1) entries, with the left half reversed
                                    ' and the right half forward.
                                    Dim xData(lim1 * 2 + 1) As Double
                                    Dim yData(lim1 * 2 + 1) As Double

                                    Dim conto As Integer
                                    For i As Integer = 0 To lim1
                                        conto = i * 2
                                        ' Left capacity is negated onto the left of the axis and
                                        ' right capacity stays positive. The mirrored layout is
                                        ' the same as the moment envelope, with index lim1-i on
                                        ' the left and lim1+i+1 on the right.
                                        xData(lim1 - i) = -DesignSections(d).MyWall(el).MultL(i, ix) / DesignSections(d).MyWall(el).S
                                        ' Example: MultL = 300 and MultR = 280 with S = 2 at node
                                        ' i give -150 at index lim1-i and 140 at index lim1+i+1,
                                        ' both at EL(i).
                                        yData(lim1 - i) = DesignSections(d).MyWall(el).EL(i)
                                        xData(lim1 + i + 1) = DesignSections(d).MyWall(el).MultR(i, ix) / DesignSections(d).MyWall(el).S
                                        yData(lim1 + i + 1) = DesignSections(d).MyWall(el).EL(i)

                                        'searching for min and max values
                                        If xData(lim1 - i) < minx Then
                                            ' Both halves are tested at each node for the overall
                                            ' leftmost and rightmost points.
                                            minx = xData(lim1 - i)
                                            min = yData(lim1 - i)
                                        End If
                                        If xData(lim1 - i) > maxx Then
                                            maxx = xData(lim1 - i)
                                            max = yData(lim1 - i)
                                        End If
                                        If xData(lim1 + i + 1) < minx Then
                                            minx = xData(lim1 + i + 1)
                                            min = yData(lim1 + i + 1)
                                        End If
                                        If xData(lim1 + i + 1) > maxx Then
                                            maxx = xData(lim1 + i + 1)
                                            max = yData(lim1 + i + 1)
                                        End If

                                        ' Fill lines join left and right capacity at every 5th
                                        ' node, using graph's fill option.
                                        If graph.fillEnvelope.Checked = True Then
                                            ' A fill line is drawn every fifth node, from node 0
                                            ' on.
                                            If i Mod 5 = 0 Then
                                                Dim FillOnly(1) As Double
                                                Dim FillOnlyEL(1) As Double
                                                FillOnly(0) = xData(lim1 - i)
                                                FillOnlyEL(0) = yData(lim1 - i)
                                                FillOnly(1) = xData(lim1 + i + 1)
                                                FillOnlyEL(1) = yData(lim1 + i + 1)

                                                Dim newCurveFill As GraphCurve = New GraphCurve("", curveColor1, FillOnly, FillOnlyEL)
                                                newCurveFill.Width = curveWidth
                                                gr.addCurve(newCurveFill, False)
                                            End If
                                        End If

                                        If gr.chkShowMarkers.Checked = True Then
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                dataX(0) = xData(lim1 - i)
                                                dataY(0) = yData(lim1 - i)
                                                ' Each marker holds one point with the legend text
                                                ' "Mcap " plus the curve string.
                                                caso = New GraphCurve("Mcap " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                dataX(0) = xData(lim1 + i + 1)
                                                dataY(0) = yData(lim1 + i + 1)
                                                caso = New GraphCurve("Mcap " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    'set axes titles
                                    gr.GraphTitle = lstr(2000)
                                    gr.XAxisTitle = lstr(2049) + " (" + MODprojectInfo.GeneralInfo.UnitM + "/" + MODprojectInfo.GeneralInfo.UnitL + ")"
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                    Dim caso1 As GraphCurve
                                    ' The outline is added after its fill lines and markers, with
                                    ' widthFactor applied.
                                    caso1 = New GraphCurve("Mcap " + className, myCurveColor, xData, yData)
                                    caso1.Width = curveWidth * widthFactor
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False

                                ElseIf type = lstr(2306) Then 'V --------------------------------------------------------------------
                                    ' V re-enables both envelope options that were disabled at the
                                    ' start of the call.
                                    gr.showEnvelope.Enabled = True
                                    gr.fillEnvelope.Enabled = True

                                    ' Reset for each pair for the same loop-local reason.
                                    Dim firstOnly As Boolean
                                    firstOnly = False

                                    Dim className As String
                                    ' Stage and element both go into the legend text.
                                    className = generateCurveString(d, ix, el, True)

                                    myCurveColor = generateCurveColor()
                                    myCurveSymbol = generateCurveSymbol()

                                    Dim lim1 As Integer
                                    ' The node count comes from EL. VI and VJ are read at the same
                                    ' node indices.
                                    lim1 = DesignSections(d).MyWall(el).EL.GetUpperBound(0)

                                    Dim xData(lim1 * 2 + 1) As Double
                                    Dim yData(lim1 * 2 + 1) As Double

                                    Dim conto As Integer
                                    For i As Integer = 0 To lim1
                                        conto = i * 2
                                        ' Example: VI = 40 and VJ = -25 with S = 2 put 20 at index
                                        ' 2i and -12.5 at 2i+1, both at EL(i).
                                        xData(conto) = DesignSections(d).MyWall(el).VI(i, ix) / DesignSections(d).MyWall(el).S
                                        xData(conto + 1) = DesignSections(d).MyWall(el).VJ(i, ix) / DesignSections(d).MyWall(el).S
                                        yData(conto) = DesignSections(d).MyWall(el).EL(i)
                                        yData(conto + 1) = DesignSections(d).MyWall(el).EL(i)

                                        'searching for min and max values
                                        If xData(conto) < minx Then
                                            minx = xData(conto)
                                            min = yData(conto)
                                        End If
                                        If xData(conto + 1) < minx Then
                                            minx = xData(conto + 1)
                                            min = yData(conto + 1)
                                        End If
                                        If xData(conto) > maxx Then
                                            maxx = xData(conto)
                                            max = yData(conto)
                                        End If
                                        If xData(conto + 1) > maxx Then
                                            maxx = xData(conto + 1)
                                            max = yData(conto + 1)
                                        End If

                                        ' Markers are placed only at the I-end point of every 20th
                                        ' node.
                                        If ShowMyMarks Or gr.chkShowMarkers.Checked Then
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                dataX(0) = xData(conto)
                                                dataY(0) = yData(conto)
                                                ' The marker legend text is "V " plus the curve
                                                ' string.
                                                caso = New GraphCurve("V " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    'adding the envelope once
                                    If Not envelopeAdded And graph.showEnvelope.Checked Then
                                        ' Nested shear envelope, drawn into graph at double width
                                        ' from the current selections, with its own extreme
                                        ' labels.
                                        addGraphs(graph, lstr(2300), lstr(2309), 2)
                                        envelopeAdded = True
                                    End If

                                    Dim caso1 As GraphCurve
                                    ' The main shear curve carries the same legend text as its
                                    ' markers.
                                    caso1 = New GraphCurve("V " + className, myCurveColor, xData, yData)
                                    caso1.Width = curveWidth * widthFactor
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False

                                    'set axes titles
                                    gr.GraphTitle = lstr(2001)
                                    ' The graph title and X title share lstr(2001). The X title
                                    ' adds UnitF/UnitL.
                                    gr.XAxisTitle = lstr(2001) + " (" + MODprojectInfo.GeneralInfo.UnitF + "/" + MODprojectInfo.GeneralInfo.UnitL + ")"
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                ElseIf type = lstr(2353) Then 'Vcap -----------------------------------------------------------------
                                    ' Reset for each pair because loop locals keep their values.
                                    Dim firstOnly As Boolean
                                    firstOnly = False

                                    Dim className As String
                                    ' The label is built without a stage, as for Mcap.
                                    className = generateCurveString(d, -1, el, True)

                                    myCurveColor = generateCurveColor()
                                    myCurveSymbol = generateCurveSymbol()

                                    ' Enables the fill option on gr. The fill lines below read
                                    ' graph's option.
                                    gr.fillEnvelope.Enabled = True

                                    Dim curveColor1 As System.Drawing.Color = System.Drawing.Color.FromArgb(100, myCurveColor.R, myCurveColor.G, myCurveColor.B)
                                    Dim lim1 As Integer
                                    ' The node count comes from EL. VultL and VultR are read at
                                    ' the same nodes.
                                    lim1 = DesignSections(d).MyWall(el).EL.GetUpperBound(0)

                                    Dim xData(lim1 * 2 + 1) As Double
                                    Dim yData(lim1 * 2 + 1) As Double

                                    Dim conto As Integer
                                    For i As Integer = 0 To lim1
                                        conto = i * 2
                                        ' Left shear capacity is negated and right capacity kept
                                        ' positive, in the mirrored layout used for Mcap.
                                        xData(lim1 - i) = -DesignSections(d).MyWall(el).VultL(i, ix) / DesignSections(d).MyWall(el).S
                                        ' Example: VultL = 80 and VultR = 70 with S = 2 give -40
                                        ' at index lim1-i and 35 at index lim1+i+1.
                                        yData(lim1 - i) = DesignSections(d).MyWall(el).EL(i)
                                        xData(lim1 + i + 1) = DesignSections(d).MyWall(el).VultR(i, ix) / DesignSections(d).MyWall(el).S
                                        yData(lim1 + i + 1) = DesignSections(d).MyWall(el).EL(i)

                                        'searching for min and max values
                                        If xData(lim1 - i) < minx Then
                                            minx = xData(lim1 - i)
                                            min = yData(lim1 - i)
                                        End If
                                        If xData(lim1 - i) > maxx Then
                                            maxx = xData(lim1 - i)
                                            max = yData(lim1 - i)
                                        End If
                                        If xData(lim1 + i + 1) < minx Then
                                            minx = xData(lim1 + i + 1)
                                            min = yData(lim1 + i + 1)
                                        End If
                                        If xData(lim1 + i + 1) > maxx Then
                                            maxx = xData(lim1 + i + 1)
                                            max = yData(lim1 + i + 1)
                                        End If

                                        ' Fill lines are drawn every fifth node, joining the left
                                        ' and right capacity.
                                        If graph.fillEnvelope.Checked = True Then
                                            If i Mod 5 = 0 Then
                                                Dim FillOnly(1) As Double
                                                Dim FillOnlyEL(1) As Double
                                                FillOnly(0) = xData(lim1 - i)
                                                FillOnlyEL(0) = yData(lim1 - i)
                                                FillOnly(1) = xData(lim1 + i + 1)
                                                FillOnlyEL(1) = yData(lim1 + i + 1)

                                                Dim newCurveFill As GraphCurve = New GraphCurve("", curveColor1, FillOnly, FillOnlyEL)
                                                newCurveFill.Width = curveWidth
                                                gr.addCurve(newCurveFill, False)
                                            End If
                                        End If

                                        If gr.chkShowMarkers.Checked = True Then
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                dataX(0) = xData(lim1 - i)
                                                dataY(0) = yData(lim1 - i)
                                                ' The marker legend text is "Vcap " plus the curve
                                                ' string.
                                                caso = New GraphCurve("Vcap " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                dataX(0) = xData(lim1 + i + 1)
                                                dataY(0) = yData(lim1 + i + 1)
                                                caso = New GraphCurve("Vcap " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    'set axes titles
                                    gr.GraphTitle = lstr(2001)
                                    gr.XAxisTitle = lstr(2001) + " (" + MODprojectInfo.GeneralInfo.UnitF + "/" + MODprojectInfo.GeneralInfo.UnitL + ")"
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                    Dim caso1 As GraphCurve
                                    ' The outline is added last, with widthFactor applied.
                                    caso1 = New GraphCurve("Vcap " + className, myCurveColor, xData, yData)
                                    caso1.Width = curveWidth * widthFactor
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False

                                ElseIf type = lstr(2307) Then 'P --------------------------------------------------------------------
                                    Dim firstOnly As Boolean
                                    ' Reset for each pair because loop locals keep their values.
                                    firstOnly = False

                                    Dim className As String
                                    className = generateCurveString(d, ix, el, True)

                                    myCurveColor = generateCurveColor()
                                    myCurveSymbol = generateCurveSymbol()

                                    Dim lim1 As Integer
                                    ' The node count comes from EL. P is read for stage ix.
                                    lim1 = DesignSections(d).MyWall(el).EL.GetUpperBound(0)

                                    ' One point per node, so lim1+1 entries.
                                    Dim xData(lim1) As Double
                                    Dim yData(lim1) As Double

                                    For i As Integer = 0 To lim1
                                        ' P is divided by S but not negated, so it plots on the
                                        ' side its sign gives.
                                        xData(i) = DesignSections(d).MyWall(el).P(i, ix) / DesignSections(d).MyWall(el).S
                                        ' Example: P = 30 with S = 1.5 gives x = 20 at EL(i).
                                        yData(i) = DesignSections(d).MyWall(el).EL(i)

                                        'searching for min and max values
                                        If xData(i) < minx Then
                                            ' The extremes are tested on the single curve, one
                                            ' value per node.
                                            minx = xData(i)
                                            min = yData(i)
                                        End If
                                        If xData(i) > maxx Then
                                            maxx = xData(i)
                                            max = yData(i)
                                        End If

                                        ' ShowMyMarks or the ticked box adds a marker at every
                                        ' 20th node.
                                        If gr.chkShowMarkers.Checked Or ShowMyMarks Then
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                dataX(0) = xData(i)
                                                dataY(0) = yData(i)
                                                ' The marker legend text is "P " plus the curve
                                                ' string.
                                                caso = New GraphCurve("P " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    'set axes titles
                                    gr.GraphTitle = lstr(2002)
                                    gr.XAxisTitle = lstr(2002) + " (" + MODprojectInfo.GeneralInfo.UnitF + "/" + MODprojectInfo.GeneralInfo.UnitL + ")"
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                    Dim caso1 As GraphCurve
                                    caso1 = New GraphCurve("P " + className, myCurveColor, xData, yData)
                                    ' The main P curve ignores widthFactor.
                                    caso1.Width = curveWidth
                                    ' The main curve is added after its markers.
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False

                                ElseIf type = lstr(2311) Then 'SigmaH ---------------------------------------------------------------
                                    Dim firstOnly As Boolean
                                    ' Reset for each pair because loop locals keep their values.
                                    firstOnly = False

                                    Dim className As String
                                    className = generateCurveString(d, ix, el, True)

                                    myCurveColor = generateCurveColor()
                                    myCurveSymbol = generateCurveSymbol()

                                    Dim lim1, lim2 As Integer
                                    ' The node count comes from EL. SpLI, SpLJ, SpRI and SpRJ are
                                    ' read at the same node indices.
                                    lim1 = DesignSections(d).MyWall(el).EL.GetUpperBound(0)

                                    ' Four points per node, as in the shear envelope: 4*(lim1+1)
                                    ' entries, with lim2 = 2*lim1+1 as the last left-side index.
                                    Dim xData(lim1 * 4 + 3) As Double
                                    Dim yData(lim1 * 4 + 3) As Double
                                    lim2 = lim1 * 2 + 1

                                    Dim conto As Integer
                                    For i As Integer = 0 To lim1
                                        ' conto = 2i advances each half by two slots per node.
                                        conto = i * 2
                                        ' The left springs are negated and laid out backwards, and
                                        ' the right springs forwards. The result is one polyline
                                        ' down the left side and back up the right. R(ix) is the
                                        ' spring result at the current stage. Example with lim1 =
                                        ' 0: indices 0..3 hold -SpLJ(0), -SpLI(0), SpRI(0),
                                        ' SpRJ(0).
                                        xData(lim2 - conto) = -DesignSections(d).MyWall(el).SpLI(i).R(ix)
                                        xData(lim2 - conto - 1) = -DesignSections(d).MyWall(el).SpLJ(i).R(ix)
                                        yData(lim2 - conto) = DesignSections(d).MyWall(el).EL(i)
                                        yData(lim2 - conto - 1) = DesignSections(d).MyWall(el).EL(i)
                                        ' The right springs keep their sign and are not divided by
                                        ' S.
                                        xData(lim2 + conto + 1) = DesignSections(d).MyWall(el).SpRI(i).R(ix)
                                        xData(lim2 + conto + 2) = DesignSections(d).MyWall(el).SpRJ(i).R(ix)
                                        yData(lim2 + conto + 1) = DesignSections(d).MyWall(el).EL(i)
                                        yData(lim2 + conto + 2) = DesignSections(d).MyWall(el).EL(i)

                                        'searching for min and max values
                                        If xData(lim2 - conto) < minx Then
                                            ' All four values of each node are tested before
                                            ' xData(0) is rewritten after the loop.
                                            minx = xData(lim2 - conto)
                                            min = yData(lim2 - conto)
                                        End If
                                        If xData(lim2 - conto - 1) < minx Then
                                            minx = xData(lim2 - conto - 1)
                                            min = yData(lim2 - conto - 1)
                                        End If
                                        If xData(lim2 - conto) > maxx Then
                                            maxx = xData(lim2 - conto)
                                            max = yData(lim2 - conto)
                                        End If
                                        If xData(lim2 - conto - 1) > maxx Then
                                            maxx = xData(lim2 - conto - 1)
                                            max = yData(lim2 - conto - 1)
                                        End If
                                        If xData(lim2 + conto + 1) < minx Then
                                            minx = xData(lim2 + conto + 1)
                                            min = yData(lim2 + conto + 1)
                                        End If
                                        If xData(lim2 + conto + 2) < minx Then
                                            minx = xData(lim2 + conto + 2)
                                            min = yData(lim2 + conto + 2)
                                        End If
                                        If xData(lim2 + conto + 1) > maxx Then
                                            maxx = xData(lim2 + conto + 1)
                                            max = yData(lim2 + conto + 1)
                                        End If
                                        If xData(lim2 + conto + 2) > maxx Then
                                            maxx = xData(lim2 + conto + 2)
                                            max = yData(lim2 + conto + 2)
                                        End If

                                        If gr.chkShowMarkers.Checked Or ShowMyMarks Then
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                ' Markers use the I-end slot of each half at every
                                                ' 20th node.
                                                dataX(0) = xData(lim2 - conto)
                                                dataY(0) = yData(lim2 - conto)
                                                caso = New GraphCurve("SigmaH " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                dataX(0) = xData(lim2 + conto + 1)
                                                dataY(0) = yData(lim2 + conto + 1)
                                                caso = New GraphCurve("SigmaH " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    ' Index 0 holds the J-end left value of the last node. This
                                    ' line replaces it with that node's I-end value. It runs after
                                    ' the min/max search of the loop above.
                                    xData(0) = xData(1)

                                    'set axes titles
                                    gr.GraphTitle = lstr(2006) + " (" + MODprojectInfo.GeneralInfo.UnitS + ")"
                                    ' The X title is cleared. The unit UnitS appears in the graph
                                    ' title instead.
                                    gr.XAxisTitle = ""
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                    Dim caso1 As GraphCurve
                                    ' The curve takes the arrays with xData(0) already replaced.
                                    caso1 = New GraphCurve("SigmaH " + className, myCurveColor, xData, yData)
                                    ' The width is curveWidth alone, with no widthFactor.
                                    caso1.Width = curveWidth
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False

                                ElseIf type = lstr(2312) Then 'U (water pressures) --------------------------------------------------
                                    Dim firstOnly As Boolean
                                    ' Reset for each pair because loop locals keep their values.
                                    firstOnly = False

                                    Dim className As String
                                    className = generateCurveString(d, ix, el, True)

                                    myCurveColor = generateCurveColor()
                                    myCurveSymbol = generateCurveSymbol()

                                    Dim lim1 As Integer
                                    ' The node count comes from EL. WpresL and WpresR are read at
                                    ' the same indices.
                                    lim1 = DesignSections(d).MyWall(el).EL.GetUpperBound(0)

                                    ' Two points per node, left side reversed and right side
                                    ' forward: 2*(lim1+1) entries.
                                    Dim xData(lim1 * 2 + 1) As Double
                                    Dim yData(lim1 * 2 + 1) As Double

                                    Dim conto As Integer
                                    For i As Integer = 0 To lim1
                                        conto = i * 2
                                        ' Left water pressure is negated onto the left of the axis
                                        ' and right pressure stays positive, in the mirrored
                                        ' layout of the moment envelope.
                                        xData(lim1 - i) = -DesignSections(d).MyWall(el).WpresL(i, ix)
                                        ' Both halves take EL(i) so each value is paired with its
                                        ' node's elevation.
                                        yData(lim1 - i) = DesignSections(d).MyWall(el).EL(i)
                                        xData(lim1 + i + 1) = DesignSections(d).MyWall(el).WpresR(i, ix)
                                        yData(lim1 + i + 1) = DesignSections(d).MyWall(el).EL(i)

                                        'searching for min and max values
                                        If xData(lim1 - i) < minx Then
                                            ' Example: WpresL = 50 and WpresR = 20 at node i give
                                            ' -50 at index lim1-i and 20 at index lim1+i+1. The
                                            ' leftmost value -50 becomes the minimum.
                                            minx = xData(lim1 - i)
                                            min = yData(lim1 - i)
                                        End If
                                        If xData(lim1 - i) > maxx Then
                                            maxx = xData(lim1 - i)
                                            max = yData(lim1 - i)
                                        End If
                                        If xData(lim1 + i + 1) < minx Then
                                            minx = xData(lim1 + i + 1)
                                            min = yData(lim1 + i + 1)
                                        End If
                                        If xData(lim1 + i + 1) > maxx Then
                                            maxx = xData(lim1 + i + 1)
                                            max = yData(lim1 + i + 1)
                                        End If

                                        ' Markers sit on both halves at every 20th node.
                                        If ShowMyMarks Or gr.chkShowMarkers.Checked Then
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                dataX(0) = xData(lim1 - i)
                                                dataY(0) = yData(lim1 - i)
                                                ' The marker legend text is "U " plus the curve
                                                ' string.
                                                caso = New GraphCurve("U " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                dataX(0) = xData(lim1 + i + 1)
                                                dataY(0) = yData(lim1 + i + 1)
                                                caso = New GraphCurve("U " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    'set axes titles
                                    gr.GraphTitle = lstr(2007) + " (" + MODprojectInfo.GeneralInfo.UnitS + ")"
                                    gr.XAxisTitle = ""
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                    Dim caso1 As GraphCurve
                                    ' The water-pressure curve uses plain curveWidth.
                                    caso1 = New GraphCurve("U " + className, myCurveColor, xData, yData)
                                    caso1.Width = curveWidth
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False

                                ElseIf type = lstr(2313) Then 'Surcharge ------------------------------------------------------------
                                    Dim firstOnly As Boolean
                                    ' Reset for each pair because loop locals keep their values.
                                    firstOnly = False

                                    Dim className As String
                                    className = generateCurveString(d, ix, el, True)

                                    myCurveColor = generateCurveColor()
                                    myCurveSymbol = generateCurveSymbol()

                                    Dim lim1 As Integer
                                    ' The node count comes from EL. QpresI and QpresJ are read at
                                    ' the same indices.
                                    lim1 = DesignSections(d).MyWall(el).EL.GetUpperBound(0)

                                    Dim xData(lim1 * 2 + 1) As Double
                                    Dim yData(lim1 * 2 + 1) As Double

                                    Dim conto As Integer
                                    For i As Integer = 0 To lim1
                                        conto = i * 2
                                        ' Both ends are negated, so a positive surcharge plots
                                        ' left of the axis. Example: QpresI = 10 and QpresJ = 12
                                        ' give -10 at index 2i and -12 at index 2i+1.
                                        xData(conto) = -DesignSections(d).MyWall(el).QpresI(i, ix)
                                        xData(conto + 1) = -DesignSections(d).MyWall(el).QpresJ(i, ix)
                                        yData(conto) = DesignSections(d).MyWall(el).EL(i)
                                        yData(conto + 1) = DesignSections(d).MyWall(el).EL(i)

                                        'searching for min and max values
                                        If xData(conto) < minx Then
                                            ' Both ends of each node are tested for the extremes.
                                            minx = xData(conto)
                                            min = yData(conto)
                                        End If
                                        If xData(conto) > maxx Then
                                            maxx = xData(conto)
                                            max = yData(conto)
                                        End If
                                        If xData(conto + 1) < minx Then
                                            minx = xData(conto + 1)
                                            min = yData(conto + 1)
                                        End If
                                        If xData(conto + 1) > maxx Then
                                            maxx = xData(conto + 1)
                                            max = yData(conto + 1)
                                        End If

                                        If ShowMyMarks Or gr.chkShowMarkers.Checked Then
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                dataX(0) = xData(conto)
                                                dataY(0) = yData(conto)
                                                ' The marker legend text is "Surch " plus the curve
                                                ' string.
                                                caso = New GraphCurve("Surch " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    'set axes titles
                                    gr.GraphTitle = lstr(2008) + " (" + MODprojectInfo.GeneralInfo.UnitS + ")"
                                    gr.XAxisTitle = ""
                                    ' Surcharge, seismic and stress titles take the stress unit
                                    ' UnitS, and the X title is left empty.
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                    Dim caso1 As GraphCurve
                                    ' The main surcharge curve uses plain curveWidth.
                                    caso1 = New GraphCurve("Surch " + className, myCurveColor, xData, yData)
                                    caso1.Width = curveWidth
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False

                                ElseIf type = lstr(2314) Then 'EQ -------------------------------------------------------------------
                                    Dim firstOnly As Boolean
                                    ' Reset for each pair because loop locals keep their values.
                                    firstOnly = False

                                    Dim className As String
                                    className = generateCurveString(d, ix, el, True)

                                    myCurveColor = generateCurveColor()
                                    myCurveSymbol = generateCurveSymbol()

                                    Dim lim1 As Integer
                                    ' The node count comes from EL. EQI and EQJ are read at the
                                    ' same indices.
                                    lim1 = DesignSections(d).MyWall(el).EL.GetUpperBound(0)

                                    Dim xData(lim1 * 2 + 1) As Double
                                    Dim yData(lim1 * 2 + 1) As Double

                                    Dim conto As Integer
                                    For i As Integer = 0 To lim1
                                        conto = i * 2
                                        ' EQ values are negated like the surcharge. Example: EQI =
                                        ' 6 and EQJ = 4 give -6 and -4 at indices 2i and 2i+1.
                                        xData(conto) = -DesignSections(d).MyWall(el).EQI(i, ix)
                                        xData(conto + 1) = -DesignSections(d).MyWall(el).EQJ(i, ix)
                                        yData(conto) = DesignSections(d).MyWall(el).EL(i)
                                        yData(conto + 1) = DesignSections(d).MyWall(el).EL(i)

                                        'searching for min and max values
                                        If xData(conto) < minx Then
                                            ' Both ends of each node are tested for the extremes.
                                            minx = xData(conto)
                                            min = yData(conto)
                                        End If
                                        If xData(conto) > maxx Then
                                            maxx = xData(conto)
                                            max = yData(conto)
                                        End If
                                        If xData(conto + 1) < minx Then
                                            minx = xData(conto + 1)
                                            min = yData(conto + 1)
                                        End If
                                        If xData(conto + 1) > maxx Then
                                            maxx = xData(conto + 1)
                                            max = yData(conto + 1)
                                        End If

                                        If ShowMyMarks Or gr.chkShowMarkers.Checked Then
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                dataX(0) = xData(conto)
                                                dataY(0) = yData(conto)
                                                ' The marker legend text is "EQ " plus the curve
                                                ' string.
                                                caso = New GraphCurve("EQ " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    'set axes titles
                                    gr.GraphTitle = lstr(2009) + " (" + MODprojectInfo.GeneralInfo.UnitS + ")"
                                    gr.XAxisTitle = ""
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                    Dim caso1 As GraphCurve
                                    ' The main EQ curve uses plain curveWidth.
                                    caso1 = New GraphCurve("EQ " + className, myCurveColor, xData, yData)
                                    caso1.Width = curveWidth
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False

                                ElseIf type = lstr(2315) Then 'all pressures ---------------------------------------------------------
                                    ' Four nested calls, one per pressure type, all with diag
                                    ' lstr(2300) and widthFactor 1. Each one is limited to the
                                    ' current section, stage and element, and adds its own
                                    ' extreme labels. This branch runs once for every
                                    ' stage/element pair that reaches it.
                                    addGraphs(gr, lstr(2300), lstr(2311), 1, d, ix, el)
                                    ' Each nested call passes through the lstr(2300) marker case
                                    ' and draws one pressure type for this pair. Each call can add
                                    ' its own two primary labels, so one pair can leave up to
                                    ' eight labels.
                                    addGraphs(gr, lstr(2300), lstr(2312), 1, d, ix, el)
                                    ' The surcharge call comes third, drawn after the spring and
                                    ' water-pressure curves.
                                    addGraphs(gr, lstr(2300), lstr(2313), 1, d, ix, el)
                                    ' The EQ call comes last, and its titles are then replaced
                                    ' below.
                                    addGraphs(gr, lstr(2300), lstr(2314), 1, d, ix, el)

                                    ' These titles are set after the nested calls so they replace
                                    ' the titles those calls left behind.
                                    gr.GraphTitle = lstr(2010)
                                    ' A fixed English word with UnitS. The outer call's own
                                    ' primary pair is not touched in this branch.
                                    gr.XAxisTitle = "Pressures (" + MODprojectInfo.GeneralInfo.UnitS + ")"
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                ElseIf type = lstr(2318) Then 'SigmaVt --------------------------------------------------------------
                                    Dim firstOnly As Boolean
                                    ' Reset for each pair because loop locals keep their values.
                                    firstOnly = False

                                    Dim className As String
                                    className = generateCurveString(d, ix, el, True)

                                    myCurveColor = generateCurveColor()
                                    myCurveSymbol = generateCurveSymbol()

                                    Dim lim1 As Integer
                                    ' The node count comes from EL. SvTL and SvTR are read at the
                                    ' same indices.
                                    lim1 = DesignSections(d).MyWall(el).EL.GetUpperBound(0)

                                    ' There are 2*(lim1+1) entries, with the left half reversed
                                    ' and the right half forward.
                                    Dim xData(lim1 * 2 + 1) As Double
                                    Dim yData(lim1 * 2 + 1) As Double

                                    For i As Integer = 0 To lim1
                                        ' Left vertical stress is negated and laid out backwards,
                                        ' right vertical stress forwards. This gives one polyline
                                        ' down the left side and up the right.
                                        xData(lim1 - i) = -DesignSections(d).MyWall(el).SvTL(i, ix)
                                        ' The values are not divided by S. Example: SvTL = 120 and
                                        ' SvTR = 90 give -120 at index lim1-i and 90 at index
                                        ' lim1+i+1.
                                        xData(lim1 + i + 1) = DesignSections(d).MyWall(el).SvTR(i, ix)
                                        yData(lim1 - i) = DesignSections(d).MyWall(el).EL(i)
                                        yData(lim1 + i + 1) = DesignSections(d).MyWall(el).EL(i)

                                        'searching for min and max values
                                        If xData(lim1 - i) < minx Then
                                            ' Both halves are tested at each node for the
                                            ' extremes.
                                            minx = xData(lim1 - i)
                                            min = yData(lim1 - i)
                                        End If
                                        If xData(lim1 - i) > maxx Then
                                            maxx = xData(lim1 - i)
                                            max = yData(lim1 - i)
                                        End If
                                        If xData(lim1 + i + 1) < minx Then
                                            minx = xData(lim1 + i + 1)
                                            min = yData(lim1 + i + 1)
                                        End If
                                        If xData(lim1 + i + 1) > maxx Then
                                            maxx = xData(lim1 + i + 1)
                                            max = yData(lim1 + i + 1)
                                        End If

                                        ' Markers sit on both halves at every 20th node.
                                        If ShowMyMarks Or gr.chkShowMarkers.Checked Then
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                dataX(0) = xData(lim1 - i)
                                                dataY(0) = yData(lim1 - i)
                                                ' The marker legend text is "SigmaVt " plus the
                                                ' curve string.
                                                caso = New GraphCurve("SigmaVt " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                dataX(0) = xData(lim1 + i + 1)
                                                dataY(0) = yData(lim1 + i + 1)
                                                caso = New GraphCurve("SigmaVt " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    'set axes titles
                                    gr.GraphTitle = lstr(2013) + " (" + MODprojectInfo.GeneralInfo.UnitS + ")"
                                    gr.XAxisTitle = ""
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                    Dim caso1 As GraphCurve
                                    ' The main curve uses plain curveWidth.
                                    caso1 = New GraphCurve("SigmaVt " + className, myCurveColor, xData, yData)
                                    caso1.Width = curveWidth
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False

                                ElseIf type = lstr(2319) Then 'SigmaV ---------------------------------------------------------------
                                    Dim firstOnly As Boolean
                                    ' Reset for each pair because loop locals keep their values.
                                    firstOnly = False

                                    Dim className As String
                                    className = generateCurveString(d, ix, el, True)

                                    myCurveColor = generateCurveColor()
                                    myCurveSymbol = generateCurveSymbol()

                                    Dim lim1 As Integer
                                    ' The node count comes from EL. SvL and SvR are read at the
                                    ' same indices.
                                    lim1 = DesignSections(d).MyWall(el).EL.GetUpperBound(0)

                                    Dim xData(lim1 * 2 + 1) As Double
                                    Dim yData(lim1 * 2 + 1) As Double

                                    For i As Integer = 0 To lim1
                                        ' Same mirrored layout as SigmaVt, using SvL and SvR.
                                        xData(lim1 - i) = -DesignSections(d).MyWall(el).SvL(i, ix)
                                        ' Example: SvL = 100 and SvR = 60 give -100 and 60 at the
                                        ' mirrored indices, without division by S.
                                        xData(lim1 + i + 1) = DesignSections(d).MyWall(el).SvR(i, ix)
                                        yData(lim1 - i) = DesignSections(d).MyWall(el).EL(i)
                                        yData(lim1 + i + 1) = DesignSections(d).MyWall(el).EL(i)

                                        'searching for min and max values
                                        If xData(lim1 - i) < minx Then
                                            ' Both halves are tested at each node for the
                                            ' extremes.
                                            minx = xData(lim1 - i)
                                            min = yData(lim1 - i)
                                        End If
                                        If xData(lim1 - i) > maxx Then
                                            maxx = xData(lim1 - i)
                                            max = yData(lim1 - i)
                                        End If
                                        If xData(lim1 + i + 1) < minx Then
                                            minx = xData(lim1 + i + 1)
                                            min = yData(lim1 + i + 1)
                                        End If
                                        If xData(lim1 + i + 1) > maxx Then
                                            maxx = xData(lim1 + i + 1)
                                            max = yData(lim1 + i + 1)
                                        End If

                                        ' Markers sit on both halves at every 20th node.
                                        If ShowMyMarks Or gr.chkShowMarkers.Checked Then
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                dataX(0) = xData(lim1 - i)
                                                dataY(0) = yData(lim1 - i)
                                                ' The marker legend text is "SigmaV " plus the curve
                                                ' string.
                                                caso = New GraphCurve("SigmaV " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                dataX(0) = xData(lim1 + i + 1)
                                                dataY(0) = yData(lim1 + i + 1)
                                                caso = New GraphCurve("SigmaV " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    'set axes titles
                                    gr.GraphTitle = lstr(2014) + " (" + MODprojectInfo.GeneralInfo.UnitS + ")"
                                    gr.XAxisTitle = ""
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                    Dim caso1 As GraphCurve
                                    ' The main curve uses plain curveWidth.
                                    caso1 = New GraphCurve("SigmaV " + className, myCurveColor, xData, yData)
                                    caso1.Width = curveWidth
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False

                                ElseIf type = lstr(2316) Then 'Net water pressure ---------------------------------------------------
                                    Dim firstOnly As Boolean
                                    ' Reset for each pair because loop locals keep their values.
                                    firstOnly = False

                                    Dim className As String
                                    className = generateCurveString(d, ix, el, True)

                                    myCurveColor = generateCurveColor()
                                    myCurveSymbol = generateCurveSymbol()

                                    Dim lim1 As Integer
                                    ' The node count comes from EL. Wnet is read for stage ix.
                                    lim1 = DesignSections(d).MyWall(el).EL.GetUpperBound(0)

                                    ' One point per node.
                                    Dim xData(lim1) As Double
                                    Dim yData(lim1) As Double

                                    For i As Integer = 0 To lim1
                                        ' Net water pressure is one-sided and not negated, one
                                        ' point per node.
                                        xData(i) = DesignSections(d).MyWall(el).Wnet(i, ix)
                                        yData(i) = DesignSections(d).MyWall(el).EL(i)

                                        'searching for min and max values
                                        If xData(i) < minx Then
                                            ' Example: Wnet values 0, 15, -5 at nodes 0..2 give
                                            ' the minimum label (-5; EL(2)) and the maximum label
                                            ' (15; EL(1)).
                                            minx = xData(i)
                                            min = yData(i)
                                        End If
                                        If xData(i) > maxx Then
                                            maxx = xData(i)
                                            max = yData(i)
                                        End If

                                        If ShowMyMarks Or gr.chkShowMarkers.Checked Then
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                dataX(0) = xData(i)
                                                dataY(0) = yData(i)
                                                ' The marker legend text is "NetU " plus the curve
                                                ' string.
                                                caso = New GraphCurve("NetU " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    'set axes titles
                                    gr.GraphTitle = lstr(2011) + " (" + MODprojectInfo.GeneralInfo.UnitS + ")"
                                    gr.XAxisTitle = ""
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                    Dim caso1 As GraphCurve
                                    ' The main curve uses plain curveWidth.
                                    caso1 = New GraphCurve("NetU " + className, myCurveColor, xData, yData)
                                    caso1.Width = curveWidth
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False

                                ElseIf type = lstr(2317) Then 'Net horizontal pressure ----------------------------------------------
                                    Dim firstOnly As Boolean
                                    ' Reset for each pair because loop locals keep their values.
                                    firstOnly = False

                                    Dim className As String
                                    className = generateCurveString(d, ix, el, True)

                                    myCurveColor = generateCurveColor()
                                    myCurveSymbol = generateCurveSymbol()

                                    Dim lim1 As Integer
                                    ' The node count comes from EL. WIL and WJL are read at the
                                    ' same indices.
                                    lim1 = DesignSections(d).MyWall(el).EL.GetUpperBound(0)

                                    Dim xData(lim1 * 2 + 1) As Double
                                    Dim yData(lim1 * 2 + 1) As Double

                                    Dim conto As Integer
                                    For i As Integer = 0 To lim1
                                        conto = i * 2
                                        ' The values are neither negated nor divided by S.
                                        ' Example: WIL = 8 and WJL = 11 put 8 at index 2i and 11
                                        ' at 2i+1.
                                        xData(conto) = DesignSections(d).MyWall(el).WIL(i, ix)
                                        xData(conto + 1) = DesignSections(d).MyWall(el).WJL(i, ix)
                                        yData(conto) = DesignSections(d).MyWall(el).EL(i)
                                        yData(conto + 1) = DesignSections(d).MyWall(el).EL(i)

                                        'searching for min and max values
                                        If xData(conto) < minx Then
                                            ' Both ends of each node are tested for the extremes.
                                            minx = xData(conto)
                                            min = yData(conto)
                                        End If
                                        If xData(conto) > maxx Then
                                            maxx = xData(conto)
                                            max = yData(conto)
                                        End If
                                        If xData(conto + 1) < minx Then
                                            minx = xData(conto + 1)
                                            min = yData(conto + 1)
                                        End If
                                        If xData(conto + 1) > maxx Then
                                            maxx = xData(conto + 1)
                                            max = yData(conto + 1)
                                        End If

                                        If ShowMyMarks Or gr.chkShowMarkers.Checked Then
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                dataX(0) = xData(conto)
                                                dataY(0) = yData(conto)
                                                ' The marker legend text is "NetH " plus the curve
                                                ' string.
                                                caso = New GraphCurve("NetH " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    'set axes titles
                                    gr.GraphTitle = lstr(2012) + " (" + MODprojectInfo.GeneralInfo.UnitF + "/" + MODprojectInfo.GeneralInfo.UnitL + ")"
                                    ' Net horizontal pressure is titled in force per UnitL, unlike
                                    ' the other pressure diagrams.
                                    gr.XAxisTitle = ""
                                    ' The Y title is elevation in UnitL, as in every profile
                                    ' diagram.
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                    Dim caso1 As GraphCurve
                                    ' The main curve uses plain curveWidth.
                                    caso1 = New GraphCurve("NetH " + className, myCurveColor, xData, yData)
                                    caso1.Width = curveWidth
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False

                                ElseIf type = lstr(2320) Then 'Dx -------------------------------------------------------------------
                                    Dim firstOnly As Boolean
                                    ' Reset for each pair because loop locals keep their values.
                                    firstOnly = False

                                    Dim className As String
                                    className = generateCurveString(d, ix, el, True)

                                    myCurveColor = generateCurveColor()
                                    myCurveSymbol = generateCurveSymbol()

                                    Dim lim1 As Integer
                                    ' The node count comes from EL. dx is read for stage ix.
                                    lim1 = DesignSections(d).MyWall(el).EL.GetUpperBound(0)

                                    ' One point per node.
                                    Dim xData(lim1) As Double
                                    Dim yData(lim1) As Double

                                    For i As Integer = 0 To lim1
                                        ' Displacement per node as stored, with no division by S.
                                        xData(i) = DesignSections(d).MyWall(el).dx(i, ix)
                                        yData(i) = DesignSections(d).MyWall(el).EL(i)

                                        'searching for min and max values
                                        If xData(i) < minx Then
                                            ' Example: dx values 0.012, 0.030, 0.021 give the
                                            ' labels (0.01; EL(0)) and (0.03; EL(1)) after
                                            ' rounding to two decimals.
                                            minx = xData(i)
                                            min = yData(i)
                                        End If
                                        If xData(i) > maxx Then
                                            maxx = xData(i)
                                            max = yData(i)
                                        End If

                                        ' Markers sit at every 20th node.
                                        If ShowMyMarks Or gr.chkShowMarkers.Checked Then
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                dataX(0) = xData(i)
                                                dataY(0) = yData(i)
                                                ' The marker legend text is "Dx " plus the curve
                                                ' string.
                                                caso = New GraphCurve("Dx " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    'set axes titles
                                    gr.GraphTitle = lstr(2015)
                                    ' The X title carries the displacement unit UnitD.
                                    gr.XAxisTitle = lstr(2050) + " (" + MODprojectInfo.GeneralInfo.UnitD + ")"
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                    Dim caso1 As GraphCurve
                                    ' The main curve uses plain curveWidth.
                                    caso1 = New GraphCurve("Dx " + className, myCurveColor, xData, yData)
                                    caso1.Width = curveWidth
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False

                                ElseIf type = lstr(2321) Then 'Stress check ---------------------------------------------------------
                                    Dim firstOnly As Boolean
                                    ' Reset for each pair because loop locals keep their values.
                                    firstOnly = False

                                    Dim className As String
                                    className = generateCurveString(d, ix, el, True)

                                    myCurveColor = generateCurveColor()
                                    myCurveSymbol = generateCurveSymbol()

                                    Dim lim1 As Integer
                                    ' The node count comes from EL. StressCheck is read for stage
                                    ' ix.
                                    lim1 = DesignSections(d).MyWall(el).EL.GetUpperBound(0)

                                    ' One point per node.
                                    Dim xData(lim1) As Double
                                    Dim yData(lim1) As Double

                                    For i As Integer = 0 To lim1
                                        ' The stress ratio per node is plotted as stored. The axis
                                        ' title comes from lstr(2051) with no unit.
                                        xData(i) = DesignSections(d).MyWall(el).StressCheck(i, ix)
                                        yData(i) = DesignSections(d).MyWall(el).EL(i)

                                        'searching for min and max values
                                        If xData(i) < minx Then
                                            ' Example: ratios 0.3, 0.92, 0.6 give the labels (0.3;
                                            ' EL(0)) and (0.92; EL(1)).
                                            minx = xData(i)
                                            min = yData(i)
                                        End If
                                        If xData(i) > maxx Then
                                            maxx = xData(i)
                                            max = yData(i)
                                        End If

                                        ' Markers sit at every 20th node.
                                        If ShowMyMarks Or gr.chkShowMarkers.Checked Then
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                dataX(0) = xData(i)
                                                dataY(0) = yData(i)
                                                ' The marker legend text is "STR " plus the curve
                                                ' string.
                                                caso = New GraphCurve("STR " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    'set axes titles
                                    gr.GraphTitle = lstr(2016)
                                    gr.XAxisTitle = lstr(2051)
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                    Dim caso1 As GraphCurve
                                    ' The main curve uses plain curveWidth.
                                    caso1 = New GraphCurve("STR " + className, myCurveColor, xData, yData)
                                    caso1.Width = curveWidth
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False
                                End If

                            ElseIf diag = lstr(2350) And WallElementsExists(d, el) Then 'Net Support (wall elements)

                                ' This is the S of the wall section assigned to this element at
                                ' stage ix, and every Net Support value below is divided by it.
                                ' WallProperty needs an entry for every selected stage. If S is 0,
                                ' Double division yields Infinity or NaN instead of raising an
                                ' error.
                                n = WallSections(DesignSections(d).WallElements(el).WallProperty(ix)).S

                                If type = lstr(2305) Then 'M -------------------------------------------------------------------------
                                    ' Reset for each pair because loop locals keep their values.
                                    Dim firstOnly As Boolean
                                    firstOnly = False

                                    Dim className As String
                                    ' Stage and element both go into the curve string, and the
                                    ' element index is also placed in front of it below.
                                    className = generateCurveString(d, ix, el, True)

                                    myCurveSymbol = generateCurveSymbol()
                                    myCurveColor = generateCurveColor()

                                    Dim lim1 As Integer
                                    ' The node count comes from WallElements, not MyWall.
                                    lim1 = DesignSections(d).WallElements(el).EL.GetUpperBound(0)

                                    ' Two entries per node, MI then MJ, stored forward.
                                    Dim xData(lim1 * 2 + 1) As Double
                                    Dim yData(lim1 * 2 + 1) As Double

                                    Dim conto As Integer
                                    For i As Integer = 0 To lim1
                                        conto = i * 2
                                        ' Example: MI = 90 and MJ = 84 with n = 1.2 give -75 at
                                        ' index 2i and -70 at 2i+1, both at EL(i).
                                        xData(conto) = -DesignSections(d).WallElements(el).MI(i, ix) / n
                                        xData(conto + 1) = -DesignSections(d).WallElements(el).MJ(i, ix) / n
                                        yData(conto) = DesignSections(d).WallElements(el).EL(i)
                                        yData(conto + 1) = DesignSections(d).WallElements(el).EL(i)

                                        'searching for min and max values
                                        If xData(conto) < minx Then
                                            ' Both ends of each node are tested for the extremes.
                                            minx = xData(conto)
                                            min = yData(conto)
                                        End If
                                        If xData(conto + 1) < minx Then
                                            minx = xData(conto + 1)
                                            min = yData(conto + 1)
                                        End If
                                        If xData(conto) > maxx Then
                                            maxx = xData(conto)
                                            max = yData(conto)
                                        End If
                                        If xData(conto + 1) > maxx Then
                                            maxx = xData(conto + 1)
                                            max = yData(conto + 1)
                                        End If

                                        If ShowMyMarks Or gr.chkShowMarkers.Checked Then
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                dataX(0) = xData(conto)
                                                dataY(0) = yData(conto)
                                                ' The legend puts the element index right after the
                                                ' symbol. Element 2 gives "M2_" followed by the
                                                ' curve string.
                                                caso = New GraphCurve("M" & el & "_" & className, myCurveColor, dataX, dataY)
                                                ' Single-point marker at width 1. Its label
                                                ' visibility is settled by firstOnly.
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    'adding the envelope once
                                    If Not envelopeAdded And graph.showEnvelope.Checked Then
                                        ' The nested envelope reads the wall results behind
                                        ' lstr(2308) from MyWall, not from WallElements, even
                                        ' inside Net Support.
                                        addGraphs(graph, lstr(2300), lstr(2308), 2)
                                        ' Set after the nested call, so later pairs of this call
                                        ' skip the envelope.
                                        envelopeAdded = True
                                    End If

                                    Dim caso1 As GraphCurve
                                    ' The main curve repeats the marker's legend text with the
                                    ' element index.
                                    caso1 = New GraphCurve("M" & el & "_" & className, myCurveColor, xData, yData)
                                    ' widthFactor scales the Net Support moment curve as well.
                                    caso1.Width = curveWidth * widthFactor
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False

                                    'set axes titles
                                    gr.GraphTitle = lstr(2000) + " (" + lstr(2348) + ")"
                                    ' lstr(2348) is appended to the Net Support titles so they
                                    ' differ from the wall diagrams.
                                    gr.XAxisTitle = lstr(2049) + " (" + MODprojectInfo.GeneralInfo.UnitM + "/" + MODprojectInfo.GeneralInfo.UnitL + ")"
                                    ' The elevation title matches the wall diagrams.
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                ElseIf type = lstr(2352) Then 'Mcap -----------------------------------------------------------------
                                    Dim firstOnly As Boolean
                                    ' Reset for each pair because loop locals keep their values.
                                    firstOnly = False

                                    Dim className As String
                                    ' Stage -1 is passed, so the legend carries no stage.
                                    className = generateCurveString(d, -1, el, True)

                                    myCurveColor = generateCurveColor()
                                    myCurveSymbol = generateCurveSymbol()

                                    ' Only the option on gr is enabled. The fill lines read
                                    ' graph's option.
                                    gr.fillEnvelope.Enabled = True

                                    Dim curveColor1 As System.Drawing.Color = System.Drawing.Color.FromArgb(100, myCurveColor.R, myCurveColor.G, myCurveColor.B)
                                    Dim lim1 As Integer
                                    ' The node count comes from WallElements. MultL and MultR are
                                    ' read at the same nodes.
                                    lim1 = DesignSections(d).WallElements(el).EL.GetUpperBound(0)

                                    Dim xData(lim1 * 2 + 1) As Double
                                    Dim yData(lim1 * 2 + 1) As Double

                                    Dim conto As Integer
                                    For i As Integer = 0 To lim1
                                        conto = i * 2
                                        ' Left capacity is negated and right capacity kept
                                        ' positive, both divided by the section S, in the mirrored
                                        ' layout.
                                        xData(lim1 - i) = -DesignSections(d).WallElements(el).MultL(i, ix) / n
                                        ' Both halves use EL(i) of the wall element.
                                        yData(lim1 - i) = DesignSections(d).WallElements(el).EL(i)
                                        xData(lim1 + i + 1) = DesignSections(d).WallElements(el).MultR(i, ix) / n
                                        yData(lim1 + i + 1) = DesignSections(d).WallElements(el).EL(i)

                                        'searching for min and max values
                                        If xData(lim1 - i) < minx Then
                                            ' Both halves are tested at each node for the
                                            ' extremes.
                                            minx = xData(lim1 - i)
                                            min = yData(lim1 - i)
                                        End If
                                        If xData(lim1 - i) > maxx Then
                                            maxx = xData(lim1 - i)
                                            max = yData(lim1 - i)
                                        End If
                                        If xData(lim1 + i + 1) < minx Then
                                            minx = xData(lim1 + i + 1)
                                            min = yData(lim1 + i + 1)
                                        End If
                                        If xData(lim1 + i + 1) > maxx Then
                                            maxx = xData(lim1 + i + 1)
                                            max = yData(lim1 + i + 1)
                                        End If

                                        ' A fill line is drawn every fifth node, joining left and
                                        ' right capacity.
                                        If graph.fillEnvelope.Checked = True Then
                                            If i Mod 5 = 0 Then
                                                Dim FillOnly(1) As Double
                                                Dim FillOnlyEL(1) As Double
                                                FillOnly(0) = xData(lim1 - i)
                                                FillOnlyEL(0) = yData(lim1 - i)
                                                FillOnly(1) = xData(lim1 + i + 1)
                                                FillOnlyEL(1) = yData(lim1 + i + 1)

                                                Dim newCurveFill As GraphCurve = New GraphCurve("", curveColor1, FillOnly, FillOnlyEL)
                                                newCurveFill.Width = curveWidth
                                                gr.addCurve(newCurveFill, False)
                                            End If
                                        End If

                                        If gr.chkShowMarkers.Checked = True Then
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                dataX(0) = xData(lim1 - i)
                                                dataY(0) = yData(lim1 - i)
                                                ' The legend text here carries no element index,
                                                ' unlike the Net Support M, V, P and STR curves.
                                                caso = New GraphCurve("Mcap " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                dataX(0) = xData(lim1 + i + 1)
                                                dataY(0) = yData(lim1 + i + 1)
                                                caso = New GraphCurve("Mcap " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    'set axes titles
                                    gr.GraphTitle = lstr(2000)
                                    gr.XAxisTitle = lstr(2049) + " (" + MODprojectInfo.GeneralInfo.UnitM + "/" + MODprojectInfo.GeneralInfo.UnitL + ")"
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                    Dim caso1 As GraphCurve
                                    ' The outline is added last, with widthFactor applied.
                                    caso1 = New GraphCurve("Mcap " + className, myCurveColor, xData, yData)
                                    caso1.Width = curveWidth * widthFactor
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False

                                ElseIf type = lstr(2306) Then 'V --------------------------------------------------------------------
                                    gr.showEnvelope.Enabled = True
                                    ' Both envelope options are re-enabled, as in the wall V
                                    ' branch.
                                    gr.fillEnvelope.Enabled = True

                                    Dim firstOnly As Boolean
                                    firstOnly = False

                                    Dim className As String
                                    ' Stage and element both go into the curve string.
                                    className = generateCurveString(d, ix, el, True)

                                    myCurveColor = generateCurveColor()
                                    myCurveSymbol = generateCurveSymbol()

                                    Dim lim1 As Integer
                                    ' The node count comes from WallElements. VI and VJ are read
                                    ' at the same nodes.
                                    lim1 = DesignSections(d).WallElements(el).EL.GetUpperBound(0)

                                    Dim xData(lim1 * 2 + 1) As Double
                                    Dim yData(lim1 * 2 + 1) As Double

                                    Dim conto As Integer
                                    For i As Integer = 0 To lim1
                                        conto = i * 2
                                        ' Example: VI = 36 and VJ = 30 with n = 1.2 give 30 at
                                        ' index 2i and 25 at 2i+1.
                                        xData(conto) = DesignSections(d).WallElements(el).VI(i, ix) / n
                                        xData(conto + 1) = DesignSections(d).WallElements(el).VJ(i, ix) / n
                                        yData(conto) = DesignSections(d).WallElements(el).EL(i)
                                        yData(conto + 1) = DesignSections(d).WallElements(el).EL(i)

                                        'searching for min and max values
                                        If xData(conto) < minx Then
                                            ' Both ends of each node are tested for the extremes.
                                            minx = xData(conto)
                                            min = yData(conto)
                                        End If
                                        If xData(conto + 1) < minx Then
                                            minx = xData(conto + 1)
                                            min = yData(conto + 1)
                                        End If
                                        If xData(conto) > maxx Then
                                            maxx = xData(conto)
                                            max = yData(conto)
                                        End If
                                        If xData(conto + 1) > maxx Then
                                            maxx = xData(conto + 1)
                                            max = yData(conto + 1)
                                        End If

                                        If ShowMyMarks Or gr.chkShowMarkers.Checked Then
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                dataX(0) = xData(conto)
                                                dataY(0) = yData(conto)
                                                ' The legend text puts the element index right after
                                                ' V, as in "V2_".
                                                caso = New GraphCurve("V" & el & "_" & className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    'adding the envelope once
                                    If Not envelopeAdded And graph.showEnvelope.Checked Then
                                        ' Same nested shear envelope as the wall branch. It is
                                        ' drawn once per call, at double width, into graph.
                                        addGraphs(graph, lstr(2300), lstr(2309), 2)
                                        envelopeAdded = True
                                    End If

                                    Dim caso1 As GraphCurve
                                    ' The main curve repeats the marker's legend text.
                                    caso1 = New GraphCurve("V" & el & "_" & className, myCurveColor, xData, yData)
                                    caso1.Width = curveWidth * widthFactor
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False

                                    'set axes titles
                                    gr.GraphTitle = lstr(2001) + " (" + lstr(2348) + ")"
                                    ' The X title uses UnitF/UnitL. The graph title carries
                                    ' lstr(2348).
                                    gr.XAxisTitle = lstr(2001) + " (" + MODprojectInfo.GeneralInfo.UnitF + "/" + MODprojectInfo.GeneralInfo.UnitL + ")"
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                ElseIf type = lstr(2353) Then 'Vcap -----------------------------------------------------------------
                                    Dim firstOnly As Boolean
                                    ' Reset for each pair because loop locals keep their values.
                                    firstOnly = False

                                    Dim className As String
                                    ' Stage -1 is passed, so the legend carries no stage.
                                    className = generateCurveString(d, -1, el, True)

                                    myCurveColor = generateCurveColor()
                                    myCurveSymbol = generateCurveSymbol()

                                    ' Enables gr's fill option. The fill lines follow graph's.
                                    gr.fillEnvelope.Enabled = True

                                    Dim curveColor1 As System.Drawing.Color = System.Drawing.Color.FromArgb(100, myCurveColor.R, myCurveColor.G, myCurveColor.B)
                                    Dim lim1 As Integer
                                    ' The node count comes from WallElements. VultL and VultR are
                                    ' read at the same nodes.
                                    lim1 = DesignSections(d).WallElements(el).EL.GetUpperBound(0)

                                    Dim xData(lim1 * 2 + 1) As Double
                                    Dim yData(lim1 * 2 + 1) As Double

                                    Dim conto As Integer
                                    For i As Integer = 0 To lim1
                                        conto = i * 2
                                        ' Mirrored shear capacity, divided by the section S.
                                        xData(lim1 - i) = -DesignSections(d).WallElements(el).VultL(i, ix) / n
                                        ' Both halves use EL(i) of the wall element.
                                        yData(lim1 - i) = DesignSections(d).WallElements(el).EL(i)
                                        xData(lim1 + i + 1) = DesignSections(d).WallElements(el).VultR(i, ix) / n
                                        yData(lim1 + i + 1) = DesignSections(d).WallElements(el).EL(i)

                                        'searching for min and max values
                                        If xData(lim1 - i) < minx Then
                                            ' Both halves are tested at each node for the
                                            ' extremes.
                                            minx = xData(lim1 - i)
                                            min = yData(lim1 - i)
                                        End If
                                        If xData(lim1 - i) > maxx Then
                                            maxx = xData(lim1 - i)
                                            max = yData(lim1 - i)
                                        End If
                                        If xData(lim1 + i + 1) < minx Then
                                            minx = xData(lim1 + i + 1)
                                            min = yData(lim1 + i + 1)
                                        End If
                                        If xData(lim1 + i + 1) > maxx Then
                                            maxx = xData(lim1 + i + 1)
                                            max = yData(lim1 + i + 1)
                                        End If

                                        ' A fill line is drawn every fifth node.
                                        If graph.fillEnvelope.Checked = True Then
                                            If i Mod 5 = 0 Then
                                                Dim FillOnly(1) As Double
                                                Dim FillOnlyEL(1) As Double
                                                FillOnly(0) = xData(lim1 - i)
                                                FillOnlyEL(0) = yData(lim1 - i)
                                                FillOnly(1) = xData(lim1 + i + 1)
                                                FillOnlyEL(1) = yData(lim1 + i + 1)

                                                Dim newCurveFill As GraphCurve = New GraphCurve("", curveColor1, FillOnly, FillOnlyEL)
                                                newCurveFill.Width = curveWidth
                                                gr.addCurve(newCurveFill, False)
                                            End If
                                        End If

                                        If gr.chkShowMarkers.Checked = True Then
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                dataX(0) = xData(lim1 - i)
                                                dataY(0) = yData(lim1 - i)
                                                ' The marker legend has no element index.
                                                caso = New GraphCurve("Vcap " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                dataX(0) = xData(lim1 + i + 1)
                                                dataY(0) = yData(lim1 + i + 1)
                                                caso = New GraphCurve("Vcap " + className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    'set axes titles
                                    gr.GraphTitle = lstr(2001)
                                    gr.XAxisTitle = lstr(2001) + " (" + MODprojectInfo.GeneralInfo.UnitF + "/" + MODprojectInfo.GeneralInfo.UnitL + ")"
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                    Dim caso1 As GraphCurve
                                    ' The outline is added last, with widthFactor applied.
                                    caso1 = New GraphCurve("Vcap " + className, myCurveColor, xData, yData)
                                    caso1.Width = curveWidth * widthFactor
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False

                                ElseIf type = lstr(2307) Then 'P --------------------------------------------------------------------
                                    Dim firstOnly As Boolean
                                    ' Reset for each pair because loop locals keep their values.
                                    firstOnly = False

                                    Dim className As String
                                    className = generateCurveString(d, ix, el, True)

                                    myCurveColor = generateCurveColor()
                                    myCurveSymbol = generateCurveSymbol()

                                    Dim lim1 As Integer
                                    ' The node count comes from WallElements. P is read for stage
                                    ' ix.
                                    lim1 = DesignSections(d).WallElements(el).EL.GetUpperBound(0)

                                    Dim xData(lim1) As Double
                                    Dim yData(lim1) As Double

                                    For i As Integer = 0 To lim1
                                        ' Pressure per node divided by the section S, not negated.
                                        xData(i) = DesignSections(d).WallElements(el).P(i, ix) / n
                                        ' Each point is paired with its node's elevation.
                                        yData(i) = DesignSections(d).WallElements(el).EL(i)

                                        'searching for min and max values
                                        If xData(i) < minx Then
                                            ' Example: P = 24 with n = 1.2 gives x = 20 at that
                                            ' elevation.
                                            minx = xData(i)
                                            min = yData(i)
                                        End If
                                        If xData(i) > maxx Then
                                            maxx = xData(i)
                                            max = yData(i)
                                        End If

                                        ' Markers sit at every 20th node.
                                        If ShowMyMarks Or gr.chkShowMarkers.Checked Then
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                dataX(0) = xData(i)
                                                dataY(0) = yData(i)
                                                ' The legend text puts the element index right after
                                                ' P, as in "P1_".
                                                caso = New GraphCurve("P" & el & "_" & className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    'set axes titles
                                    gr.GraphTitle = lstr(2002) + " (" + lstr(2348) + ")"
                                    ' The X title uses UnitF/UnitL. The graph title carries
                                    ' lstr(2348).
                                    gr.XAxisTitle = lstr(2002) + " (" + MODprojectInfo.GeneralInfo.UnitF + "/" + MODprojectInfo.GeneralInfo.UnitL + ")"
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                    Dim caso1 As GraphCurve
                                    ' The main curve uses plain curveWidth.
                                    caso1 = New GraphCurve("P" & el & "_" & className, myCurveColor, xData, yData)
                                    caso1.Width = curveWidth
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False

                                ElseIf type = lstr(2321) Then 'Stress check ---------------------------------------------------------
                                    Dim firstOnly As Boolean
                                    ' Reset for each pair because loop locals keep their values.
                                    firstOnly = False

                                    Dim className As String
                                    className = generateCurveString(d, ix, el, True)

                                    myCurveColor = generateCurveColor()
                                    myCurveSymbol = generateCurveSymbol()

                                    Dim lim1 As Integer
                                    ' The node count comes from WallElements. StressCheck is read
                                    ' for stage ix.
                                    lim1 = DesignSections(d).WallElements(el).EL.GetUpperBound(0)

                                    Dim xData(lim1) As Double
                                    Dim yData(lim1) As Double

                                    For i As Integer = 0 To lim1
                                        ' Stress ratio as stored. It is not divided by the section
                                        ' S.
                                        xData(i) = DesignSections(d).WallElements(el).StressCheck(i, ix)
                                        ' Each ratio is paired with its node's elevation.
                                        yData(i) = DesignSections(d).WallElements(el).EL(i)

                                        'searching for min and max values
                                        If xData(i) < minx Then
                                            ' Example: ratios 0.5 and 1.05 at two nodes give the
                                            ' labels (0.5; …) and (1.05; …) at their elevations.
                                            minx = xData(i)
                                            min = yData(i)
                                        End If
                                        If xData(i) > maxx Then
                                            maxx = xData(i)
                                            max = yData(i)
                                        End If

                                        ' Markers sit at every 20th node.
                                        If ShowMyMarks Or gr.chkShowMarkers.Checked Then
                                            If i Mod 20 = 0 Then
                                                Dim dataX(0), dataY(0) As Double
                                                Dim caso As GraphCurve

                                                dataX(0) = xData(i)
                                                dataY(0) = yData(i)
                                                ' The legend text puts the element index right after
                                                ' STR.
                                                caso = New GraphCurve("STR" & el & "_" & className, myCurveColor, dataX, dataY)
                                                caso.Width = 1
                                                caso.ShowMarker = True
                                                caso.Symbol = myCurveSymbol
                                                gr.addCurve(caso, False)
                                                caso.myCurve.Symbol.Size = 5

                                                'setting legend
                                                If Not firstOnly Then
                                                    caso.myCurve.Label.IsVisible = True
                                                    firstOnly = True
                                                End If
                                            End If
                                        End If
                                    Next

                                    'set axes titles
                                    gr.GraphTitle = lstr(2016) + " (" + lstr(2348) + ")"
                                    ' The X title is lstr(2051) with no unit.
                                    gr.XAxisTitle = lstr(2051)
                                    gr.YAxisTitle = lstr(2033) + " (" + MODprojectInfo.GeneralInfo.UnitL + ")"

                                    Dim caso1 As GraphCurve
                                    ' The main curve uses plain curveWidth.
                                    caso1 = New GraphCurve("STR" & el & "_" & className, myCurveColor, xData, yData)
                                    caso1.Width = curveWidth
                                    gr.addCurve(caso1)
                                    If firstOnly Then caso1.myCurve.Label.IsVisible = False
                                End If
                            End If

                        Next
                    End If
                Next

            Next

            'setting max & min values
            If min < 9.9 * (10 ^ (+10)) And max > -(9.9 * (10 ^ (+10))) Then
                ' Each label reads "(x; y)" with both numbers rounded to 2 decimals. It is
                ' anchored at that data point in axis units, left and top aligned. Math.Round
                ' rounds halves to even, so 1.125 becomes 1.12. ToString follows the current
                ' culture and may write a decimal comma, which the "; " separator keeps apart from
                ' the pair.
                Dim cTXT As ZedGraph.TextObj = New ZedGraph.TextObj("(" + Math.Round(minx, 2).ToString + "; " + Math.Round(min, 2).ToString + ")", minx, min, CoordType.AxisXYScale, AlignH.Left, AlignV.Top)
                CTXT.ZOrder = 6
                ' Border and fill are hidden, so only the text is drawn over the curves.
                CTXT.FontSpec.Border.IsVisible = False
                CTXT.FontSpec.Fill.IsVisible = False
                ' Font size 8 keeps the label small next to the curves.
                CTXT.fontSpec.Size = 8

                ' The label is added to gr's pane. The nested envelope calls add their own labels
                ' to graph's pane.
                gr.graphControl.GraphPane.GraphObjList.Add(CTXT)

                ' Example: maxx = 7.126 and max = -2.5 give the text "(7.13; -2.5)", anchored at
                ' (7.126, -2.5).
                Dim cTXT1 As ZedGraph.TextObj = New ZedGraph.TextObj("(" + Math.Round(maxx, 2).ToString + "; " + Math.Round(max, 2).ToString + ")", maxx, max, CoordType.AxisXYScale, AlignH.Left, AlignV.Top)
                CTXT1.ZOrder = 6
                CTXT1.FontSpec.Border.IsVisible = False
                CTXT1.FontSpec.Fill.IsVisible = False
                CTXT1.fontSpec.Size = 8
                ' The maximum label goes to the same pane list as the minimum label.
                gr.graphControl.GraphPane.GraphObjList.Add(CTXT1)

            End If

            If minx2 < 9.9 * (10 ^ (+10)) And maxx2 > -(9.9 * (10 ^ (+10))) Then
                ' The secondary labels are bottom aligned, while the primary ones are top aligned.
                ' When both pairs land on the same point, the two labels sit on opposite sides of
                ' it instead of covering each other.
                Dim cTXT As ZedGraph.TextObj = New ZedGraph.TextObj("(" + Math.Round(minx1, 2).ToString + "; " + Math.Round(minx2, 2).ToString + ")", minx1, minx2, CoordType.AxisXYScale, AlignH.Left, AlignV.Bottom)
                ' Border and fill are hidden, and the font size is 8, as for the primary labels.
                CTXT.ZOrder = 6
                CTXT.FontSpec.Border.IsVisible = False
                CTXT.FontSpec.Fill.IsVisible = False
                CTXT.fontSpec.Size = 8
                ' The secondary minimum label is placed at (minx1, minx2).
                gr.graphControl.GraphPane.GraphObjList.Add(CTXT)

                ' maxx1 gives the label's x and maxx2 its y, the order in which the branches
                ' assigned them.
                Dim cTXT1 As ZedGraph.TextObj = New ZedGraph.TextObj("(" + Math.Round(maxx1, 2).ToString + "; " + Math.Round(maxx2, 2).ToString + ")", maxx1, maxx2, CoordType.AxisXYScale, AlignH.Left, AlignV.Bottom)
                CTXT1.ZOrder = 6
                CTXT1.FontSpec.Border.IsVisible = False
                CTXT1.FontSpec.Fill.IsVisible = False
                CTXT1.fontSpec.Size = 8
                ' The secondary labels go to gr's pane alongside the primary ones.
                gr.graphControl.GraphPane.GraphObjList.Add(CTXT1)

            End If

            'displaying custom text (if any)
            Try
                ' Every TextObj on the pane follows checkBox1, including the extreme labels just
                ' added and any added earlier. An error in this loop is caught by the inner
                ' handler and does not reach the outer one.
                For Each obj As GraphObj In gr.graphControl.GraphPane.GraphObjList
                    ' Only text objects are switched. Other graph objects on the pane are left as
                    ' they are.
                    If TypeOf obj Is TextObj Then
                        ' With checkBox1 unticked, every label, including the ones just added, is
                        ' hidden at once.
                        obj.IsVisible = gr.checkBox1.Checked
                    End If
                Next
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub

End Class
