' Saves, loads, copies and draws user-defined graphs, each a series of values against depth (MyVAL
' against MyZ) tied to one design section, one wall and optionally a stage range. The save path is
' UserCustomGraphsToString, which calls each graph's ToString, and the load path is
' UserCustomGraphsFromString, which calls each graph's FromString. Both work on one delimited text
' with the same line layout, and loading reads fields back in exactly the order they were written,
' with n1 carrying the read position from call to call. Drawing starts at DrawSelectedType, which
' filters the graphs to the current section, wall, stage and graph type.
Imports ZedGraph
Module MOD_CustomGraphs
    ''' <summary>
    ''' Nothing means no user graphs. Otherwise the upper bound is what gets written, so three
    ''' graphs are stored as "2".
    ''' </summary>
    Public CustomUserGraphs() As CustomGraph
    Public EnableCustomUserGraphs As Boolean = False


    Public Function UserCustomGraphsToString(ByRef MyG() As CustomGraph, ByRef D As String, ByRef MyVER As Double) As String
        ' Only files of version 9.054 or later get this block. Older versions get no text at all,
        ' not even the markers, which matches the loader's early exit for 9.053 and below.
        If MyVER >= 9.054 Then
            UserCustomGraphsToString &= "* START USER CUSTOM DEFINED GRAPHS" & vbCrLf
            If MyG Is Nothing Then
                UserCustomGraphsToString &= "-1" & vbCrLf
            Else
                Dim n As Integer = MyG.GetUpperBound(0)
                UserCustomGraphsToString &= n & vbCrLf
                For i As Integer = 0 To n
                    Dim s As String = MyG(i).ToString(D, MyVER)
                    UserCustomGraphsToString &= s
                Next
            End If
            UserCustomGraphsToString &= "* END USER CUSTOM DEFINED GRAPHS" & vbCrLf
        End If
    End Function

    Public Sub UserCustomGraphsFromString(ByRef e As String, ByRef D As String, ByRef n1 As Integer, ByRef MyVER As Double, ByRef MyG() As CustomGraph)
        If MyVER <= 9.053 Then
            MyG = Nothing
            Exit Sub
        End If
        ' Reads past the START marker line; its text is not checked.
        Dim s As String = GetTextToCharNew(e, n1, vbCrLf)
        ' The stored count is the upper bound, so -1 means an empty list and 0 means one graph.
        Dim n As Integer = GetTextToCharNew(e, n1, vbCrLf)
        If n >= 0 Then
            ReDim MyG(n)
            For i As Integer = 0 To n
                ' Each graph is built with defaults first, and FromString then overwrites the
                ' fields it reads.
                MyG(i) = New CustomGraph(0, DesignSections(0))
                MyG(i).FromString(e, n1, MyVER, D)
            Next
        Else : MyG = Nothing
        End If
        ' Reads past the END marker line so n1 ends up after this block.
        s = GetTextToCharNew(e, n1, vbCrLf)

    End Sub

    Class CustomGraph
        Public Name As String
        Public Type As Integer
        Public IsActive As Boolean
        Public DSindex As Integer
        Public ShowOnLinked As Boolean

        Public WallIndex As Integer

        Public ActivateAllStages As Boolean
        Public Stage1, Stage2 As Integer

        Public LocateAtX As Boolean
        Public CustomX As Double
        ''' <summary>
        ''' MyVAL and MyZ are paired by index and are Nothing together. Copy and ToString take the
        ''' bound from one array and index the other with it.
        ''' </summary>
        Public MyVAL() As Double
        Public MyZ() As Double

        Public MyDrawSettings As DataSeriesSettings
        Public MyDate As Date


        ''' <summary>A new graph of the user graphs table, on wall 0 of DesignSections(0).</summary>
        Sub New()
            Me.New(0, DesignSections(0))
        End Sub

        Sub New(ByRef Windex As Integer, ByRef DS As DesignSection)
            Me.Name = "Measured deflection"
            Me.Type = 0
            Me.DSindex = 0
            Me.WallIndex = 0
            Me.IsActive = True
            Me.ActivateAllStages = True
            Me.ShowOnLinked = False
            Me.Stage1 = 0
            Me.Stage2 = 0
            Me.LocateAtX = False
            ' A new graph starts as a two-point line spanning the wall from top to bottom. For
            ' example, Top 0 and L 12 give MyZ = {0, -12}, with both values 0.
            ReDim Me.MyVAL(1)
            ReDim Me.MyZ(1)
            Me.MyZ(0) = DS.MyWall(Windex).Top
            Me.MyZ(1) = Me.MyZ(0) - DS.MyWall(Windex).L

            DefaultSingleDataSeriesSettings(MyDrawSettings, Color.DarkBlue)
            Me.MyDrawSettings.Title = "Measured displacement"
            ' ShortTitle includes today's date in the current culture's format.
            Me.MyDrawSettings.ShortTitle = "dx " & Today.Date.ToString
            Me.MyDrawSettings.MarkStyle = MarkStyles.NoMark
            Me.MyDrawSettings.ForeColor = Color.DarkBlue
            Me.MyDrawSettings.MyPen.Color = Color.DarkBlue
            Me.MyDrawSettings.MyFillBrush = New SolidBrush(Color.Yellow)
            Me.MyDrawSettings.ShowArrows = False
            Me.MyDrawSettings.ArrowsPointOut = True
            Me.MyDrawSettings.FillSeries = False
            Me.MyDrawSettings.CustomType = 0
            Me.MyDate = Today

        End Sub


        Public Sub DrawSelectedType(ByRef g As Graphics, ByRef MyG As GraphSetting, ByRef SCLdraw As Double, Xplot As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef Show_MinMaxB As Boolean, ByRef MyGS As GraphSetting, ByRef iRound As Integer, ByRef MyFont As Font, ByRef MyGRS() As CustomGraph, ByRef MyN As Integer, ByRef myDSindex As Integer, ByRef Windex As Integer, ByRef TempType As Integer)
            Dim ncgs As Integer
            Try
                ' If MyGRS is Nothing, GetUpperBound throws and the empty Catch absorbs it, so
                ' nothing is drawn. An exception partway through also stops the remaining graphs
                ' silently.
                ncgs = MyGRS.GetUpperBound(0)
                For i As Integer = 0 To ncgs
                    If MyGRS(i).IsActive Then
                        MyGRS(i).Draw(g, MyG, SCLdraw, Xplot, Xo, Yo, Show_MinMaxB, MyGS, iRound, MyFont, MyN, myDSindex, Windex, TempType)
                    End If
                Next
            Catch ex As Exception

            End Try

        End Sub

        Public Sub Draw(ByRef g As Graphics, ByRef MyG As GraphSetting, ByRef SCLdraw As Double, Xplot As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef Show_MinMaxB As Boolean, ByRef MyGS As GraphSetting, ByRef iRound As Integer, ByRef MyFont As Font)

            Dim UnitA As String = " "
            ' Types 0 and 1 get the displacement unit, and any other type gets a blank unit label.
            Select Case Me.Type
                Case 0, 1 : UnitA = GeneralInfo.UnitD

            End Select

            ' The values are passed with a factor of 1.0, so they are drawn as stored.
            Draw_NewSingleArrayGraph(g, MyVAL, MyZ, 1.0, MyG, Me.MyDrawSettings, SCLdraw, Xplot, Xo, Yo, Show_MinMaxB, UnitA,
                                             Me.MyDrawSettings.CustomType, Me.MyDrawSettings.MyFillBrush, False, MyGS, iRound, MyFont)

        End Sub
        Public Sub Draw(ByRef g As Graphics, ByRef MyG As GraphSetting, ByRef SCLdraw As Double, Xplot As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef Show_MinMaxB As Boolean, ByRef MyGS As GraphSetting, ByRef iRound As Integer, ByRef MyFont As Font, ByRef MyN As Integer, ByRef myDSindex As Integer, ByRef Windex As Integer, ByRef TempType As Integer)
            Dim UnitA As String = " "
            ' Each filter exits silently, so a graph appears only on its own section and wall.
            ' When ActivateAllStages is False, it also appears only at stages Stage1 to Stage2
            ' inclusive. For example, Stage1 = 2 and Stage2 = 4 hide it at MyN = 5.
            If Me.DSindex <> myDSindex Then Exit Sub
            If Me.WallIndex <> Windex Then Exit Sub
            If Me.ActivateAllStages = False Then
                If MyN < Me.Stage1 Or MyN > Me.Stage2 Then Exit Sub
            End If
            Dim OKtype As Boolean
            ' A graph is drawn only when both the requested TempType and its own Type are 0 or 1,
            ' so any other TempType draws nothing.
            Select Case TempType
                Case 0, 1
                    If Me.Type = 0 Or Me.Type = 1 Then OKtype = True
            End Select
            If OKtype Then
                Draw(g, MyG, SCLdraw, Xplot, Xo, Yo, Show_MinMaxB, MyGS, iRound, MyFont)
            End If
        End Sub
        Public Sub Copy(ByRef g1() As CustomGraph, ByRef g2() As CustomGraph)
            ' A Nothing source array yields a Nothing target instead of an empty array.
            If g1 Is Nothing Then g2 = Nothing : Exit Sub
            Dim UP As Integer = g1.GetUpperBound(0)
            ReDim g2(UP)
            For i As Integer = 0 To UP
                g2(i) = New CustomGraph(0, DesignSections(0))
                Me.Copy(g1(i), g2(i))
            Next
        End Sub
        Public Sub Copy(ByRef g1 As CustomGraph, ByRef g2 As CustomGraph)
            ' A Nothing target is replaced with a new graph, and because g2 is ByRef the caller
            ' sees the new object.
            If g2 Is Nothing Then g2 = New CustomGraph(0, DesignSections(0))
            g2.Name = g1.Name
            g2.Type = g1.Type
            g2.IsActive = g1.IsActive
            g2.DSindex = g1.DSindex
            g2.ShowOnLinked = g1.ShowOnLinked
            g2.WallIndex = g1.WallIndex
            g2.ActivateAllStages = g1.ActivateAllStages

            g2.Stage1 = g1.Stage1
            g2.Stage2 = g1.Stage2
            g2.LocateAtX = g1.LocateAtX
            g2.CustomX = g1.CustomX

            If g1.MyVAL Is Nothing Then
                g2.MyVAL = Nothing : g2.MyZ = Nothing
            Else
                ' MyZ is sized from MyVAL's bound, keeping the two arrays the same length in the
                ' copy.
                Dim UP As Integer = g1.MyVAL.GetUpperBound(0)
                ReDim g2.MyVAL(UP)
                ReDim g2.MyZ(UP)
                For j As Integer = 0 To UP
                    g2.MyVAL(j) = g1.MyVAL(j)
                    g2.MyZ(j) = g1.MyZ(j)
                Next
            End If


            ' The draw settings are assigned directly rather than field by field, unlike the
            ' arrays above.
            g2.MyDrawSettings = g1.MyDrawSettings
            g2.MyDate = g1.MyDate

        End Sub
        Public Function ToString(ByRef D As String, ByRef MyVER As Double) As String
            ' A blank name is changed on the graph itself, not only in the output.
            If Me.Name = "" Then Me.Name = " "
            ToString = Me.Name & vbCrLf
            ' Ten fields share one line, separated by D: Type, IsActive, DSindex, ShowOnLinked,
            ' WallIndex, ActivateAllStages, Stage1, Stage2, LocateAtX and CustomX. FromString
            ' reads them back in this order, with the last one ended by the line break.
            ToString &= Type & D & IsActive & D & DSindex & D & ShowOnLinked & D
            ToString &= WallIndex & D & ActivateAllStages & D & Stage1 & D & Stage2 & D
            ToString &= LocateAtX & D & CustomX & vbCrLf
            ' The date is stored as an OLE Automation number and restored with Date.FromOADate.
            ToString &= MyDate.ToOADate & vbCrLf
            ' A -1 count marks no points. Otherwise each following line holds one point as depth,
            ' then D, then value.
            If MyZ Is Nothing Then
                ToString &= "-1" & vbCrLf
            Else
                Dim Up As Integer = MyZ.GetUpperBound(0)
                ToString &= Up & vbCrLf
                For j As Integer = 0 To Up
                    ToString &= MyZ(j) & D & MyVAL(j) & vbCrLf
                Next
            End If
            ToString &= DataSerriesSettingsToString(MyDrawSettings)
        End Function


        Public Sub FromString(ByRef e As String, ByRef n1 As Integer, ByRef MyVER As Double, ByRef DIVchar As String)
            'Name
            With Me
                Dim odate As Double

                ' Booleans and numbers are assigned from the text through Visual Basic's implicit
                ' conversion, so the text written by ToString, such as "True", converts back.
                .Name = GetTextToCharNew(e, n1, vbCrLf)
                .Type = GetTextToCharNew(e, n1, DIVchar)
                .IsActive = GetTextToCharNew(e, n1, DIVchar)
                .DSindex = GetTextToCharNew(e, n1, DIVchar)
                .ShowOnLinked = GetTextToCharNew(e, n1, DIVchar)
                .WallIndex = GetTextToCharNew(e, n1, DIVchar)
                .ActivateAllStages = GetTextToCharNew(e, n1, DIVchar)

                .Stage1 = GetTextToCharNew(e, n1, DIVchar)
                .Stage2 = GetTextToCharNew(e, n1, DIVchar)
                .LocateAtX = GetTextToCharNew(e, n1, DIVchar)
                .CustomX = GetTextToCharNew(e, n1, vbCrLf)
                odate = GetTextToCharNew(e, n1, vbCrLf)
                .MyDate = Date.FromOADate(odate)

                Dim n As Integer = GetTextToCharNew(e, n1, vbCrLf)
                ' A negative count leaves both arrays Nothing. A count of n reads n + 1 lines of
                ' depth and value.
                If n < 0 Then
                    .MyVAL = Nothing : .MyZ = Nothing
                Else
                    ReDim .MyVAL(n)
                    ReDim .MyZ(n)
                    For i As Integer = 0 To n
                        .MyZ(i) = GetTextToCharNew(e, n1, DIVchar)
                        .MyVAL(i) = GetTextToCharNew(e, n1, vbCrLf)
                    Next
                End If

                ' The draw settings come last, matching their position at the end of ToString.
                DataSerriesSettingsFromString(e, .MyDrawSettings, DIVchar, n1)

            End With
        End Sub
    End Class
End Module
