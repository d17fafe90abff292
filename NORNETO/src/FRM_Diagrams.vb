' Form that shows diagrams and controls which design section, stage and element are checked. The
' XML constructor passes the form, document and node to AddControlFormToXml, while the integer
' constructor checks every starting stage, fills the correlation picker's report fields and lists
' the diagram types. selectDesignSection refreshes stages and elements after changing its checks.
Imports correlationControl
Imports ZedGraph
Imports System.Drawing

Partial Public Class FRM_Diagrams
    ''' <summary>
    ''' Starts with indexes 0 to 10; selectStage grows it when more stages are needed.
    ''' </summary>
    Dim stCheck(10) As Boolean
    Public initialized As Boolean = False
    Shared sym As Integer = -1
    Shared col As Integer = -1
    Public curveWidth As Double = 1

    Public ShowMyMarks As Boolean
    Public nSEC As Integer

    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        InitializeComponent()
        ' initialization code
        InitFormLocale()
        ' localization code
        Call AddControlFormToXml(Me, xDoc, node)
    End Sub

    Public Sub New(ByRef nDES As Integer)
        ' All indexes from 0 to 10 start True, so every stage begins checked until selectStage
        ' narrows it.
        For i As Integer = stCheck.GetLowerBound(0) To stCheck.GetUpperBound(0)
            stCheck(i) = True
        Next
        InitializeComponent()
        ' initialization code
        InitFormLocale()

        nSEC = nDES
        graph.GraphControl.GraphPane.Legend.FontSpec.Size = 10
        CorrelationValuePicker.author = MODprojectInfo.GeneralInfo.Engineer
        CorrelationValuePicker.company = MODprojectInfo.GeneralInfo.Company
        CorrelationValuePicker.owner = Reports.Utils.infoRectOwner()
        CorrelationValuePicker.version = Reports.Utils.infoRectVersion()
        CorrelationValuePicker.fileName = MyProjectFilename
        CorrelationValuePicker.logo = Reports.logoImage

        boxDiagram.Items.Clear()
        boxDiagram.Items.Add(Reports.lstr(2300))
        boxDiagram.Items.Add(Reports.lstr(2350))
        boxDiagram.Items.Add(Reports.lstr(2301))
        boxDiagram.Items.Add(Reports.lstr(2302))
        boxDiagram.Items.Add(Reports.lstr(2303))
        boxDiagram.Items.Add(Reports.lstr(2304))

        ' The first diagram type is preselected.
        boxDiagram.SelectedIndex = 0

    End Sub

    Public Sub selectDesignSection(ByVal dsIndex As Integer)
        For Each it As ListViewItem In listDesignSections.Items
            ' Items are matched on their Tag, not their position, and every other section is
            ' unchecked.
            If it.Tag = dsIndex Then
                it.Checked = True
            Else
                it.Checked = False
            End If
        Next
        updateStages()
        updateElements()

    End Sub

    Public Sub selectStage(ByVal stIndex As Integer)
        Try
            ' For example, with 12 listed stages and stIndex 5, needed is 11, which exceeds the
            ' upper bound of 10, so the array grows to 0..11.
            Dim needed As Integer = Math.Max(listStages.Items.Count - 1, stIndex)
            If needed > stCheck.GetUpperBound(0) Then ReDim Preserve stCheck(needed)
            For index = 0 To listStages.Items.Count - 1
                stCheck(index) = False
            Next
            ' Only the requested stage remains checked among the listed stages.
            stCheck(stIndex) = True
            updateStages()
        Catch ex As Exception
        End Try

    End Sub

    Public Sub selectElement(ByVal elIndex As Integer)
        For index = 0 To listElements.Items.Count - 1
            ' An elIndex outside the list leaves every element unchecked.
            If (elIndex = index) Then
                listElements.Items(index).Checked = True
            Else
                listElements.Items(index).Checked = False
            End If
        Next
    End Sub

End Class
