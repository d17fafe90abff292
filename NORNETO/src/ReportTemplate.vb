''' <summary>
''' What a generated report shows: the ordered list of report sections (ids handled by
''' exportToWordSelDS / createReportFromTemplateSelDS), the columns and node step of the detailed
''' wall results, the stage graph pages and the building detail blocks. Saved in the project
''' file as XML (writeXMLString / readXMLString).
''' </summary>
Public Class ReportTemplate

    ''' <summary>Columns of the detailed wall result table (SubReport.detailResults).</summary>
    Public Class DetailResultsCollection
        ' Column flags 0 to 9 (0 total pressure, 1 soil pressure, 2 spring offset pressure,
        ' 3 water pressure, 4 moment, 5 shear, 6 displacement, 8 and 9 capacities).
        Public Const NDETAILS As Integer = 10
        Private details(NDETAILS - 1) As Boolean
        ''' <summary>When True only every steps-th node is listed.</summary>
        Public useStep As Boolean
        Public steps As Integer = 1

        Public Function getDetail(ByVal i As Integer) As Boolean
            If i < 0 OrElse i >= NDETAILS Then Return False
            Return details(i)
        End Function

        Public Sub setDetail(ByVal i As Integer, ByVal value As Boolean)
            If i < 0 OrElse i >= NDETAILS Then Exit Sub
            details(i) = value
        End Sub
    End Class

    ''' <summary>Ordered list of the report section ids.</summary>
    Public Class SectionsCollection
        Public Enum sectionToIndex As Integer
            designCodes = 5
            soilLayers = 6
            soilTypes = 7
            materials = 8
            wallSections = 9
            directives = 10
            results = 11
            struts = 12
            slabs = 13
            tiebacks = 14
            combinations = 15
            slcombinations = 16
            footings = 17
            buildings = 18
            vehicles = 19
            pointLoads = 20
            areaLoads = 21
            stageSketches = 25
            stageAssumptions = 26
            supportProperties = 27
            quickSummary = 28
            toeStability = 29
            detailResults = 30
            stageGraphs = 31
            lineLoads = 33
            surcharges = 34
            prescribedConditions = 35
            reactions = 37
            stressChecks = 38
            capacities = 39
            shading0 = 41
            shading1 = 42
            shading2 = 43
            shading3 = 44
            shading4 = 45
            shading5 = 46
            slopeAssumptions = 48
            slopeStageSketches = 49
            slopeDetailResults = 50
            slresults = 51
            anchors = 52
            backfillAnchors = 53
            anchorLoads = 54
            anchorbeams = 55
            anchorloadresults = 56
            wallLoadCasesList = 57
            index = 58
            summary = 59
            basic = 60
            scope = 61
            references = 62
            codes = 63
            genAssumption = 64
            parameters = 65
            seismic = 66
            soilNailDetailResults = 67
            wales = 68
            waleBeams = 69
            soilNailDetailOneNail = 70
            helicals = 71
            surfaceSettlements = 72
            cloughDXH_Basal = 73
            cloughDX_Basal = 74
            soilNailGraphs = 75
            momentLoads = 76
            trenchCutFaceElevation = 77
            trenchCriticalFaceElevation = 78
            trenchDetailedTable = 79
        End Enum

        Private ids As New List(Of Integer)

        Public Function count() As Integer
            Return ids.Count
        End Function

        Public Function getSection(ByVal i As Integer) As Integer
            Return ids(i)
        End Function

        Public Sub add(ByVal id As Integer)
            ids.Add(id)
        End Sub

        Public Sub clear()
            ids.Clear()
        End Sub

        Public Function contains(ByVal id As Integer) As Boolean
            Return ids.Contains(id)
        End Function
    End Class

    ''' <summary>One stage graph page: print switches the page on, getGraph(0 to 9) the curves.</summary>
    Public Class StageGraph
        ' 0 total, 1 soil, 2 effective, 3 passive, 7 water pressure, 4 and 5 displacements,
        ' 6 moments, 8 and 9 further wall results (string ids 2352, 2353).
        Public Const NGRAPHS As Integer = 10
        Private graphs(NGRAPHS - 1) As Boolean
        Public print As Boolean

        Public Function getGraph(ByVal i As Integer) As Boolean
            If i < 0 OrElse i >= NGRAPHS Then Return False
            Return graphs(i)
        End Function

        Public Sub setGraph(ByVal i As Integer, ByVal value As Boolean)
            If i < 0 OrElse i >= NGRAPHS Then Exit Sub
            graphs(i) = value
        End Sub
    End Class

    Public Const NSTAGEGRAPHS As Integer = 4

    Public detailResults As New DetailResultsCollection
    Public sections As New SectionsCollection
    Public stageGraphs() As StageGraph
    Public showBldGeneralWallDetails As Boolean
    Public showBldFloorDetails As Boolean
    Public showBldColumnDetails As Boolean
    Public showBldFootingDetails As Boolean
    Public showBldWallDetails As Boolean

    Public Sub New()
        defaultTemplate()
    End Sub

    ''' <summary>
    ''' Standard report: the general sections, then per design section the input, the stage
    ''' sketches and assumptions, the results and the checks; detailed results with moment,
    ''' shear, displacement and total pressure at every node; stage graph pages for pressures,
    ''' moments and displacements; all building details.
    ''' </summary>
    Public Sub defaultTemplate()
        Dim defaults() As Integer = {59, 60, 61, 62, 63, 64, 65, 8, 9, 12, 13, 14, 71, 68, 69, 17, 20, 21, 19, 18,
                                     5, 6, 7, 33, 34, 76, 66, 35, 25, 26, 27, 28, 30, 31, 37, 38, 39, 29, 48, 49, 50}
        sections.clear()
        For Each id As Integer In defaults
            sections.add(id)
        Next

        detailResults = New DetailResultsCollection
        detailResults.setDetail(0, True)
        detailResults.setDetail(4, True)
        detailResults.setDetail(5, True)
        detailResults.setDetail(6, True)
        detailResults.useStep = False
        detailResults.steps = 1

        ReDim stageGraphs(NSTAGEGRAPHS - 1)
        For i As Integer = 0 To NSTAGEGRAPHS - 1
            stageGraphs(i) = New StageGraph
        Next
        ' page 0: pressures, page 1: moments, page 2: displacements, page 3 off
        stageGraphs(0).print = True
        stageGraphs(0).setGraph(0, True)
        stageGraphs(0).setGraph(7, True)
        stageGraphs(1).print = True
        stageGraphs(1).setGraph(6, True)
        stageGraphs(2).print = True
        stageGraphs(2).setGraph(4, True)
        stageGraphs(3).print = False

        showBldGeneralWallDetails = True
        showBldFloorDetails = True
        showBldColumnDetails = True
        showBldFootingDetails = True
        showBldWallDetails = True
    End Sub

    ''' <summary>Reads a template saved as an XML file.</summary>
    Public Sub load(ByRef fileName As String)
        readXMLString(System.IO.File.ReadAllText(fileName))
    End Sub

    ''' <summary>Writes the template as XML text (read back by readXMLString).</summary>
    Public Function writeXMLString() As String
        Dim root As New XElement("ReportTemplate")

        Dim xs As New XElement("sections")
        For i As Integer = 0 To sections.count - 1
            xs.Add(New XElement("section", New XAttribute("id", sections.getSection(i))))
        Next
        root.Add(xs)

        Dim xd As New XElement("detailResults", New XAttribute("useStep", detailResults.useStep), New XAttribute("steps", detailResults.steps))
        For i As Integer = 0 To DetailResultsCollection.NDETAILS - 1
            xd.Add(New XElement("detail", New XAttribute("index", i), New XAttribute("value", detailResults.getDetail(i))))
        Next
        root.Add(xd)

        Dim xg As New XElement("stageGraphs")
        If stageGraphs IsNot Nothing Then
            For Each sg As StageGraph In stageGraphs
                Dim xp As New XElement("stageGraph", New XAttribute("print", sg.print))
                For i As Integer = 0 To StageGraph.NGRAPHS - 1
                    xp.Add(New XElement("graph", New XAttribute("index", i), New XAttribute("value", sg.getGraph(i))))
                Next
                xg.Add(xp)
            Next
        End If
        root.Add(xg)

        root.Add(New XElement("buildings",
                              New XAttribute("generalWall", showBldGeneralWallDetails),
                              New XAttribute("floor", showBldFloorDetails),
                              New XAttribute("column", showBldColumnDetails),
                              New XAttribute("footing", showBldFootingDetails),
                              New XAttribute("wall", showBldWallDetails)))
        ' one line, so the project file block between its form feeds holds no extra line breaks
        Return root.ToString(SaveOptions.DisableFormatting)
    End Function

    ''' <summary>
    ''' Replaces the template with the one in the XML text written by writeXMLString. Text that
    ''' is not such XML throws and leaves the template as it was.
    ''' </summary>
    Public Sub readXMLString(ByVal s As String)
        Dim root As XElement = XElement.Parse(s.Trim())
        If root.Name.LocalName <> "ReportTemplate" Then Throw New FormatException("Not a report template")

        Dim newSections As New SectionsCollection
        Dim xs As XElement = root.Element("sections")
        If xs IsNot Nothing Then
            For Each e As XElement In xs.Elements("section")
                newSections.add(CInt(e.Attribute("id").Value))
            Next
        End If

        Dim newDetails As New DetailResultsCollection
        Dim xd As XElement = root.Element("detailResults")
        If xd IsNot Nothing Then
            newDetails.useStep = CBool(xd.Attribute("useStep").Value)
            newDetails.steps = CInt(xd.Attribute("steps").Value)
            For Each e As XElement In xd.Elements("detail")
                newDetails.setDetail(CInt(e.Attribute("index").Value), CBool(e.Attribute("value").Value))
            Next
        End If

        Dim newGraphs As New List(Of StageGraph)
        Dim xg As XElement = root.Element("stageGraphs")
        If xg IsNot Nothing Then
            For Each e As XElement In xg.Elements("stageGraph")
                Dim sg As New StageGraph
                sg.print = CBool(e.Attribute("print").Value)
                For Each g As XElement In e.Elements("graph")
                    sg.setGraph(CInt(g.Attribute("index").Value), CBool(g.Attribute("value").Value))
                Next
                newGraphs.Add(sg)
            Next
        End If

        Dim xb As XElement = root.Element("buildings")
        If xb IsNot Nothing Then
            showBldGeneralWallDetails = CBool(xb.Attribute("generalWall").Value)
            showBldFloorDetails = CBool(xb.Attribute("floor").Value)
            showBldColumnDetails = CBool(xb.Attribute("column").Value)
            showBldFootingDetails = CBool(xb.Attribute("footing").Value)
            showBldWallDetails = CBool(xb.Attribute("wall").Value)
        End If

        sections = newSections
        detailResults = newDetails
        stageGraphs = newGraphs.ToArray()
    End Sub

End Class
