' Part of the diagram form that fills its selection lists and supplies curve styling and labels.
' updateMainPanel rebuilds the lists in a set order: diagram types from the chosen diagram, then
' calculated design sections, then stages and elements from whichever sections are checked. The
' selected* functions read the checked items back as index collections. generateCurveString and
' the existence checks use those indices. The symbol and colour generators advance the shared
' counters sym and col, so every call yields the next style in a repeating cycle.
Imports correlationControl

Partial Public Class FRM_Diagrams

  Inherits System.Windows.Forms.Form

  'Diagram Type reload procedure
  Sub updateTypes()
    'Diagram Type Selection
    boxType.Items.Clear()

    ' Each branch compares against a localized string, so the first branch whose text matches the
    ' shown diagram name decides the type list.
    Select Case boxDiagram.Text
      Case lstr(2300) 'Sections

        boxType.Items.Add(lstr(2305))
        boxType.Items.Add(lstr(2306))
        boxType.Items.Add(lstr(2307))
        boxType.Items.Add(lstr(2308))
        boxType.Items.Add(lstr(2309))
        boxType.Items.Add(lstr(2310))
        boxType.Items.Add(lstr(2311))
        boxType.Items.Add(lstr(2312))
        boxType.Items.Add(lstr(2313))
        boxType.Items.Add(lstr(2314))
        boxType.Items.Add(lstr(2315))
        boxType.Items.Add(lstr(2316))
        boxType.Items.Add(lstr(2317))
        boxType.Items.Add(lstr(2318))
        boxType.Items.Add(lstr(2319))
        boxType.Items.Add(lstr(2320))
        boxType.Items.Add(lstr(2321))

      Case lstr(2350) 'Supports

        boxType.Items.Add(lstr(2305))
        boxType.Items.Add(lstr(2306))
        boxType.Items.Add(lstr(2307))
        boxType.Items.Add(lstr(2308))
        boxType.Items.Add(lstr(2309))
        boxType.Items.Add(lstr(2321))

      Case lstr(2301) 'M/Q/T
        boxType.Items.Add(lstr(2322))

      Case lstr(2302) 'Convergence
        boxType.Items.Add(lstr(2323))
        boxType.Items.Add(lstr(2324))
        boxType.Items.Add(lstr(2325))
        boxType.Items.Add(lstr(2326))
        boxType.Items.Add(lstr(2327))
        boxType.Items.Add(lstr(2328))
        boxType.Items.Add(lstr(2329))

      Case lstr(2303) 'Wall
        boxType.Items.Add(lstr(2330))
        boxType.Items.Add(lstr(2331))
        boxType.Items.Add(lstr(2332))
        boxType.Items.Add(lstr(2333))
        boxType.Items.Add(lstr(2334))
        boxType.Items.Add(lstr(2335))
        boxType.Items.Add(lstr(2336))
        boxType.Items.Add(lstr(2337))
        boxType.Items.Add(lstr(2338))
        boxType.Items.Add(lstr(2339))
        boxType.Items.Add(lstr(2340))
        boxType.Items.Add(lstr(2341))
      Case lstr(2304) 'Under Reaming (Reaming and Failure)
        boxType.Items.Add(lstr(2342))
        boxType.Items.Add(lstr(2343))

    End Select

    ' When no branch matched, the list is empty and setting index 0 throws; the empty Catch leaves
    ' nothing selected.
    Try
      boxType.SelectedIndex = 0
    Catch
    End Try

  End Sub

  ''' <summary>
  ''' nSEC below zero checks every listed section. Otherwise it is a position in the rebuilt list,
  ''' which holds only calculated sections, not a DesignSections index.
  ''' </summary>
  Sub updateSections(ByRef nSEC As Integer)
    Dim r As Integer
    listDesignSections.Items.Clear()
    For r = DesignSections.GetLowerBound(0) To DesignSections.GetUpperBound(0)
      If DesignSections(r).IsCalculated Then
        ' The image index is set to r, so selectedDesignSections can read the DesignSections index
        ' back from ImageIndex.
        Dim LVI As System.Windows.Forms.ListViewItem = listDesignSections.Items.Add(DesignSections(r).Name, r)
        ' Add the corresponding index of that item to the tag
        ' Items can be rearranged by the user; the index would therefore be unknown 
        LVI.Tag = r
      End If
    Next
    If nSEC < 0 Then
      For Each LVI As System.Windows.Forms.ListViewItem In listDesignSections.Items
        LVI.Checked = True
      Next
    Else
      listDesignSections.Items(nSEC).Checked = True
    End If
  End Sub

  ''' <summary>
  ''' initialized is False while the list is rebuilt and set back to True only once the checks are
  ''' restored.
  ''' </summary>
  Sub updateStages()
    Dim st As Integer = 0
    Dim dsIdx As Integer
    initialized = False

    listStages.Items.Clear()
    ' st is shared across sections and never reset, so the list ends up as long as the largest
    ' stage count. For example, sections with 3 and 5 stages give Stage 0 to Stage 4.
    For Each dsIdx In selectedDesignSections()
      'Add beam stages
      If DesignSections(dsIdx).IsCalculated Then
        Do While st < DesignSections(dsIdx).Stages.Length
          listStages.Items.Add("Stage " & st)
          st = st + 1
        Loop
      End If
    Next

    ' The array is grown so its upper bound equals the item count, enough to index every item.
    ' ReDim Preserve keeps earlier check states, so a stage keeps its checked state when the list
    ' is rebuilt.
    If stCheck.GetUpperBound(0) < listStages.Items.Count Then
      ReDim Preserve stCheck(listStages.Items.Count)
    End If
    For Each LVI As System.Windows.Forms.ListViewItem In listStages.Items
      LVI.Checked = stCheck(LVI.Index)
    Next
    initialized = True
  End Sub

  Sub updateElements()

    Dim e As Integer
    Dim EL As String
    listElements.Items.Clear()

    Select Case boxDiagram.Text
      Case lstr(2350) 'Supports
        Dim dsIdx As Integer
        Dim maxEl As Integer = -1
        Dim dsWallElements As Integer

        ' The element names come from the selected calculated section with the highest
        ' WallElements upper bound. Later sections with an equal bound do not replace it.
        For Each dsIdx In selectedDesignSections()
          If DesignSections(dsIdx).IsCalculated Then
            If Not DesignSections(dsIdx).WallElements Is Nothing Then
              e = DesignSections(dsIdx).WallElements.GetUpperBound(0)
              If e > maxEl Then
                maxEl = Math.Max(maxEl, e)
                dsWallElements = dsIdx
              End If
            End If
          End If
        Next
        If maxEl >= 0 Then
          For e = 0 To maxEl
            EL = DesignSections(dsWallElements).WallElements(e).Name
            listElements.Items.Add(EL)
          Next
        End If

      ' Any diagram other than Wall lands here, except Supports, which matched the earlier branch
      ' first.
      Case Is <> lstr(2303)
        Dim dsIdx As Integer
        If listDesignSections.CheckedItems.Count > 0 Then
          listElements.Items.Add(lstr(2344)) 'Point Value 
          For Each dsIdx In selectedDesignSections()
            If DesignSections(dsIdx).IsCalculated Then
              ' And does not short-circuit, so UseRightWall is read even when MyWall has one
              ' entry. One qualifying section is enough to add Differential.
              If DesignSections(dsIdx).MyWall.Length > 1 And DesignSections(dsIdx).UseRightWall Then
                listElements.Items.Add(lstr(2345)) 'Differential 
                Exit For
              End If
            End If
          Next
        End If
        listElements.Enabled = True
        lblElements.Text = lstr(2347) 'Calculated

      Case lstr(2303) 'Walls
        Dim dsIdx As Integer
        Dim sections As Collection = selectedDesignSections()
        Dim stages As Collection = selectedStages()
        ' Entries are appended until the count reaches the largest Supports length among the
        ' selected sections. Each label number equals its zero-based position.
        For Each dsIdx In sections
          If Not DesignSections(dsIdx).Supports Is Nothing Then
            Do While listElements.Items.Count < DesignSections(dsIdx).Supports.Length
              listElements.Items.Add(lstr(2346) & " " & listElements.Items.Count)
            Loop
          End If
        Next
        listElements.Enabled = True
        lblElements.Text = lstr(2303)

      Case Else
        listElements.Items.Add("Disabled.")
        listElements.Enabled = False
        lblElements.Text = lstr(2348)
    End Select

    ' Every element starts checked after a rebuild.
    For Each LVI As System.Windows.Forms.ListViewItem In listElements.Items
      LVI.Checked = True
    Next

  End Sub

  ''' <summary>
  ''' The order matters: updateStages and updateElements read the checks that updateSections has
  ''' just set.
  ''' </summary>
  Sub updateMainPanel(ByVal nSEC As Integer)
    updateTypes()
    updateSections(nSEC)
    updateStages()
    updateElements()
  End Sub

  Sub clearGraph()
    graph.clearCurves()
    ' Clearing the curves alone would leave the pane's text and graphic objects behind, so the
    ' object list is emptied too.
    graph.GraphControl.GraphPane.GraphObjList.Clear()
  End Sub

  ''' <summary>
  ''' The returned values are DesignSections indices, not list positions, because ImageIndex was set
  ''' to that index.
  ''' </summary>
  Function selectedDesignSections() As Collection
    Dim SEC As New Collection
    Dim LVI As System.Windows.Forms.ListViewItem
    For Each LVI In listDesignSections.CheckedItems
      SEC.Add(LVI.ImageIndex)
    Next
    Return SEC
  End Function

  ''' <summary>
  ''' These are list positions, which match stage numbers because updateStages labels item n as
  ''' Stage n.
  ''' </summary>
  Function selectedStages() As Collection
    Dim st As New Collection
    For Each c As Integer In listStages.CheckedIndices
      st.Add(c)
    Next
    Return st
  End Function

  Function selectedElements() As Collection
    Dim el As New Collection
    With listElements
      For Each c As Integer In .CheckedIndices
        el.Add(c)
      Next
    End With
    Return el
  End Function

  ''' <summary>
  ''' sym is incremented before use and wraps from 5 to 0. If it was 4, the next call returns
  ''' Circle; five calls run through all five symbols.
  ''' </summary>
  Function generateCurveSymbol() As ZedGraph.SymbolType
    Dim sp As ZedGraph.SymbolType
    sym += 1
    If sym > 4 Then sym = 0
    Select Case sym
      Case 0
        sp = ZedGraph.SymbolType.Circle
      Case 1
        sp = ZedGraph.SymbolType.Diamond
      Case 2
        sp = ZedGraph.SymbolType.Triangle
      Case 3
        sp = ZedGraph.SymbolType.Square
      Case 4
        sp = ZedGraph.SymbolType.TriangleDown
    End Select
    Return sp
  End Function

  ''' <summary>
  ''' col runs 0 to 26. col Mod 9 picks one of nine hue patterns, and r scales brightness in three
  ''' passes. For example, col 0 gives r 0.5, so red is 110; col 9 gives r 0.75; col 18 gives r 1.0,
  ''' and the clamp keeps it at 1.
  ''' </summary>
  Function generateCurveColor() As System.Drawing.Color
    Dim r As Single
    Dim cl As Integer
    col += 1
    If col > 26 Then col = 0
    cl = col Mod 9
    r = (col / 9.0 + 2) / 4.0
    If r > 1 Then r = 1
    If cl = 0 Then
      ' The Single products are converted to Integer when passed to FromArgb. For example, r 0.5
      ' times 220 becomes 110.
      Return Color.FromArgb(r * 220, 0, 0)
    ElseIf cl = 1 Then
      Return Color.FromArgb(r * 120, r * 220, 0)
    ElseIf cl = 2 Then
      Return Color.FromArgb(0, r * 220, r * 120)
    ElseIf cl = 3 Then
      Return Color.FromArgb(0, 0, r * 240)
    ElseIf cl = 4 Then
      Return Color.FromArgb(r * 220, 0, r * 120)
    ElseIf cl = 5 Then
      Return Color.FromArgb(r * 220, r * 120, 0)
    ElseIf cl = 6 Then
      Return Color.FromArgb(0, r * 220, 0)
    ElseIf cl = 7 Then
      Return Color.FromArgb(0, r * 120, r * 220)
    Else
      Return Color.FromArgb(r * 120, 0, r * 220)
    End If
  End Function

  ''' <summary>
  ''' A part appears only when more than one item of that kind is checked and its index is not
  ''' negative. For example, 2 sections, 1 stage and 3 elements with dsIndex 0 and wlIndex 2 give
  ''' "(DS# 0, Support# 2)". With nothing qualifying, the result is an empty string.
  ''' </summary>
  Function generateCurveString(ByVal dsIndex As Integer, ByVal stIndex As Integer, ByVal wlIndex As Integer, ByVal isWall As Boolean) As String
    Dim wlPrefix As String = "Support"
    Dim out As String = ""
    ' Wall curves are labelled with the sections string instead of the fixed word Support.
    If isWall Then wlPrefix = lstr(2300)
    If selectedDesignSections().Count > 1 And dsIndex >= 0 Then
      out = out & "(DS# " & dsIndex
      If selectedStages().Count > 1 And stIndex >= 0 Then
        out = out & ", Stage# " & stIndex
        If selectedElements().Count > 1 And wlIndex >= 0 Then
          out = out & ", " & wlPrefix & "# " & wlIndex & ")"
        Else
          out = out & ")"
        End If
      Else
        If selectedElements().Count > 1 And wlIndex >= 0 Then
          out = out & ", " & wlPrefix & "# " & wlIndex & ")"
        Else
          out = out & ")"
        End If
      End If
    Else
      If selectedStages().Count > 1 And stIndex >= 0 Then
        out = out & "(Stage# " & stIndex
        If selectedElements().Count > 1 And wlIndex >= 0 Then
          out = out & ", " & wlPrefix & "# " & wlIndex & ")"
        Else
          out = out & ")"
        End If
      Else
        If selectedElements().Count > 1 And wlIndex >= 0 Then
          out = out & "(" & wlPrefix & "# " & wlIndex & ")"
        End If
      End If
    End If
    Return out
  End Function

  ''' <summary>
  ''' Returns True only when Supports exists and el lies within its bounds.
  ''' </summary>
  Private Function supportExists(ByVal ds As Integer, ByVal el As Integer) As Boolean
    If DesignSections(ds).Supports Is Nothing Then
      Return False
    ElseIf el >= DesignSections(ds).Supports.GetLowerBound(0) And el <= DesignSections(ds).Supports.GetUpperBound(0) Then
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' Works the same way as supportExists, but checks the WallElements array.
  ''' </summary>
  Private Function WallElementsExists(ByVal ds As Integer, ByVal el As Integer) As Boolean
    If DesignSections(ds).WallElements Is Nothing Then
      Return False
    ElseIf el >= DesignSections(ds).WallElements.GetLowerBound(0) And el <= DesignSections(ds).WallElements.GetUpperBound(0) Then
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' Forwards to the longer overload, passing -1 for each of its last three integer arguments.
  ''' </summary>
  Sub addGraphs(ByRef gr As CorrelationValuePicker, ByVal diag As String, ByVal type As String, ByVal widthFactor As Double)
    addGraphs(gr, diag, type, widthFactor, -1, -1, -1)
  End Sub

End Class
