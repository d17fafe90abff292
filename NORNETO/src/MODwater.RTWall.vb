Partial Module MODwater

    ''' <summary>
    ''' Flow stencil of node (iX, jY) next to a retaining (RT) wall. MyCase is the node's position on
    ''' the wall outline (MOD_RT_WALL.Detect_RT_Wall_POS: 1 top edge, 2 top-right corner, 3 right
    ''' limit, 4 bottom-right, 5 bottom, 6 bottom-left, 7 left limit, 8 top-left, 12 level heel
    ''' edge). Positions 0..8 use the stencil of the same number (Set_StandardGWTboundary), as the
    ''' sheet-wall flow nets do; the level heel edge (12) is a top edge (1). Neighbours that lie
    ''' inside the wall body carry no flow: their weight is dropped and the others are rescaled to
    ''' a sum of 1.
    ''' </summary>
    Public Sub Set_StandardGWTboundary_RT_Wall(ByRef R As MOD_RT_WALL.RT_Wall, ByRef Pw(,) As GroundWaterPoint, ByVal iX As Integer, ByVal jY As Integer, ByVal MyCase As Integer)
        Dim k As Integer
        Dim Fsum As Double
        Dim Drop() As Boolean
        Dim StdCase As Integer = MyCase
        If MyCase = 12 Then StdCase = 1
        If StdCase < 0 Or StdCase > 8 Then StdCase = 0

        Set_StandardGWTboundary(Pw, iX, jY, StdCase)

        ReDim Drop(Pw(iX, jY).n)
        Fsum = 0
        For k = 0 To Pw(iX, jY).n
            With Pw(Pw(iX, jY).I(k), Pw(iX, jY).J(k))
                Drop(k) = (MOD_RT_WALL.Detect_RT_Wall_POS(R, .X, .Y) = 0)
            End With
            If Not Drop(k) Then Fsum += Pw(iX, jY).Fr(k)
        Next
        ' All neighbours inside the wall (or no weight left): keep the standard stencil.
        If Fsum <= 0 Then Exit Sub
        For k = 0 To Pw(iX, jY).n
            If Drop(k) Then
                Pw(iX, jY).Fr(k) = 0
            Else
                Pw(iX, jY).Fr(k) = Pw(iX, jY).Fr(k) / Fsum
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fits the flow-net grid Pw to the RT wall outline (R.x, R.y): a grid column is inserted at
    ''' every outline X and a grid row at every outline elevation that falls inside the grid and
    ''' has no grid line yet (Insert_Column_InGWParray, Insert_Row_InGWParray). Every node is then
    ''' classified: nodes inside the wall body are switched off, nodes on the outline are active
    ''' closed-flow nodes with their position in OnWallIndex, the others are active (-1). Ny_A
    ''' follows the new column count; nxW1 / nxW2 return the last column left of the wall and the
    ''' first column right of it, nyW the row at the wall bottom.
    ''' </summary>
    Public Sub Insert_RT_Wall_InFlowNet(ByVal MyN As Integer, ByRef R As MOD_RT_WALL.RT_Wall, ByRef MyW As Wall, ByRef MyST As Stage,
                                        ByRef Pw(,) As GroundWaterPoint, ByRef GWT As GroundWater, ByRef GRF As GraphSetting,
                                        ByRef Ny_A() As Integer, ByRef nxW1 As Integer, ByRef nxW2 As Integer, ByRef nyW As Integer)
        Const TOL As Double = 0.000001
        Dim I, J, k, nx, ny, Iins, Jins, pos As Integer
        Dim Found As Boolean
        Dim xR, yR As Double
        Dim xMinR, xMaxR As Double

        ' 1) columns at the outline abscissas
        For k = 0 To R.x.GetUpperBound(0)
            xR = R.x(k)
            nx = Pw.GetUpperBound(0)
            If xR <= Pw(0, 0).X + TOL Or xR >= Pw(nx, 0).X - TOL Then Continue For
            Found = False
            Iins = -1
            For I = 0 To nx
                If Math.Abs(Pw(I, 0).X - xR) <= TOL Then Found = True : Exit For
                If Pw(I, 0).X > xR Then Iins = I : Exit For
            Next
            If Not Found And Iins >= 1 Then Insert_Column_InGWParray(Pw, Iins, xR)
        Next

        ' 2) rows at the outline elevations, in the column of the outline point
        For k = 0 To R.y.GetUpperBound(0)
            xR = R.x(k) : yR = R.y(k)
            nx = Pw.GetUpperBound(0) : ny = Pw.GetUpperBound(1)
            Iins = -1
            For I = 0 To nx
                If Math.Abs(Pw(I, 0).X - xR) <= TOL Then Iins = I : Exit For
            Next
            If Iins < 0 Then Continue For
            If yR >= Pw(Iins, 0).Y - TOL Or yR <= Pw(Iins, ny).Y + TOL Then Continue For
            Found = False
            Jins = -1
            For J = 0 To ny
                If Math.Abs(Pw(Iins, J).Y - yR) <= TOL Then Found = True : Exit For
                If Pw(Iins, J).Y < yR Then Jins = J : Exit For
            Next
            If Not Found And Jins >= 1 Then Insert_Row_InGWParray(Pw, Jins, Iins, yR)
        Next

        ' 3) node classification
        nx = Pw.GetUpperBound(0) : ny = Pw.GetUpperBound(1)
        For I = 0 To nx
            For J = 0 To ny
                pos = MOD_RT_WALL.Detect_RT_Wall_POS(R, Pw(I, J).X, Pw(I, J).Y)
                Pw(I, J).OnWallIndex = pos
                Select Case pos
                    Case -1
                        Pw(I, J).IsActive = True
                        Pw(I, J).ClosedFlow = False
                    Case 0
                        Pw(I, J).IsActive = False
                        Pw(I, J).ClosedFlow = False
                    Case Else
                        Pw(I, J).IsActive = True
                        Pw(I, J).ClosedFlow = True
                End Select
            Next
        Next
        ReDim Preserve Ny_A(nx)

        ' 4) grid lines bounding the wall
        xMinR = R.x(0) : xMaxR = R.x(0)
        For k = 1 To R.x.GetUpperBound(0)
            xMinR = Math.Min(xMinR, R.x(k))
            xMaxR = Math.Max(xMaxR, R.x(k))
        Next
        nxW1 = 0 : nxW2 = nx
        For I = 0 To nx
            If Pw(I, 0).X < xMinR - TOL Then nxW1 = I
        Next
        For I = nx To 0 Step -1
            If Pw(I, 0).X > xMaxR + TOL Then nxW2 = I
        Next
        yR = MyW.Top - MyW.L
        nyW = 0
        For J = 0 To ny
            If Math.Abs(Pw(nxW1, J).Y - yR) < Math.Abs(Pw(nxW1, nyW).Y - yR) Then nyW = J
        Next
    End Sub

End Module
