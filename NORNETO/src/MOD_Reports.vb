Partial Module MOD_Reports

    ''' <summary>
    ''' Graph codes drawn together on one result diagram (PrintAGraph, Draw_ResultGraph):
    ''' 0 total pressure, 1 pressure without water, 2 spring offset pressure (QPres), 3 water
    ''' pressure, 4 bending moment, 5 shear, 6 displacements, 7 support reactions.
    ''' </summary>
    Public Structure Graph_I
        Public IncludedGR() As Integer
    End Structure

    ''' <summary>
    ''' What one report prints: Detail() lists the wall result columns (codes 0 to 8 of
    ''' GenerateWallResultsTable / PrintWallResults), nSTEP the node step of the result tables,
    ''' graph() the result diagrams, PrintSlopeDetail the slope stability detail level.
    ''' </summary>
    Public Structure PrintReport
        Public Detail() As Integer
        Public nSTEP As Integer
        Public PrintSlopeDetail As Integer
        Public graph() As Graph_I
    End Structure

    ''' <summary>Page counter handed to PrintHeader while a document prints.</summary>
    Public CurrentPrintPage As Integer = 1

    ' Number of standard result diagrams kept in every report (one per SetStandardGraph type
    ' 0 to 9).
    Private Const NSTANDARD_GRAPHS As Integer = 9

    ''' <summary>
    ''' Fills GRI with the graph codes of diagram type n, as opened from the result ribbon:
    ''' 0 moments, 1 shear, 2 soil pressure, 3 water pressure, 4 surcharge (spring offset)
    ''' pressure, 5 total pressure, 6 all pressures, 7 displacements, 9 support reactions.
    ''' Any other type (cost and summary windows) gets the moment diagram of the wall.
    ''' </summary>
    Public Sub SetStandardGraph(ByRef n As Integer, ByRef nStage As Integer, ByRef GRI As Graph_I, ByRef MyW As Wall)
        Select Case n
            Case 0
                GRI.IncludedGR = New Integer() {4}
            Case 1
                GRI.IncludedGR = New Integer() {5}
            Case 2
                GRI.IncludedGR = New Integer() {1}
            Case 3
                GRI.IncludedGR = New Integer() {3}
            Case 4
                GRI.IncludedGR = New Integer() {2}
            Case 5
                GRI.IncludedGR = New Integer() {0}
            Case 6
                GRI.IncludedGR = New Integer() {0, 1, 2, 3}
            Case 7
                GRI.IncludedGR = New Integer() {6}
            Case 9
                GRI.IncludedGR = New Integer() {7}
            Case Else
                GRI.IncludedGR = New Integer() {4}
        End Select
    End Sub

    ''' <summary>
    ''' Default report list: one report printing every wall result column (0 to 8) at every
    ''' node, with the standard result diagrams of types 0 to 9 and no slope detail.
    ''' </summary>
    Public Sub SetDefaultPrintReports(ByRef MyREP() As PrintReport)
        Dim i As Integer
        ReDim MyREP(0)
        ReDim MyREP(0).Detail(8)
        For i = 0 To 8
            MyREP(0).Detail(i) = i
        Next
        MyREP(0).nSTEP = 1
        MyREP(0).PrintSlopeDetail = 0
        ReDim MyREP(0).graph(NSTANDARD_GRAPHS)
        For i = 0 To NSTANDARD_GRAPHS
            SetStandardGraph(i, 0, MyREP(0).graph(i), Nothing)
        Next
    End Sub

    ''' <summary>
    ''' Appends one report to the project text E (read back by String_ToPrintReport):
    ''' line 1: upper bound of Detail, the Detail codes, nSTEP;
    ''' line 2: upper bound of graph;
    ''' one line per graph: upper bound of IncludedGR, the graph codes.
    ''' Fields are separated by DIVS, lines end with vbCrLf. An absent array is written as -1.
    ''' </summary>
    Public Sub PrintReport_ToString(ByRef R As PrintReport, ByRef E As String, ByRef DIVS As String)
        Dim i, j As Integer
        Dim s As String
        If R.Detail Is Nothing Then
            s = "-1"
        Else
            s = CStr(R.Detail.GetUpperBound(0))
            For i = 0 To R.Detail.GetUpperBound(0)
                s = s & DIVS & CStr(R.Detail(i))
            Next
        End If
        s = s & DIVS & CStr(R.nSTEP) & vbCrLf
        If R.graph Is Nothing Then
            s = s & "-1" & vbCrLf
        Else
            s = s & CStr(R.graph.GetUpperBound(0)) & vbCrLf
            For i = 0 To R.graph.GetUpperBound(0)
                If R.graph(i).IncludedGR Is Nothing Then
                    s = s & "-1" & vbCrLf
                Else
                    s = s & CStr(R.graph(i).IncludedGR.GetUpperBound(0))
                    For j = 0 To R.graph(i).IncludedGR.GetUpperBound(0)
                        s = s & DIVS & CStr(R.graph(i).IncludedGR(j))
                    Next
                    s = s & vbCrLf
                End If
            Next
        End If
        E = E & s
    End Sub

    ''' <summary>
    ''' Reads one report written by PrintReport_ToString from E starting at nST and returns the
    ''' position just after it. Text that does not convert throws to the caller.
    ''' </summary>
    Public Function String_ToPrintReport(ByRef R As PrintReport, ByRef nST As Integer, ByRef E As String, ByRef DIVS As String) As Integer
        Dim ST As Integer = nST
        Dim last As Integer = E.Length - 1
        Dim lineEnd As Integer
        Dim i, j, nD, nG, nI As Integer

        ' Detail line
        lineEnd = E.IndexOf(vbCrLf, ST)
        If lineEnd < 0 Then lineEnd = E.Length
        nD = CInt(ReadReportField(E, ST, lineEnd, DIVS))
        If nD >= 0 Then
            ReDim R.Detail(nD)
            For i = 0 To nD
                R.Detail(i) = CInt(ReadReportField(E, ST, lineEnd, DIVS))
            Next
        Else
            R.Detail = Nothing
        End If
        R.nSTEP = CInt(ReadReportField(E, ST, lineEnd, DIVS))
        ST = lineEnd + 2

        ' Graph count line
        lineEnd = E.IndexOf(vbCrLf, ST)
        If lineEnd < 0 Then lineEnd = E.Length
        nG = CInt(ReadReportField(E, ST, lineEnd, DIVS))
        ST = lineEnd + 2
        If nG >= 0 Then
            ReDim R.graph(nG)
            For i = 0 To nG
                lineEnd = E.IndexOf(vbCrLf, ST)
                If lineEnd < 0 Then lineEnd = E.Length
                nI = CInt(ReadReportField(E, ST, lineEnd, DIVS))
                If nI >= 0 Then
                    ReDim R.graph(i).IncludedGR(nI)
                    For j = 0 To nI
                        R.graph(i).IncludedGR(j) = CInt(ReadReportField(E, ST, lineEnd, DIVS))
                    Next
                End If
                ST = lineEnd + 2
            Next
        Else
            R.graph = Nothing
        End If
        Return ST
    End Function

    ' Returns the field starting at ST that ends at the next DIVS or at lineEnd, and moves ST
    ' past the separator.
    Private Function ReadReportField(ByRef E As String, ByRef ST As Integer, ByVal lineEnd As Integer, ByRef DIVS As String) As String
        Dim k As Integer = E.IndexOf(DIVS, ST, StringComparison.Ordinal)
        Dim s As String
        If k < 0 OrElse k > lineEnd Then k = lineEnd
        s = E.Substring(ST, k - ST)
        ST = k + DIVS.Length
        Return s
    End Function

End Module
