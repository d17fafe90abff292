Partial Module MODwater

#Region "Finite Difference Flow Calculations"

    ''' <summary>
    ''' Fills the stencil of node (iX, jY). MyCase 0 to 8 picks which of the neighbours at i+1, j-1,
    ''' i-1 and j+1 take part and how their terms are scaled. Each case collects every neighbour's
    ''' distance L and its kx and ky, forms one term per neighbour, and divides every term by their
    ''' sum FT_sum. The stored Fr therefore add up to 1, except when FT_sum is 0 or infinite, which
    ''' gives NaN.
    ''' </summary>
    Public Sub Set_StandardGWTboundary(ByRef Pw(,) As GroundWaterPoint, ByVal iX As Integer, ByVal jY As Integer, ByVal MyCase As Integer)
        '0     1      2       3       4        5       6     7       8 
        'case1  case2 / case3 case4/ case5/    Case6  /case7  case8 /
        'CONTROL NODE Pw(i,j)
        '   NodesAround with resp. Thiessen Extensions  
        '   normal case:  I=(i+1,i,i-1,u) ,J=(j,j-1,j,j+1)
        '-----------------------------------------------------------------------------
        Dim bNodes As Integer
        Dim i As Integer
        Dim DX(), DY(), L(), kx(), ky(), Fr() As Double
        Dim FT_sum As Double

        'Evaluate Finite Difference Stencil Information:
        Select Case MyCase
            ' Full four-neighbour stencil. Unlike the other cases, each term multiplies a
            ' neighbour's k by the distance to the opposite neighbour (kx(0) with L(2), ky(1) with
            ' L(3)) instead of dividing by its own distance. Along one axis this gives the same
            ' ratio as k/L. Example: all L = 2 and all kx, ky = 1 give FT_sum = 8 and every Fr =
            ' 0.25.
            Case 0
                'Case 1  Control point is in the center of  4 phases node
                bNodes = 3



                ' Sizes the node's arrays to bNodes + 1 entries and keeps earlier values, but
                ' every entry up to bNodes is overwritten below. Entries beyond bNodes are dropped
                ' when a node is reset to a smaller case.
                ReDim Preserve Pw(iX, jY).Fr(bNodes)
                ReDim Preserve Pw(iX, jY).I(bNodes)
                ReDim Preserve Pw(iX, jY).J(bNodes)
                ReDim DX(bNodes)
                ReDim DY(bNodes)
                ReDim L(bNodes)
                ReDim kx(bNodes)
                ReDim ky(bNodes)
                ReDim Fr(bNodes)

                ' n holds the highest neighbour index, not the count; the iteration loops 0 To n
                ' over I, J and Fr.
                Pw(iX, jY).n = bNodes

                'Set coefficients for flownet boundary:
                Pw(iX, jY).I(0) = iX + 1
                ' In this case slot 0 is column iX + 1, slot 1 is row jY - 1, slot 2 is column iX
                ' - 1 and slot 3 is row jY + 1. No index is checked, so the caller may only choose
                ' a case whose neighbours lie inside Pw; otherwise the loop below throws
                ' IndexOutOfRangeException.
                Pw(iX, jY).J(0) = jY

                Pw(iX, jY).I(1) = iX
                Pw(iX, jY).J(1) = jY - 1

                Pw(iX, jY).I(2) = iX - 1
                Pw(iX, jY).J(2) = jY

                Pw(iX, jY).I(3) = iX
                Pw(iX, jY).J(3) = jY + 1

                ' L is the Euclidean distance between the two nodes. kx and ky are read from the
                ' neighbour, not from the control node, so a neighbour with kx 0 adds nothing
                ' through an x term. In the k/L cases, a neighbour at distance 0 divides by zero.
                For i = 0 To bNodes
                    DX(i) = Math.Abs(Pw(iX, jY).X - Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).X)
                    DY(i) = Math.Abs(Pw(iX, jY).Y - Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).Y)
                    L(i) = Math.Sqrt((Math.Pow(DX(i), 2)) + (Math.Pow(DY(i), 2)))
                    kx(i) = Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).kx
                    ky(i) = Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).ky
                Next i
                'Calculate Coefficients:
                FT_sum = (L(2) * kx(0)) + (L(0) * kx(2)) + (ky(1) * L(3)) + (ky(3) * L(1))
                ' All terms share one divisor, so H becomes a weighted mean of the neighbour
                ' heads.
                Fr(0) = (kx(0) * L(2)) / FT_sum
                Fr(1) = (ky(1) * L(3)) / FT_sum
                Fr(2) = (kx(2) * L(0)) / FT_sum
                Fr(3) = (ky(3) * L(1)) / FT_sum
            ' Neighbours are right, row jY - 1 and left. Row jY + 1 takes no part, so the row jY -
            ' 1 term is doubled, which weighs it as if it were mirrored onto the absent side.
            Case 1
                'Case 2  Control point is in the right bottom corner of  4 phases node
                bNodes = 2

                ReDim Preserve Pw(iX, jY).Fr(bNodes)
                ReDim Preserve Pw(iX, jY).I(bNodes)
                ReDim Preserve Pw(iX, jY).J(bNodes)
                ReDim kx(bNodes)
                ReDim ky(bNodes)
                ReDim Fr(bNodes)
                ReDim L(bNodes)
                ReDim DX(bNodes)
                ReDim DY(bNodes)

                Pw(iX, jY).n = bNodes

                'Set coefficients for flownet boundary:
                Pw(iX, jY).I(0) = iX + 1
                Pw(iX, jY).J(0) = jY

                Pw(iX, jY).I(1) = iX
                Pw(iX, jY).J(1) = jY - 1

                Pw(iX, jY).I(2) = iX - 1
                Pw(iX, jY).J(2) = jY

                For i = 0 To bNodes
                    DX(i) = Math.Abs(Pw(iX, jY).X - Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).X)
                    DY(i) = Math.Abs(Pw(iX, jY).Y - Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).Y)
                    L(i) = Math.Sqrt((Math.Pow(DX(i), 2)) + (Math.Pow(DY(i), 2)))
                    kx(i) = Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).kx
                    ky(i) = Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).ky
                Next i

                ' Example: all k = 1 and all L = 1 give FT_sum = 4, Fr(0) = Fr(2) = 0.25 and Fr(1)
                ' = 0.5.
                FT_sum = ((kx(0) / L(0)) + (kx(2) / L(2))) + ((2 * ky(1)) / L(1))
                Fr(0) = ((kx(0) / L(0)) / FT_sum)
                Fr(1) = ((2 * ky(1)) / L(1)) / FT_sum
                Fr(2) = (kx(2) / L(2)) / FT_sum
            ' Neighbours are right, row jY - 1 and row jY + 1. Column iX - 1 takes no part, so the
            ' right neighbour's x term is doubled in its place.
            Case 2
                'Case 3  Control point is in the right  boundary line
                bNodes = 2

                ReDim Preserve Pw(iX, jY).Fr(bNodes)
                ReDim Preserve Pw(iX, jY).I(bNodes)
                ReDim Preserve Pw(iX, jY).J(bNodes)
                ReDim kx(bNodes)
                ReDim ky(bNodes)
                ReDim Fr(bNodes)
                ReDim L(bNodes)
                ReDim DX(bNodes)
                ReDim DY(bNodes)
                Pw(iX, jY).n = bNodes

                'Set coefficients for flownet boundary:
                Pw(iX, jY).I(0) = iX + 1
                Pw(iX, jY).J(0) = jY

                Pw(iX, jY).I(1) = iX
                Pw(iX, jY).J(1) = jY - 1

                Pw(iX, jY).I(2) = iX
                Pw(iX, jY).J(2) = jY + 1

                For i = 0 To bNodes
                    DX(i) = Math.Abs(Pw(iX, jY).X - Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).X)
                    DY(i) = Math.Abs(Pw(iX, jY).Y - Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).Y)
                    L(i) = Math.Sqrt((Math.Pow(DX(i), 2)) + (Math.Pow(DY(i), 2)))
                    kx(i) = Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).kx
                    ky(i) = Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).ky

                Next i
                FT_sum = ((2 * kx(0)) / L(0)) + (ky(1) / L(1)) + (ky(2) / L(2))
                Fr(0) = ((2 * kx(0)) / L(0)) / FT_sum
                Fr(1) = (ky(1) / L(1)) / FT_sum
                Fr(2) = (ky(2) / L(2)) / FT_sum
            ' Neighbours are right, left and row jY + 1, and the row jY + 1 term is doubled. Slot
            ' 1 here is the left column, not row jY - 1 as in case 0.
            Case 3
                'Case 4 Control point is in the right top corner of  4 phases node
                bNodes = 2

                ReDim Preserve Pw(iX, jY).Fr(bNodes)
                ReDim Preserve Pw(iX, jY).I(bNodes)
                ReDim Preserve Pw(iX, jY).J(bNodes)
                ReDim kx(bNodes)
                ReDim ky(bNodes)
                ReDim Fr(bNodes)
                ReDim L(bNodes)
                ReDim DX(bNodes)
                ReDim DY(bNodes)

                Pw(iX, jY).n = bNodes

                'Set coefficients for flownet boundary:
                Pw(iX, jY).I(0) = iX + 1
                Pw(iX, jY).J(0) = jY

                Pw(iX, jY).I(1) = iX - 1
                Pw(iX, jY).J(1) = jY

                Pw(iX, jY).I(2) = iX
                Pw(iX, jY).J(2) = jY + 1

                For i = 0 To bNodes
                    DX(i) = Math.Abs(Pw(iX, jY).X - Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).X)
                    DY(i) = Math.Abs(Pw(iX, jY).Y - Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).Y)
                    L(i) = Math.Sqrt((Math.Pow(DX(i), 2)) + (Math.Pow(DY(i), 2)))
                    kx(i) = Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).kx
                    ky(i) = Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).ky
                Next i
                FT_sum = (kx(0)) / L(0) + (kx(1) / L(1)) + ((2 * ky(2)) / L(2))
                Fr(0) = ((kx(0)) / L(0) / FT_sum)
                Fr(1) = (kx(1) / L(1)) / FT_sum
                Fr(2) = ((2 * ky(2)) / L(2) / FT_sum)

            ' Neighbours are row jY - 1, left and row jY + 1, and the left x term is doubled.
            ' Slots are reordered: slot 0 is row jY - 1 and slot 1 is the left column.
            Case 4
                'Case 5 Control point is in the top boundary line
                bNodes = 2

                ReDim Preserve Pw(iX, jY).Fr(bNodes)
                ReDim Preserve Pw(iX, jY).I(bNodes)
                ReDim Preserve Pw(iX, jY).J(bNodes)
                ReDim kx(bNodes)
                ReDim ky(bNodes)
                ReDim Fr(bNodes)
                ReDim L(bNodes)
                ReDim DX(bNodes)
                ReDim DY(bNodes)

                Pw(iX, jY).n = bNodes

                'Set coefficients for flownet boundary:
                Pw(iX, jY).I(0) = iX
                Pw(iX, jY).J(0) = jY - 1

                Pw(iX, jY).I(1) = iX - 1
                Pw(iX, jY).J(1) = jY

                Pw(iX, jY).I(2) = iX
                Pw(iX, jY).J(2) = jY + 1

                For i = 0 To bNodes
                    DX(i) = Math.Abs(Pw(iX, jY).X - Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).X)
                    DY(i) = Math.Abs(Pw(iX, jY).Y - Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).Y)
                    L(i) = Math.Sqrt((Math.Pow(DX(i), 2)) + (Math.Pow(DY(i), 2)))
                    kx(i) = Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).kx
                    ky(i) = Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).ky
                Next i
                FT_sum = (ky(0) / L(0)) + ((2 * kx(1)) / L(1)) + (ky(2) / L(2))
                Fr(0) = (ky(0) / L(0)) / FT_sum
                Fr(1) = (2 * kx(1) / L(1)) / FT_sum
                Fr(2) = (ky(2) / L(2)) / FT_sum

            ' Only the right neighbour and row jY - 1, neither doubled, so each weight is a plain
            ' k/L share; equal k and L give 0.5 each.
            Case 5
                'Case 6 Control point is in the left top corner of  4 phases node
                bNodes = 1

                ReDim Preserve Pw(iX, jY).Fr(bNodes)
                ReDim Preserve Pw(iX, jY).I(bNodes)
                ReDim Preserve Pw(iX, jY).J(bNodes)
                ReDim kx(bNodes)
                ReDim ky(bNodes)
                ReDim Fr(bNodes)
                ReDim L(bNodes)
                ReDim DX(bNodes)
                ReDim DY(bNodes)

                Pw(iX, jY).n = bNodes

                'Set coefficients for flownet boundary:
                Pw(iX, jY).I(0) = iX + 1
                Pw(iX, jY).J(0) = jY

                Pw(iX, jY).I(1) = iX
                Pw(iX, jY).J(1) = jY - 1

                For i = 0 To bNodes
                    DX(i) = Math.Abs(Pw(iX, jY).X - Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).X)
                    DY(i) = Math.Abs(Pw(iX, jY).Y - Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).Y)
                    L(i) = Math.Sqrt((Math.Pow(DX(i), 2)) + (Math.Pow(DY(i), 2)))
                    kx(i) = Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).kx
                    ky(i) = Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).ky
                Next i

                FT_sum = ((kx(0) / L(0)) + (ky(1) / L(1)))
                Fr(0) = (kx(0) / L(0)) / FT_sum
                Fr(1) = (ky(1) / L(1)) / FT_sum

            ' Only row jY - 1 and the left column. Slot 0 uses ky and slot 1 uses kx, matching
            ' their directions.
            Case 6
                'Case 7 Control point is in the left  boundary line
                bNodes = 1

                ReDim Preserve Pw(iX, jY).Fr(bNodes)
                ReDim Preserve Pw(iX, jY).I(bNodes)
                ReDim Preserve Pw(iX, jY).J(bNodes)
                ReDim kx(bNodes)
                ReDim ky(bNodes)
                ReDim Fr(bNodes)
                ReDim L(bNodes)
                ReDim DX(bNodes)
                ReDim DY(bNodes)

                Pw(iX, jY).n = bNodes

                Pw(iX, jY).I(0) = iX
                Pw(iX, jY).J(0) = jY - 1

                Pw(iX, jY).I(1) = iX - 1
                Pw(iX, jY).J(1) = jY

                For i = 0 To bNodes
                    DX(i) = Math.Abs(Pw(iX, jY).X - Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).X)
                    DY(i) = Math.Abs(Pw(iX, jY).Y - Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).Y)
                    L(i) = Math.Sqrt((Math.Pow(DX(i), 2)) + (Math.Pow(DY(i), 2)))
                    kx(i) = Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).kx
                    ky(i) = Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).ky
                Next i

                FT_sum = ((ky(0) / L(0)) + (kx(1) / L(1)))
                Fr(0) = (ky(0) / L(0)) / FT_sum
                Fr(1) = (kx(1) / L(1)) / FT_sum
            ' All four neighbours, but the terms for the right neighbour and row jY - 1 are
            ' halved. Example: all k = 1 and L = 1 give FT_sum = 3, Fr(0) = Fr(1) = 1/6 and Fr(2)
            ' = Fr(3) = 1/3.
            Case 7
                'Case 8 Control point is in the left bottom corner of  4 phases node
                bNodes = 3

                ReDim Preserve Pw(iX, jY).Fr(bNodes)
                ReDim Preserve Pw(iX, jY).I(bNodes)
                ReDim Preserve Pw(iX, jY).J(bNodes)
                ReDim kx(bNodes)
                ReDim ky(bNodes)
                ReDim Fr(bNodes)
                ReDim L(bNodes)
                ReDim DX(bNodes)
                ReDim DY(bNodes)


                Pw(iX, jY).n = bNodes

                Pw(iX, jY).I(0) = iX + 1
                Pw(iX, jY).J(0) = jY

                Pw(iX, jY).I(1) = iX
                Pw(iX, jY).J(1) = jY - 1

                Pw(iX, jY).I(2) = iX - 1
                Pw(iX, jY).J(2) = jY

                Pw(iX, jY).I(3) = iX
                Pw(iX, jY).J(3) = jY + 1

                For i = 0 To bNodes
                    DX(i) = Math.Abs(Pw(iX, jY).X - Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).X)
                    DY(i) = Math.Abs(Pw(iX, jY).Y - Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).Y)
                    L(i) = Math.Sqrt((Math.Pow(DX(i), 2)) + (Math.Pow(DY(i), 2)))
                    kx(i) = Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).kx
                    ky(i) = Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).ky
                Next i
                FT_sum = ((0.5 * kx(0)) / L(0)) + ((0.5 * ky(1)) / L(1)) + (kx(2) / L(2)) + (ky(3) / L(3))
                Fr(0) = ((0.5 * kx(0)) / L(0)) / FT_sum
                Fr(1) = ((0.5 * ky(1)) / L(1)) / FT_sum
                Fr(2) = (kx(2) / L(2)) / FT_sum
                Fr(3) = (ky(3) / L(3)) / FT_sum
            ' Like case 7, but the halved terms are row jY - 1 and the left column. The same
            ' example gives Fr(1) = Fr(2) = 1/6 and Fr(0) = Fr(3) = 1/3.
            Case 8
                'Case 9  Control point is in the center of  4 phases node
                bNodes = 3

                ReDim Preserve Pw(iX, jY).Fr(bNodes)
                ReDim Preserve Pw(iX, jY).I(bNodes)
                ReDim Preserve Pw(iX, jY).J(bNodes)
                ReDim kx(bNodes)
                ReDim ky(bNodes)
                ReDim Fr(bNodes)
                ReDim L(bNodes)
                ReDim DX(bNodes)
                ReDim DY(bNodes)


                Pw(iX, jY).n = bNodes

                Pw(iX, jY).I(0) = iX + 1
                Pw(iX, jY).J(0) = jY

                Pw(iX, jY).I(1) = iX
                Pw(iX, jY).J(1) = jY - 1

                Pw(iX, jY).I(2) = iX - 1
                Pw(iX, jY).J(2) = jY

                Pw(iX, jY).I(3) = iX
                Pw(iX, jY).J(3) = jY + 1

                For i = 0 To bNodes
                    DX(i) = Math.Abs(Pw(iX, jY).X - Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).X)
                    DY(i) = Math.Abs(Pw(iX, jY).Y - Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).Y)
                    L(i) = Math.Sqrt((Math.Pow(DX(i), 2)) + (Math.Pow(DY(i), 2)))
                    kx(i) = Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).kx
                    ky(i) = Pw(Pw(iX, jY).I(i), Pw(iX, jY).J(i)).ky
                Next i
                FT_sum = ((kx(0)) / L(0)) + ((0.5 * ky(1)) / L(1)) + ((0.5 * kx(2)) / L(2)) + (ky(3) / L(3))
                Fr(0) = ((kx(0)) / L(0)) / FT_sum
                Fr(1) = ((0.5 * ky(1)) / L(1)) / FT_sum
                Fr(2) = ((0.5 * kx(2)) / L(2)) / FT_sum
                Fr(3) = (ky(3) / L(3)) / FT_sum

        End Select
        'Set final Flow coefficients:
        'Copy the final coeff!!
        For i = 0 To bNodes
            ' A MyCase outside 0 to 8 matches no branch, so bNodes stays 0 and the local Fr is
            ' never allocated; this copy then fails with NullReferenceException.
            Pw(iX, jY).Fr(i) = Fr(i)
        Next i

    End Sub

    ''' <summary>
    ''' Runs Jacobi-style sweeps. Each sweep computes a new H for every active node without a
    ''' defined head from its neighbours' Ho and Fr. H is copied into Ho only after the whole sweep,
    ''' so the order in which nodes are visited does not change the result. Ny_A(i) is the first row
    ''' used in column i and needs an entry for every column.
    ''' </summary>
    Public Sub Perform_FiniteDifferenceFlowIterations(ByRef Pw(,) As GroundWaterPoint, ByVal nIter As Integer, ByRef Ny_A() As Integer)

        Dim n, i, j, iter As Integer
        Dim Hn, H_1, Fr_sum As Double

        ' Upper bounds, not sizes: columns run 0 To nX and rows run 0 To Ny.
        Dim nX As Integer = Pw.GetUpperBound(0)
        Dim Ny As Integer = Pw.GetUpperBound(1)


        ' 0 To nIter performs nIter + 1 sweeps, so nIter = 0 still does one.
        For iter = 0 To nIter
            'one iteration
            For i = 0 To nX

                ' On the first and last columns, a defined head on row Ny - 1 marks row Ny as
                ' defined as well. That bottom node then keeps its current H and is no longer
                ' iterated, and nothing here clears the flag. Ny must be at least 1.
                If (i = nX) Or (i = 0) Then
                    If Pw(i, Ny - 1).DefinedHead = True Then
                        Pw(i, Ny).DefinedHead = True
                    End If
                End If

                ' Rows before Ny_A(i) are skipped here and in the copy loop, so their H and Ho
                ' stay untouched.
                For j = Ny_A(i) To Ny
                    If Pw(i, j).IsActive = True Then

                        If Pw(i, j).DefinedHead = True Then
                            'is cte..don't iterate
                        Else
                            ' Example: neighbour Ho of 10, 12, 10 and 8 with Fr of 0.25 each give
                            ' Hn = 10.
                            Hn = 0
                            Fr_sum = 0
                            For n = 0 To Pw(i, j).n
                                H_1 = Pw(Pw(i, j).I(n), Pw(i, j).J(n)).Ho
                                Hn = Hn + (Pw(Pw(i, j).I(n), Pw(i, j).J(n)).Ho * Pw(i, j).Fr(n))
                                Fr_sum = Fr_sum + Pw(i, j).Fr(n)
                            Next n
                            If Double.IsNaN(Hn) Then
                                Fr_sum = Fr_sum
                            End If
                            ' Written to H, not Ho, so nodes later in this sweep still read the
                            ' previous sweep's heads.
                            Pw(i, j).H = Hn
                        End If

                    End If
                Next j
            Next i

            'Match up values between internal FALSE boundary elements:
            For i = 0 To nX
                For j = Ny_A(i) To Ny
                    ' Also runs for inactive and defined-head nodes. Neighbours therefore read a
                    ' defined node's Ho in the first sweep and its H in every later sweep.
                    Pw(i, j).Ho = Pw(i, j).H  'Load iterated variable into old variable for next iteration
                Next j
            Next i
        Next iter

    End Sub

    ''' <summary>
    ''' Sets u = (H - Y) * GWT.g / nc for every active node and 0 for every inactive one. u comes
    ''' out negative wherever H lies below the node's Y; nothing clips it. H must already come from
    ''' the iterations, and U_FlowNetXYZ reads the u stored here.
    ''' </summary>
    Public Sub PlaceU_FiniteDifferenceFlow(ByRef Pw(,) As GroundWaterPoint, ByRef GWT As GroundWater, ByRef MyU As Integer, ByRef MyI As ProjectInformation)
        'Function dependencies:  Filemanagement Flow Calculation and Projectmanagement
        ''this function is called during  Flow Calculation Rotine (Module_Flow)
        ''Called from:  Perform_FlowCalculation()
        ''Dependent on:  
        'PlaceU_FlowNet()
        'Function description:  The function applies to El=Pi
        'Check project unit
        'kx and ky unit=e-05
        'Pe and H unit=e-06
        Dim i, j, Nx, Ny As Integer
        Dim nc As Double = 1000 'project control value
        ' nc stays 1000 for MyU of 1 or any value below 1. For 2 and above it is the reciprocal of
        ' MyI.ConvG.
        Select Case MyU
            Case 1
                nc = 1000
            Case Is >= 2
                nc = 1.0 / MyI.ConvG     'convert: [m/s]->[m/year: 1], [m/d: 2]
        End Select
        Nx = Pw.GetUpperBound(0)
        Ny = Pw.GetUpperBound(1)
        For i = 0 To Nx
            For j = 0 To Ny
                If Pw(i, j).IsActive = True Then
                    ' Example: H = 12, Y = 10, g = 10 and nc = 1000 give u = 0.02.
                    Pw(i, j).u = ((Pw(i, j).H - Pw(i, j).Y) * GWT.g) / nc
                Else
                    Pw(i, j).u = 0
                End If
            Next

        Next

    End Sub

    ''' <summary>
    ''' Returns u at (Xi, Yi) for section MyN from the node u values. Row 0 is taken as the top line
    ''' and row Ny as the bottom, with Y falling as j grows. Inside the grid, u is read along two
    ''' row lines and then between them; left of column 0 or right of column Nx, only that edge
    ''' column is used. Above the grid but below the water level, and below the grid, it falls back
    ''' to (level - Yi) * g / nc. Any unmatched point returns 0.
    ''' </summary>
    Public Function U_FlowNetXYZ(ByVal MyN As Integer, ByRef Pw(,) As GroundWaterPoint, ByRef MyW As Wall, ByRef GWT As GroundWater, ByRef Xi As Double, ByRef Yi As Double _
                                 , ByRef MyU As Integer, ByRef MyI As ProjectInformation) As Double
        'Function dependencies: Filemanagement; Growth; Flow Calculation and Projectmanagement
        ''This function is called during  Perform_FiniteDifferenceFlow() Initialization Rotine
        ''Called from: Perform_FiniteDifferenceFlow()
        ''Dependent on:  Find_VALinBetweenX()
        'Function description: Provide exact position information [X,Y,Z] for PiezoElement (quick search U_FLOW) 
        'Check project unit
        'kx and ky unit=e-05
        'Pe and H unit=e-06
        Dim Nx, Ny, i, j, Tacq As Integer
        Dim u1, u2, Ha, Hb, Pa, Pb, Top, WT, nc As Double
        U_FlowNetXYZ = 0
        nc = 1000
        'project control value
        Select Case MyU
            Case 1
                nc = 1000
            Case Is >= 2
                nc = 1.0 / MyI.ConvG     'convert: [m/s]->[m/year: 1], [m/d: 2]
        End Select
        ' The level WT comes from Z when Xi is at or left of MyW.X, and from Zexc otherwise.
        If Xi <= MyW.X Then
            WT = GWT.Z(MyN)
        Else
            WT = GWT.Zexc(MyN)

        End If
        ' A custom surface, when enabled for MyN, replaces either level with its height at Xi.
        If GWT.UseCustomSurface(MyN) Then
            WT = GWT.CustomSurface(MyN).Y_Surface(Xi)
        End If
        Nx = Pw.GetUpperBound(0)
        Ny = Pw.GetUpperBound(1)
        ' The bounds are strict, so an Xi exactly on the first or last column's row-0 X goes to
        ' the edge branches below.
        If (Xi > Pw(0, 0).X) And (Xi < Pw(Nx, 0).X) Then
            For i = 0 To Nx - 1
                ' The column pair is found from row-0 X values only. An Xi on a shared X can match
                ' two pairs, and only the in-grid and below-grid branches stop the search.
                If (Xi >= Pw(i, 0).X) And (Xi <= Pw(i + 1, 0).X) Then
                    'kolom
                    Pa = Find_VALinBetweenX(Xi, Pw(i, 0).X, Pw(i, 0).Y, Pw(i + 1, 0).X, Pw(i + 1, 0).Y)
                    ' Pa is what Find_VALinBetweenX returns for Xi from the row-0 nodes of columns
                    ' i and i + 1, and it acts as the top. The bottom test uses column i's row-Ny
                    ' Y alone, not a value taken at Xi.
                    If (Yi <= Pa) And (Yi >= Pw(i, Ny).Y) Then
                        For j = 0 To Ny - 1
                            Ha = Find_VALinBetweenX(Xi, Pw(i, j).X, Pw(i, j).Y, Pw(i + 1, j).X, Pw(i + 1, j).Y)
                            Hb = Find_VALinBetweenX(Xi, Pw(i, j + 1).X, Pw(i, j + 1).Y, Pw(i + 1, j + 1).X, Pw(i + 1, j + 1).Y)
                            ' Ha and Hb are rows j and j + 1 evaluated at Xi the same way; the
                            ' first band with Yi between them is used.
                            If (Yi <= Ha) And (Yi >= Hb) Then
                                u1 = Find_VALinBetweenX(Xi, Pw(i, j).X, Pw(i, j).u, Pw(i + 1, j).X, Pw(i + 1, j).u)
                                u2 = Find_VALinBetweenX(Xi, Pw(i, j + 1).X, Pw(i, j + 1).u, Pw(i + 1, j + 1).X, Pw(i + 1, j + 1).u)
                                'Find th U flow
                                If Yi > WT Then

                                Else
                                    ' u1 and u2 are the row values at Xi, and the result is taken
                                    ' between them by Yi. Points above WT keep 0, and an exception
                                    ' in this call also gives 0.
                                    Try
                                        U_FlowNetXYZ = Find_VALinBetweenX(Yi, Ha, u1, Hb, u2)
                                    Catch ex As Exception
                                        U_FlowNetXYZ = 0 'Let u be null
                                    End Try
                                End If


                                ' Leaves as soon as a band matches. If none matches, the result
                                ' stays 0 and the column search goes on.
                                Exit Function
                            End If

                        Next
                    Else
                        ' Above the top line, only a point below WT gets hydrostatic u. There is
                        ' no Exit For, so a later column pair may compute it again.
                        If Yi > Pa Then
                            'above
                            If Yi < WT Then
                                'Below WT
                                U_FlowNetXYZ = ((WT - Yi) * GWT.g) / nc 'Piezoelement part only
                            End If
                        ElseIf Yi < Pw(i, Ny).Y Then
                            'below
                            Pa = Find_VALinBetweenX(Xi, Pw(i, Ny).X, Pw(i, Ny).H, Pw(i + 1, Ny).X, Pw(i + 1, Ny).H)
                            ' Below the grid, the bottom row's H at Xi serves as the level.
                            ' Example: H = 2, Yi = 0, g = 10 and nc = 1000 give 0.02.
                            U_FlowNetXYZ = ((Pa - Yi) * GWT.g) / nc 'Piezoelement part only
                            Exit For
                        End If

                    End If
                End If
            Next i
        ElseIf Xi <= Pw(0, 0).X Then
            'Check the regions around at first column
            If (Yi <= Pw(0, 0).Y) And (Yi >= Pw(0, Ny).Y) Then
                'evaluate the U flow
                For j = 0 To Ny - 1
                    ' Left of the grid, only column 0 is used. A Yi equal to a node's Y falls in
                    ' the band below that node, so a Yi equal to the bottom node's Y matches no
                    ' band and returns 0.
                    If (Yi <= Pw(0, j).Y) And (Yi > Pw(0, j + 1).Y) Then
                        ' Both bracketing nodes must be active; otherwise u is 0 instead of mixing
                        ' in an inactive node's value.
                        If (Pw(0, j).IsActive) And (Pw(0, j + 1).IsActive) Then
                            U_FlowNetXYZ = Find_VALinBetweenX(Yi, Pw(0, j).Y, Pw(0, j).u, Pw(0, j + 1).Y, Pw(0, j + 1).u)
                        Else

                            U_FlowNetXYZ = 0
                        End If

                        Exit For
                    End If


                Next

            Else
                ' Above column 0's top node, u is hydrostatic below WT and 0 at or above it.
                If Yi > Pw(0, 0).Y Then
                    'Above case
                    If Yi < WT Then
                        U_FlowNetXYZ = ((WT - Yi) * GWT.g) / nc 'Piezoelement part only
                    Else
                        U_FlowNetXYZ = 0
                    End If
                ElseIf Yi < Pw(0, Ny).Y Then
                    'below Last condition
                    Pa = Pw(0, Ny).H
                    ' Below column 0, the level is the bottom node's own H, taken directly because
                    ' this branch reads only column 0.
                    U_FlowNetXYZ = ((Pa - Yi) * GWT.g) / nc 'Piezoelement part only
                Else
                End If
            End If
        ElseIf Xi >= Pw(Nx, 0).X Then
            'Check the regions around at Last column
            If (Yi <= Pw(Nx, 0).Y) And (Yi >= Pw(Nx, Ny).Y) Then
                'evaluate the U flow
                For j = 0 To Ny - 1
                    ' Mirrors the column-0 branch on column Nx, with the same band and activity
                    ' rules.
                    If (Yi <= Pw(Nx, j).Y) And (Yi > Pw(Nx, j + 1).Y) Then
                        If (Pw(Nx, j).IsActive) And (Pw(Nx, j + 1).IsActive) Then
                            U_FlowNetXYZ = Find_VALinBetweenX(Yi, Pw(Nx, j).Y, Pw(Nx, j).u, Pw(Nx, j + 1).Y, Pw(Nx, j + 1).u)
                        Else

                            U_FlowNetXYZ = 0
                        End If

                        Exit For
                    End If

                Next
            Else
                If Yi > Pw(Nx, 0).Y Then
                    'Above case
                    If Yi < WT Then
                        U_FlowNetXYZ = ((WT - Yi) * GWT.g) / nc 'Piezoelement part only
                    Else
                        U_FlowNetXYZ = 0
                    End If
                ElseIf Yi < Pw(Nx, Ny).Y Then
                    'below Last condition
                    Pa = Pw(Nx, Ny).H
                    ' The same bottom fallback, using the H of column Nx's bottom node.
                    U_FlowNetXYZ = ((Pa - Yi) * GWT.g) / nc 'Piezoelement part only

                Else
                End If
            End If
        End If

    End Function

#End Region

End Module
