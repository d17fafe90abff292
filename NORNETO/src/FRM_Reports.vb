''' <summary>
''' Report options: which sections go into the report and in which order, the columns and node
''' step of the detailed results, the stage graph pages and the building details. The choices
''' are kept in the Shared defaultTemplate that the report generators read.
''' </summary>
Partial Public Class FRM_Reports
    Inherits System.Windows.Forms.Form

    ''' <summary>Template used by every report generator (created on first use).</summary>
    Public Shared defaultTemplate As ReportTemplate

    ''' <summary>True when the dialog was closed with OK.</summary>
    Public getValues As Boolean

    ' Working copy edited by the dialog; copied to defaultTemplate on OK.
    Private MyT As ReportTemplate
    ''' <summary>
    ''' Raised while FillControls loads the lists, so the page selection handler skips its work
    ''' until the controls are consistent.
    ''' </summary>
    Private ignoreEvents As Boolean
    ''' <summary>
    ''' Index of the stage graph page whose choices LST_StageGraphs and CHK_PrintPage currently
    ''' show; -1 means no page is shown, and StorePage then saves nothing.
    ''' </summary>
    Private currentPage As Integer = -1

    ' Section ids offered in the list, with their names.
    Private Shared ReadOnly SectionIds() As Integer = {59, 58, 60, 61, 62, 63, 64, 65, 8, 9, 12, 13, 14, 71, 68, 69, 17, 20, 21, 19, 18,
                                                      5, 6, 7, 33, 34, 76, 66, 35, 25, 26, 27, 28, 30, 31, 72, 73, 74, 41, 42, 43, 44, 45, 46,
                                                      37, 38, 39, 29, 48, 49, 50, 67, 70, 75}

    ''' <summary>
    ''' Gives the display text for a section id and is used by SectionItem.ToString. Ids 41 to 46
    ''' share one name with the suffix id - 40, so 43 shows as "Groundwater result shading 3". Any
    ''' id without a case, such as one read from a template but missing from SectionIds, still
    ''' displays as "Section " followed by the id.
    ''' </summary>
    Public Shared Function SectionName(ByVal id As Integer) As String
        Select Case id
            Case 5 : Return "Design codes"
            Case 6 : Return "Soil layers"
            Case 7 : Return "Soil types"
            Case 8 : Return "Structural materials"
            Case 9 : Return "Wall sections"
            Case 12 : Return "Struts"
            Case 13 : Return "Slabs"
            Case 14 : Return "Tiebacks"
            Case 17 : Return "Footings"
            Case 18 : Return "Buildings"
            Case 19 : Return "Vehicles"
            Case 20 : Return "Point loads"
            Case 21 : Return "Area loads"
            Case 25 : Return "Stage sketches"
            Case 26 : Return "Stage assumptions"
            Case 27 : Return "Support properties"
            Case 28 : Return "Quick summary"
            Case 29 : Return "Toe stability"
            Case 30 : Return "Detailed wall results"
            Case 31 : Return "Stage graphs"
            Case 33 : Return "Line loads"
            Case 34 : Return "Surcharges"
            Case 35 : Return "Prescribed conditions"
            Case 37 : Return "Support reactions"
            Case 38 : Return "Stress checks"
            Case 39 : Return "Capacities"
            Case 41 To 46 : Return "Groundwater result shading " & CStr(id - 40)
            Case 48 : Return "Slope stability assumptions"
            Case 49 : Return "Slope stability stage sketches"
            Case 50 : Return "Slope stability detailed results"
            Case 58 : Return "Index"
            Case 59 : Return "Summary"
            Case 60 : Return "Basics and units"
            Case 61 : Return "Scope"
            Case 62 : Return "References"
            Case 63 : Return "Codes"
            Case 64 : Return "General assumptions"
            Case 65 : Return "Design parameters"
            Case 66 : Return "Seismic"
            Case 67 : Return "Soil nail detailed results"
            Case 68 : Return "Wale sections"
            Case 69 : Return "Wale beams"
            Case 70 : Return "Soil nail results, one nail"
            Case 71 : Return "Helical anchors"
            Case 72 : Return "Surface settlements"
            Case 73 : Return "Clough DXH basal stability"
            Case 74 : Return "Clough DX basal stability"
            Case 75 : Return "Soil nail result graphs"
            Case 76 : Return "Moment loads"
            Case Else : Return "Section " & CStr(id)
        End Select
    End Function

    ''' <summary>
    ''' Indexed by detail position 0 to NDETAILS - 1 in FillControls, so it needs at least NDETAILS
    ''' entries, in the order that getDetail and setDetail use.
    ''' </summary>
    Private Shared ReadOnly DetailNames() As String = {"Total pressure", "Soil pressure", "Spring offset pressure", "Water pressure",
                                                       "Bending moment", "Shear", "Displacement", "(not used)", "Moment capacity", "Shear capacity"}
    ''' <summary>
    ''' Indexed by graph position 0 to NGRAPHS - 1, matching getGraph and setGraph, so it needs at
    ''' least NGRAPHS entries.
    ''' </summary>
    Private Shared ReadOnly GraphNames() As String = {"Total pressure", "Soil pressure", "Effective pressure", "Passive pressure",
                                                      "Displacement (extreme)", "Displacement", "Moments", "Water pressure",
                                                      "Moment capacity", "Shear capacity"}
    ''' <summary>
    ''' The order matches the five building flags, which FillControls and BTNOk_Click read and write
    ''' by list position 0 to 4.
    ''' </summary>
    Private Shared ReadOnly BuildingNames() As String = {"General wall details", "Floor details", "Column details", "Footing details", "Wall details"}

    ''' <summary>
    ''' Builds the form only to register its controls under the given XML node; the dialog is
    ''' never shown.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        ' Only the controls are registered; no template is loaded, and MyT stays Nothing.
        AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' Builds the dialog on the Shared defaultTemplate (created when missing). The report logo
    ''' shown is the default logo of the report folder, or an empty white picture.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' A localization failure is ignored, so the dialog still opens with its designer texts.
        Try
            InitFormLocale()
        Catch ex As Exception
        End Try
        LoadLogo()

        ' Creates the shared template on first use, so the copy below always has a source.
        If defaultTemplate Is Nothing Then defaultTemplate = New ReportTemplate
        ' MyT is a separate instance filled from the XML text of defaultTemplate. Edits therefore
        ' go to MyT and reach the shared template only on OK. If reading fails, MyT keeps the
        ' state of a new ReportTemplate.
        MyT = New ReportTemplate
        Try
            MyT.readXMLString(defaultTemplate.writeXMLString())
        Catch ex As Exception
        End Try
        FillControls()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub

    Private Sub LoadLogo()
        Dim bm As System.Drawing.Image = Nothing
        Try
            ' Any load failure, such as a missing file, falls through to the blank picture below.
            bm = System.Drawing.Image.FromFile(ModMain.ParentDirectory & "Report\Images\logoDefault.JPG")
        Catch ex As Exception
            bm = Nothing
        End Try
        If bm Is Nothing Then
            ' Fallback logo: a 200 by 60 white bitmap.
            Dim b As New System.Drawing.Bitmap(200, 60)
            Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(b)
                g.Clear(System.Drawing.Color.White)
            End Using
            bm = b
        End If
        imgReportLogo.Image = bm
    End Sub

    Private Sub FillControls()
        Dim i As Integer
        ignoreEvents = True

        LST_Sections.Items.Clear()
        ' chosen sections first, in report order, then the others unchecked
        For i = 0 To MyT.sections.count - 1
            LST_Sections.Items.Add(New SectionItem(MyT.sections.getSection(i)), True)
        Next
        ' Offered ids that are not in the template are appended unchecked, in SectionIds order.
        For Each id As Integer In SectionIds
            If Not MyT.sections.contains(id) Then LST_Sections.Items.Add(New SectionItem(id), False)
        Next

        LST_Details.Items.Clear()
        For i = 0 To ReportTemplate.DetailResultsCollection.NDETAILS - 1
            LST_Details.Items.Add(DetailNames(i), MyT.detailResults.getDetail(i))
        Next
        CHK_UseStep.Checked = MyT.detailResults.useStep
        TXT_Steps.Text = CStr(MyT.detailResults.steps)

        CBX_StagePage.Items.Clear()
        ' A missing page array becomes an empty one. GetUpperBound(0) then gives -1, the loop adds
        ' no pages, and StorePage's bounds check still works.
        If MyT.stageGraphs Is Nothing Then MyT.stageGraphs = New ReportTemplate.StageGraph() {}
        For i = 0 To MyT.stageGraphs.GetUpperBound(0)
            CBX_StagePage.Items.Add("Page " & CStr(i + 1))
        Next
        LST_StageGraphs.Items.Clear()
        ' Every graph starts unchecked; the real choices are loaded when a page is selected below.
        For i = 0 To ReportTemplate.StageGraph.NGRAPHS - 1
            LST_StageGraphs.Items.Add(GraphNames(i), False)
        Next
        ' Resetting to -1 stops the handler's StorePage from writing the current checks into the
        ' newly loaded template, for example after Default.
        currentPage = -1
        ' Events are briefly enabled so that selecting page 1 runs the handler, which loads that
        ' page's print flag and graphs. Items.Clear leaves the index at -1, so setting 0 always
        ' fires the handler. With no pages, the graph list stays all unchecked.
        ignoreEvents = False
        If CBX_StagePage.Items.Count > 0 Then CBX_StagePage.SelectedIndex = 0
        ignoreEvents = True

        LST_Buildings.Items.Clear()
        LST_Buildings.Items.Add(BuildingNames(0), MyT.showBldGeneralWallDetails)
        LST_Buildings.Items.Add(BuildingNames(1), MyT.showBldFloorDetails)
        LST_Buildings.Items.Add(BuildingNames(2), MyT.showBldColumnDetails)
        LST_Buildings.Items.Add(BuildingNames(3), MyT.showBldFootingDetails)
        LST_Buildings.Items.Add(BuildingNames(4), MyT.showBldWallDetails)
        ignoreEvents = False
    End Sub

    ' Stores the graph choices of the page shown into the working template.
    Private Sub StorePage()
        ' Skips saving when no page is shown or the index is past the page array.
        If currentPage < 0 OrElse currentPage > MyT.stageGraphs.GetUpperBound(0) Then Exit Sub
        MyT.stageGraphs(currentPage).print = CHK_PrintPage.Checked
        For i As Integer = 0 To ReportTemplate.StageGraph.NGRAPHS - 1
            MyT.stageGraphs(currentPage).setGraph(i, LST_StageGraphs.GetItemChecked(i))
        Next
    End Sub

    Private Sub CBX_StagePage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_StagePage.SelectedIndexChanged
        If ignoreEvents Then Exit Sub
        ' Must run before currentPage changes, because StorePage saves to the page that was shown,
        ' not the one just selected.
        StorePage()
        currentPage = CBX_StagePage.SelectedIndex
        ' The index is -1 when the selection is cleared, and there is no page to load.
        If currentPage < 0 Then Exit Sub
        CHK_PrintPage.Checked = MyT.stageGraphs(currentPage).print
        For i As Integer = 0 To ReportTemplate.StageGraph.NGRAPHS - 1
            LST_StageGraphs.SetItemChecked(i, MyT.stageGraphs(currentPage).getGraph(i))
        Next
    End Sub

    Private Sub BTN_Up_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Up.Click
        MoveSection(-1)
    End Sub

    Private Sub BTN_Down_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Down.Click
        MoveSection(1)
    End Sub

    Private Sub MoveSection(ByVal delta As Integer)
        Dim i As Integer = LST_Sections.SelectedIndex
        Dim j As Integer = i + delta
        ' Moves at the ends are ignored; for example, Up on item 0 gives j = -1, and Down on the
        ' last item gives j = Count.
        If i < 0 OrElse j < 0 OrElse j >= LST_Sections.Items.Count Then Exit Sub
        Dim item As Object = LST_Sections.Items(i)
        ' The check state is read before removal because the item is re-inserted unchecked.
        Dim chk As Boolean = LST_Sections.GetItemChecked(i)
        LST_Sections.Items.RemoveAt(i)
        LST_Sections.Items.Insert(j, item)
        LST_Sections.SetItemChecked(j, chk)
        ' Keeps the moved item selected so repeated clicks keep moving it.
        LST_Sections.SelectedIndex = j
    End Sub

    Private Sub BTN_Default_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Default.Click
        ' Resets only the working copy; defaultTemplate changes only on OK.
        MyT.defaultTemplate()
        FillControls()
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Dim i As Integer
        ' Saves the page shown first; otherwise its latest changes would be lost.
        StorePage()
        ' The section list is rebuilt from the checked entries in list order, so the list order
        ' becomes the report order.
        MyT.sections.clear()
        For i = 0 To LST_Sections.Items.Count - 1
            If LST_Sections.GetItemChecked(i) Then MyT.sections.add(CType(LST_Sections.Items(i), SectionItem).Id)
        Next
        For i = 0 To ReportTemplate.DetailResultsCollection.NDETAILS - 1
            MyT.detailResults.setDetail(i, LST_Details.GetItemChecked(i))
        Next
        MyT.detailResults.useStep = CHK_UseStep.Checked
        Dim st As Integer
        ' A non-numeric or below-1 entry, such as "0" or "abc", keeps the previous step value.
        If Integer.TryParse(TXT_Steps.Text, st) AndAlso st >= 1 Then MyT.detailResults.steps = st
        MyT.showBldGeneralWallDetails = LST_Buildings.GetItemChecked(0)
        MyT.showBldFloorDetails = LST_Buildings.GetItemChecked(1)
        MyT.showBldColumnDetails = LST_Buildings.GetItemChecked(2)
        MyT.showBldFootingDetails = LST_Buildings.GetItemChecked(3)
        MyT.showBldWallDetails = LST_Buildings.GetItemChecked(4)
        ' The shared template now refers to MyT itself; the next dialog copies it again through
        ' XML.
        defaultTemplate = MyT
        getValues = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' The dialog is hidden rather than closed, so the caller can still read getValues and
        ' DialogResult.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Exports the report of the sections checked, in their order, to the Word file chosen
    ''' (exportToWordSelDS reports its own errors).
    ''' </summary>
    Private Sub BTN_ExportWord_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_ExportWord.Click
        If SFD_Report.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        ' Only the section choice is copied into MyT before exporting. StorePage is not called,
        ' and the detail, step and building choices in the controls reach MyT only on OK.
        MyT.sections.clear()
        For i As Integer = 0 To LST_Sections.Items.Count - 1
            If LST_Sections.GetItemChecked(i) Then MyT.sections.add(CType(LST_Sections.Items(i), SectionItem).Id)
        Next
        exportToWordSelDS(MyT, SFD_Report.FileName, False)
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        ' getValues stays False and defaultTemplate keeps its previous value, since only MyT was
        ' edited.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ' List entry of LST_Sections: the section id shown by its name.
    Private Class SectionItem
        ''' <summary>
        ''' Read back by BTNOk_Click and the Word export to rebuild the section list.
        ''' </summary>
        Public ReadOnly Id As Integer
        Public Sub New(ByVal id As Integer)
            Me.Id = id
        End Sub
        Public Overrides Function ToString() As String
            ' The list shows the section name rather than the raw id.
            Return FRM_Reports.SectionName(Id)
        End Function
    End Class

End Class
