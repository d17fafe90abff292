''' <summary>
''' Structural sections used by the soil reinforcements (MOD_SoilReinforcement): steel strips and
''' steel grids, geogrids and geotextiles. One project-wide list of each, saved with the project
''' from version 9.03 (MOD_DesignSections).
''' </summary>
Module MOD_Geogrids

    Public SteelStrips() As SteelStrip
    Public GeoGrids() As GeoGrid
    Public Geotextiles() As Geotextile

    ''' <summary>An item of the three lists: it writes and reads its own project-file record.</summary>
    Public Interface IProjectRecord
        Function ToString(ByRef DIVS As String, ByRef MyVER As Double) As String
        Sub FromString(ByRef n As Integer, ByRef e As String, ByRef DIVS As String, ByRef MyVER As Double)
    End Interface

    ''' <summary>
    ''' Steel strip (b wide, Ec thick, Ac = b x Ec) or steel grid (bars R at spacing St, net area Anet).
    ''' Fy comes from the rebar material Rebar_mat_index (PassSteelStripMat).
    ''' </summary>
    Public Class SteelStrip
        Implements IProjectRecord
        Public Name As String
        Public b As Double                  'strip width
        Public Ec As Double                 'strip thickness
        Public Ac As Double                 'strip area b x Ec
        Public Anet As Double               'net area of a steel grid
        Public Fy As Double                 'yield stress (from the rebar material)
        Public Is_SteelGrid As Boolean      'True: steel grid, False: strip
        Public Rebar_mat_index As Integer   'rebar material index
        Public R As MOD_Concrete.Rebar      'bar of a steel grid
        Public St As Double                 'transverse bar spacing of a steel grid

        Public Function ToString(ByRef DIVS As String, ByRef MyVER As Double) As String Implements IProjectRecord.ToString
            If Me.Name = "" Then Me.Name = " "
            If R.Name = "" Then R.Name = " "
            ToString = Me.Name & vbCrLf
            ToString &= Me.b & DIVS & Me.Ec & DIVS & Me.Ac & DIVS & Me.Anet & DIVS & Me.Fy & DIVS &
                        Me.Is_SteelGrid & DIVS & Me.Rebar_mat_index & DIVS & Me.St & vbCrLf
            ToString &= R.Name & vbCrLf
            ToString &= R.D & DIVS & R.Ast & DIVS & R.Standard & vbCrLf
        End Function

        Public Sub FromString(ByRef n As Integer, ByRef e As String, ByRef DIVS As String, ByRef MyVER As Double) Implements IProjectRecord.FromString
            Me.Name = GetTextToCharNew(e, n)
            Me.b = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.Ec = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.Ac = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.Anet = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.Fy = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.Is_SteelGrid = CBool(GetTextToCharNew(e, n, DIVS, True))
            Me.Rebar_mat_index = CInt(GetTextToCharNew(e, n, DIVS, True))
            Me.St = CDbl(GetTextToCharNew(e, n))
            R.Name = GetTextToCharNew(e, n)
            R.D = CDbl(GetTextToCharNew(e, n, DIVS, True))
            R.Ast = CDbl(GetTextToCharNew(e, n, DIVS, True))
            R.Standard = CInt(GetTextToCharNew(e, n))
        End Sub
    End Class

    ''' <summary>
    ''' Geogrid product: strengths, reduction factors and creep values as entered by the user
    ''' (defaults in CreateStructuralSections). ULS is the ultimate tensile strength used in the
    ''' allowable tension of a reinforcement.
    ''' </summary>
    Public Class GeoGrid
        Implements IProjectRecord
        Public Name As String
        Public Is_Unixial As Boolean
        Public LL As Double
        Public LW As Double
        Public Polymer As String
        Public TJ As Double
        Public TLR As Double
        Public TTR As Double
        Public Uweight As Double
        Public AL As Double             '% creep, longitudinal
        Public AT As Double             '% creep, transverse
        Public WLR As Double
        Public WTR As Double
        Public carbon As Double
        Public ULS As Double            'ultimate tensile strength

        Public Function ToString(ByRef DIVS As String, ByRef MyVER As Double) As String Implements IProjectRecord.ToString
            If Me.Name = "" Then Me.Name = " "
            If Me.Polymer = "" Then Me.Polymer = " "
            ToString = Me.Name & vbCrLf
            ToString &= Me.Polymer & vbCrLf
            ToString &= Me.Is_Unixial & DIVS & Me.LL & DIVS & Me.LW & DIVS & Me.TJ & DIVS & Me.TLR & DIVS &
                        Me.TTR & DIVS & Me.Uweight & DIVS & Me.AL & DIVS & Me.AT & DIVS & Me.WLR & DIVS &
                        Me.WTR & DIVS & Me.carbon & DIVS & Me.ULS & vbCrLf
        End Function

        Public Sub FromString(ByRef n As Integer, ByRef e As String, ByRef DIVS As String, ByRef MyVER As Double) Implements IProjectRecord.FromString
            Me.Name = GetTextToCharNew(e, n)
            Me.Polymer = GetTextToCharNew(e, n)
            Me.Is_Unixial = CBool(GetTextToCharNew(e, n, DIVS, True))
            Me.LL = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.LW = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.TJ = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.TLR = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.TTR = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.Uweight = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.AL = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.AT = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.WLR = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.WTR = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.carbon = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.ULS = CDbl(GetTextToCharNew(e, n))
        End Sub
    End Class

    ''' <summary>
    ''' Geotextile product. LTS is the long-term strength used in the allowable tension of a
    ''' reinforcement.
    ''' </summary>
    Public Class Geotextile
        Implements IProjectRecord
        Public Name As String
        Public LL As Double
        Public LW As Double
        Public LTS As Double
        Public TTS As Double
        Public Strain As Double
        Public Creep As Double
        Public Polymer As String
        Public Uweight As Double

        Public Function ToString(ByRef DIVS As String, ByRef MyVER As Double) As String Implements IProjectRecord.ToString
            If Me.Name = "" Then Me.Name = " "
            If Me.Polymer = "" Then Me.Polymer = " "
            ToString = Me.Name & vbCrLf
            ToString &= Me.Polymer & vbCrLf
            ToString &= Me.LL & DIVS & Me.LW & DIVS & Me.LTS & DIVS & Me.TTS & DIVS & Me.Strain & DIVS &
                        Me.Creep & DIVS & Me.Uweight & vbCrLf
        End Function

        Public Sub FromString(ByRef n As Integer, ByRef e As String, ByRef DIVS As String, ByRef MyVER As Double) Implements IProjectRecord.FromString
            Me.Name = GetTextToCharNew(e, n)
            Me.Polymer = GetTextToCharNew(e, n)
            Me.LL = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.LW = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.LTS = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.TTS = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.Strain = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.Creep = CDbl(GetTextToCharNew(e, n, DIVS, True))
            Me.Uweight = CDbl(GetTextToCharNew(e, n))
        End Sub
    End Class

    Private Const HeadSteelStrips As String = "*STEEL STRIPS*"
    Private Const EndSteelStrips As String = "*END STEEL STRIPS*"
    Private Const HeadGeoGrids As String = "*GEOGRIDS*"
    Private Const EndGeoGrids As String = "*END GEOGRIDS*"
    Private Const HeadGeotextiles As String = "*GEOTEXTILES*"
    Private Const EndGeotextiles As String = "*END GEOTEXTILES*"

    ''' <summary>
    ''' True when the line at n is the block header MyHead. The writer leaves a list out when it is
    ''' Nothing (and the later lists with it), so the reader looks for the header before reading.
    ''' </summary>
    Friend Function BlockStartsAt(ByRef e As String, ByRef n As Integer, ByVal MyHead As String) As Boolean
        Try
            Return String.CompareOrdinal(e, n, MyHead & vbCrLf, 0, MyHead.Length + 2) = 0
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Header, upper bound (-1 for none), one record per item, end line.
    ''' </summary>
    Private Function ListToString(Of T As IProjectRecord)(ByRef S() As T, ByVal MyHead As String, ByVal MyEnd As String, ByRef DIVS As String, ByRef MyVER As Double) As String
        Dim i, N As Integer
        N = -1
        If S IsNot Nothing Then N = S.GetUpperBound(0)
        ListToString = MyHead & vbCrLf & N & vbCrLf
        For i = 0 To N
            ListToString &= S(i).ToString(DIVS, MyVER)
        Next
        ListToString &= MyEnd & vbCrLf
    End Function

    ''' <summary>
    ''' Reads a list written by ListToString at n; without its header the list is Nothing and n
    ''' stays.
    ''' </summary>
    Private Sub ListFromString(Of T As {IProjectRecord, New})(ByRef e As String, ByRef S() As T, ByVal MyHead As String, ByRef DIVS As String, ByRef MyVER As Double, ByRef n As Integer)
        Dim i, N1 As Integer
        If BlockStartsAt(e, n, MyHead) = False Then
            S = Nothing
            Exit Sub
        End If
        GetTextToCharNew(e, n)
        N1 = CInt(GetTextToCharNew(e, n))
        If N1 >= 0 Then
            ReDim S(N1)
            For i = 0 To N1
                S(i) = New T
                S(i).FromString(n, e, DIVS, MyVER)
            Next
        Else
            S = Nothing
        End If
        GetTextToCharNew(e, n)
    End Sub

    Public Function SteelStripsToString(ByRef S() As SteelStrip, ByRef DIVS As String, ByRef MyVER As Double) As String
        Return ListToString(S, HeadSteelStrips, EndSteelStrips, DIVS, MyVER)
    End Function

    Public Sub SteelStripsFromString(ByRef e As String, ByRef S() As SteelStrip, ByRef DIVS As String, ByRef MyVER As Double, ByRef n As Integer)
        ListFromString(e, S, HeadSteelStrips, DIVS, MyVER, n)
    End Sub

    Public Function GeoGridsToString(ByRef S() As GeoGrid, ByRef DIVS As String, ByRef MyVER As Double) As String
        Return ListToString(S, HeadGeoGrids, EndGeoGrids, DIVS, MyVER)
    End Function

    Public Sub GeoGridsFromString(ByRef e As String, ByRef S() As GeoGrid, ByRef DIVS As String, ByRef MyVER As Double, ByRef n As Integer)
        ListFromString(e, S, HeadGeoGrids, DIVS, MyVER, n)
    End Sub

    Public Function GeoTextilesToString(ByRef S() As Geotextile, ByRef DIVS As String, ByRef MyVER As Double) As String
        Return ListToString(S, HeadGeotextiles, EndGeotextiles, DIVS, MyVER)
    End Function

    Public Sub GeoTextilesFromString(ByRef e As String, ByRef S() As Geotextile, ByRef DIVS As String, ByRef MyVER As Double, ByRef n As Integer)
        ListFromString(e, S, HeadGeotextiles, DIVS, MyVER, n)
    End Sub

End Module
