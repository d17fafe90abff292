''' <summary>
''' Project-file readers and writers of the soil nails, the soil-nail facings and the bearing
''' plates, and the drawing of the facings. Each list is written as a header line, its upper bound
''' (-1 when empty), the records of the items (their own ToString/FromString) and an end line.
''' </summary>
Partial Module MOD_SlopeStabl

    Private Const HeadSoilNails As String = "*SOIL NAIL DATA*"
    Private Const EndSoilNails As String = "*END SOIL NAIL DATA*"
    Private Const HeadSoilNailFacings As String = "*SOIL NAIL FACING DATA*"
    Private Const EndSoilNailFacings As String = "*END SOIL NAIL FACING DATA*"
    Private Const HeadBearingPlates As String = "*BEARING PLATE DATA*"
    Private Const EndBearingPlates As String = "*END BEARING PLATE DATA*"

    ''' <summary>
    ''' Appends the soil nails of DS to e.
    ''' </summary>
    Public Sub SoilNailsToString(ByRef DS As MOD_DesignSections.DesignSection, ByRef DIVS As String, ByRef e As String, ByRef MyVER As Double)
        Dim i, N As Integer
        N = -1
        If DS.SoilNails IsNot Nothing Then N = DS.SoilNails.GetUpperBound(0)
        e = e & HeadSoilNails & vbCrLf
        e = e & N & vbCrLf
        For i = 0 To N
            e = e & DS.SoilNails(i).ToString(DIVS, MyVER)
        Next
        e = e & EndSoilNails & vbCrLf
    End Sub

    ''' <summary>
    ''' Reads the soil nails written by SoilNailsToString at n. Text without the block (files saved
    ''' before soil nails existed) leaves the design section without nails and n unchanged.
    ''' </summary>
    Public Sub SoilNailsFromString(ByRef e As String, ByRef n As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef DIVS As String, ByRef MyVER As Double)
        Dim i, N1 As Integer
        If MOD_Geogrids.BlockStartsAt(e, n, HeadSoilNails) = False Then
            DS.SoilNails = Nothing
            Exit Sub
        End If
        GetTextToCharNew(e, n)
        N1 = CInt(GetTextToCharNew(e, n))
        If N1 >= 0 Then
            ReDim DS.SoilNails(N1)
            For i = 0 To N1
                DS.SoilNails(i) = New SoilNail(0, 0, 0, 0, 1, 1, 0)
                DS.SoilNails(i).FromString(n, e, DIVS, MyVER)
            Next
        Else
            DS.SoilNails = Nothing
        End If
        GetTextToCharNew(e, n)
    End Sub

    ''' <summary>
    ''' The facings are saved from version 9.04.
    ''' </summary>
    Public Function SoilNailFacingsToString(ByRef MyVER As Double, ByRef F() As SoilNailFacing, ByRef DIVS As String) As String
        Dim i, N As Integer
        N = -1
        If F IsNot Nothing Then N = F.GetUpperBound(0)
        SoilNailFacingsToString = HeadSoilNailFacings & vbCrLf & N & vbCrLf
        For i = 0 To N
            SoilNailFacingsToString &= F(i).ToString(DIVS, MyVER)
        Next
        SoilNailFacingsToString &= EndSoilNailFacings & vbCrLf
    End Function

    Public Sub SoilNailFacingsFromString(ByRef e As String, ByRef n As Integer, ByRef MyVER As Double, ByRef F() As SoilNailFacing, ByRef DIVS As String)
        Dim i, N1 As Integer
        ' Files before 9.04 carry no facings.
        If MyVER < 9.04 OrElse MOD_Geogrids.BlockStartsAt(e, n, HeadSoilNailFacings) = False Then
            F = Nothing
            Exit Sub
        End If
        GetTextToCharNew(e, n)
        N1 = CInt(GetTextToCharNew(e, n))
        If N1 >= 0 Then
            ReDim F(N1)
            For i = 0 To N1
                F(i) = New SoilNailFacing(0)
                F(i).FromString(e, DIVS, MyVER, n)
            Next
        Else
            F = Nothing
        End If
        GetTextToCharNew(e, n)
    End Sub

    ''' <summary>
    ''' The plates are saved from version 9.041.
    ''' </summary>
    Public Function BearingPlatesToString(ByRef P() As BearingPlate, ByRef MyVER As Double, ByRef DIVS As String) As String
        Dim i, N As Integer
        N = -1
        If P IsNot Nothing Then N = P.GetUpperBound(0)
        BearingPlatesToString = HeadBearingPlates & vbCrLf & N & vbCrLf
        For i = 0 To N
            BearingPlatesToString &= P(i).ToString(DIVS, MyVER)
        Next
        BearingPlatesToString &= EndBearingPlates & vbCrLf
    End Function

    ''' <summary>
    ''' Files before 9.041 (or without plates) get the standard plates of the project's unit system.
    ''' </summary>
    Public Sub BearingPlatesFromString(ByRef e As String, ByRef P() As BearingPlate, ByRef n As Integer, ByRef MyVER As Double, ByRef DIVS As String, ByRef MyI As MODprojectInfo.ProjectInformation)
        Dim i, N1 As Integer
        If MyVER < 9.041 OrElse MOD_Geogrids.BlockStartsAt(e, n, HeadBearingPlates) = False Then
            Dim BP As New BearingPlate
            BP.SetDefault(P, MyI.UnitSystem)
            Exit Sub
        End If
        GetTextToCharNew(e, n)
        N1 = CInt(GetTextToCharNew(e, n))
        If N1 >= 0 Then
            ReDim P(N1)
            For i = 0 To N1
                P(i) = New BearingPlate
                P(i).FromString(e, n, DIVS, MyVER)
            Next
        Else
            P = Nothing
        End If
        GetTextToCharNew(e, n)
    End Sub

    ''' <summary>
    ''' The standard plate list (BearingPlate.SetDefault) for the unit system of MyI.
    ''' </summary>
    Public Sub CreateDefaultBearingPlates(ByRef MyI As MODprojectInfo.ProjectInformation)
        Dim BP As New BearingPlate
        BP.SetDefault(BearingPlates, MyI.UnitSystem)
    End Sub

    Public Sub DrawSoilNailFacings(ByRef DS As MOD_DesignSections.DesignSection,
                                   ByRef MyN As Integer,
                                   ByRef g As Graphics, ByVal Xo As Integer, ByVal Yo As Integer,
                                   ByRef MyG As MODgraphs.GraphSetting,
                                   ByVal MyI As MODprojectInfo.ProjectInformation,
                                   ByRef ShowTransparentB As Boolean,
                                   ByRef TranLevel As Integer,
                                   ByRef ShowStressCheckB As Boolean,
                                   ByRef ResultOptionB As Integer,
                                   ByRef MyFont As Font)
        ' Same as DrawSoilNails: no facings (or an error) draws nothing more.
        Try
            Dim i As Integer
            For i = 0 To DS.SoilNailFacings.GetUpperBound(0)
                DS.SoilNailFacings(i).Draw(g, MyN, Xo, Yo, MyG, MyI, ShowTransparentB, TranLevel, ShowStressCheckB, ResultOptionB, MyFont)
            Next
        Catch ex As Exception
        End Try
    End Sub

End Module
