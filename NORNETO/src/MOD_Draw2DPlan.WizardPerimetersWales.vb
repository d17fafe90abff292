' Lays out closed perimeters for a 3D model, either a rotated rectangle or evenly spaced points on
' a circle. It writes vertex coordinates into the shared node arrays NN (plain nodes) and NV
' (variable nodes). It records each vertex's node index, variable flag and offset in a
' Perimeter3D. Both perimeter routines either append a fresh set of nodes, or move the nodes the
' perimeter already references and append only the extra vertices it now needs. The wale routines
' turn a wall perimeter's segments into appended wale segments, and compute evenly spaced offset
' distances along one wale segment's plan length.
Partial Module MOD_Draw2DPlan
    ''' <summary>
    ''' Places the four corners of a DX by DY rectangle at height Z into PER, turned by THETA
    ''' degrees with (X, Y) passed as the pivot. Corners run (X,Y), (X,Y+DY), (X+DX,Y+DY), (X+DX,Y);
    ''' for example X=0, Y=0, DX=2, DY=1 gives (0,0), (0,1), (2,1), (2,0) before rotation.
    ''' </summary>
    Public Sub Gen3D_WizardRectPerimeter( _
            ByRef PER As Perimeter3D, _
            ByRef NN() As NODE, _
            ByRef NV() As NODE_VAR, _
            ByRef X As Double, _
            ByRef Y As Double, _
            ByRef Z As Double, _
            ByRef DX As Double, _
            ByRef DY As Double, _
            ByRef THETA As Double, _
            ByVal GenNewNodesB As Boolean)

        Dim I As Integer, J As Integer, N As Integer
        Dim Xn(3) As Double, Yn(3) As Double, Zn(3) As Double

        Xn(0) = X
        Xn(1) = X
        Xn(2) = X + DX
        Xn(3) = Xn(2)

        Yn(0) = Y
        Yn(1) = Y + DY
        Yn(2) = Yn(1)
        Yn(3) = Yn(0)

        For I = 0 To 3
            Zn(I) = Z
        Next I

        ' THETA is taken in degrees and converted, so 90 becomes about 1.5708; the rotation call
        ' is skipped when the angle is zero.
        Dim THETArd As Double = THETA * Math.PI / 180.0

        If THETArd <> 0 Then
            Rotate_CoordinatesMult(Xn, Yn, X, Y, THETArd)
        End If

        'now figure out if we are adding only new nodes (movement of full perimeter) or if we are making a perimeter of a different number of vertices

        Dim NofSideOld As Integer

        ' An unallocated N1 makes GetUpperBound throw, which is read as no old vertices (-1).
        ' Otherwise the value is the old vertex count minus one, and it must be read before the
        ' arrays are resized to four.
        Try
            NofSideOld = PER.N1.GetUpperBound(0)
        Catch ex As Exception
            NofSideOld = -1
        End Try

        ' Preserve keeps the old indices and flags for vertices 0 to 3, which the reuse loop below
        ' reads. Entries past the fourth are dropped from PER, although their nodes remain in NN.
        ReDim Preserve PER.N1(0 To 3)
        ReDim Preserve PER.IsVar(0 To 3)
        ReDim Preserve PER.OFF(0 To 3)

        PER.IsOpen = False

        Dim NN_max As Integer

        Try
            NN_max = NN.GetUpperBound(0)
        Catch ex As Exception
            NN_max = -1
        End Try

        Dim NV_max As Integer

        Try
            NV_max = NV.GetUpperBound(0)
        Catch ex As Exception
            NV_max = -1 - 10
        End Try

        ' Fresh path: four nodes are appended after the current last node, so with NN_max = 9 they
        ' take indices 10 to 13 and names NN10 to NN13. PER then points at them as plain nodes
        ' with zero offset. This path is taken when the caller asks for it or when PER had no
        ' vertices.
        If GenNewNodesB Or NofSideOld < 0 Then
            'the number of perimeter vertices is changing, so we will just generate entirely new nodes for simplicity's sake
            ReDim Preserve NN(0 To NN_max + 4)

            For I = NN_max + 1 To NN_max + 4
                J = I - NN_max - 1

                NN(I).Name = "NN" & I
                NN(I).Index = I
                NN(I).X = Xn(J)
                NN(I).Y = Yn(J)
                NN(I).Z = Zn(J)
                NN(I).IsSurface = False
                PER.N1(J) = I
                PER.IsVar(J) = False
                PER.OFF(J) = 0
            Next I

            Exit Sub
        End If

        'if we are here, then we will be at least trying to use the old points, where possible. Some will retain as VARs or not

        For I = 0 To Math.Min(NofSideOld, 3)

            ' Reuse path: each old vertex keeps its node and moves in place. A variable vertex is
            ' moved in NV, where only the first Z entry is set, and its IsVar and OFF values are
            ' kept as they were.
            If Not PER.IsVar(I) Then

                NN(PER.N1(I)).X = Xn(I)
                NN(PER.N1(I)).Y = Yn(I)
                NN(PER.N1(I)).Z = Zn(I)

            Else

                NV(PER.N1(I)).X = Xn(I)
                NV(PER.N1(I)).Y = Yn(I)
                NV(PER.N1(I)).Z(0) = Zn(I)

            End If

        Next I

        ' With fewer than four old vertices, the missing ones are appended as new plain nodes, and
        ' J starts at NofSideOld + 1. With two old vertices (NofSideOld = 1) and NN_max = 9, nodes
        ' 10 and 11 take corners 2 and 3.
        If NofSideOld < 3 Then
            'we need to cut from 3 down to NofSideOld, so some points must be removed
            'these will be new nodes, since any VAR nodes will already have been overwritten with the above loop

            ReDim Preserve NN(0 To NN_max + 3 - NofSideOld)

            For I = NN_max + 1 To NN_max + 3 - NofSideOld
                J = I - NN_max + NofSideOld

                NN(I).Name = "NN" & I
                NN(I).Index = I
                NN(I).X = Xn(J)
                NN(I).Y = Yn(J)
                NN(I).Z = Zn(J)
                NN(I).IsSurface = False
                PER.N1(J) = I
                PER.IsVar(J) = False
                PER.OFF(J) = 0
            Next I

        End If

    End Sub

    ''' <summary>
    ''' Places nSegs points evenly on a circle of radius R centred on (X, Y) at height Z. It makes
    ''' the same fresh-or-reuse choice as the rectangle routine, but names new nodes N plus their
    ''' index.
    ''' </summary>
    Public Sub Gen3D_WizardCircularPerimeter( _
            ByRef PER As Perimeter3D, _
            ByRef NN() As NODE, _
            ByRef NV() As NODE_VAR, _
            ByRef X As Double, _
            ByRef Y As Double, _
            ByRef Z As Double, _
            ByRef R As Double, _
            ByVal nSegs As Integer, _
            ByVal GenNewNodesB As Boolean)

        Dim I As Integer, J As Integer, N As Integer
        Dim NofN As Integer = nSegs - 1
        Dim Xn(NofN) As Double, Yn(NofN) As Double, Zn(NofN) As Double
        Dim THETA As Double = 2 * Math.PI / nSegs

        For I = 0 To NofN
            Xn(I) = X - R * Math.Cos(I * THETA)
            Yn(I) = Y + R * Math.Sin(I * THETA)
        Next I

        For I = 0 To NofN
            Zn(I) = Z
        Next I


        Dim NofSideOld As Integer

        Try
            NofSideOld = PER.N1.GetUpperBound(0)
        Catch ex As Exception
            NofSideOld = -1
        End Try

        ReDim Preserve PER.N1(0 To nSegs - 1)
        ReDim Preserve PER.IsVar(0 To nSegs - 1)
        ReDim Preserve PER.OFF(0 To nSegs - 1)

        PER.IsOpen = False

        Dim NN_max As Integer

        Try
            NN_max = NN.GetUpperBound(0)
        Catch ex As Exception
            NN_max = -1
        End Try

        Dim NV_max As Integer

        Try
            NV_max = NV.GetUpperBound(0)
        Catch ex As Exception
            NV_max = -1 - 10
        End Try

        ' Fresh path: nSegs nodes are appended after NN_max, one per point in order, and PER marks
        ' each as a plain node with zero offset.
        If GenNewNodesB Or NofSideOld < 0 Then
            'the number of perimeter vertices is changing, so we will just generate entirely new nodes for simplicity's sake

            ReDim Preserve NN(0 To NN_max + NofN + 1)

            For I = NN_max + 1 To NN_max + NofN + 1
                J = I - NN_max - 1

                NN(I).Name = "N" & I
                NN(I).Index = I
                NN(I).X = Xn(J)
                NN(I).Y = Yn(J)
                NN(I).Z = Zn(J)
                NN(I).IsSurface = False
                PER.N1(J) = I
                PER.IsVar(J) = False
                PER.OFF(J) = 0
            Next I

            Exit Sub
        End If


        'if we are here, then we will be at least trying to use the old points, where possible. Some will retain as VARs or not


        ReDim Preserve NN(0 To NN_max + Math.Max(NofN - NofSideOld, 0))

        For I = 0 To Math.Min(NofSideOld, nSegs - 1)

            ' Reuse path: old vertices up to the new count move in place, in NN or NV according to
            ' their IsVar flag. Unlike the rectangle routine, each one also has its offset reset
            ' to zero.
            If Not PER.IsVar(I) Then

                NN(PER.N1(I)).X = Xn(I)
                NN(PER.N1(I)).Y = Yn(I)
                NN(PER.N1(I)).Z = Zn(I)
                PER.IsVar(I) = False

            Else

                NV(PER.N1(I)).X = Xn(I)
                NV(PER.N1(I)).Y = Yn(I)
                NV(PER.N1(I)).Z(0) = Zn(I)
                PER.IsVar(I) = True

            End If

            PER.OFF(I) = 0
        Next I


        ' Points beyond the old count are appended. With four old vertices (NofSideOld = 3), nSegs
        ' = 6 and NN_max = 20, nodes 21 and 22 take points 4 and 5. NN was already grown to this
        ' same size just above, so this second resize leaves its size unchanged.
        If NofSideOld < nSegs - 1 Then
            'we need to cut down from NofSides-1 to NofSideOld, so some points must be removed
            'these will be new nodes, since any VAR nodes will already have been overwritten with the above loop

            ReDim Preserve NN(0 To NN_max + nSegs - 1 - NofSideOld)

            For I = NN_max + 1 To NN_max + nSegs - 1 - NofSideOld
                J = I - NN_max + NofSideOld

                NN(I).Name = "N" & I
                NN(I).Index = I
                NN(I).X = Xn(J)
                NN(I).Y = Yn(J)
                NN(I).Z = Zn(J)
                NN(I).IsSurface = False
                PER.N1(J) = I
                PER.IsVar(J) = False
                PER.OFF(J) = 0
            Next I

        End If

    End Sub

    ''' <summary>
    ''' Appends one wale segment to WLS for each segment of WL, copying the segment's end nodes and
    ''' their variable flags. Each new segment is tagged with the given wale section, WP and SP
    ''' indices, its source segment index and the level Z. IsActive must be allocated, since its
    ''' bound is read outside any Try.
    ''' </summary>
    Public Sub Gen3D_FullWalesForWall(ByRef WL As WallPerimeter, ByRef WLS() As WaleSegment, ByRef Z As Double, ByRef iWaleSection As Integer, ByRef iWP As Integer, ByRef iSP As Double, ByRef nST As Integer, ByRef MyN0 As Integer, ByRef IsActive() As Boolean, ByRef tempA As String)

        Dim I As Integer, K As Integer, J As Integer, N As Integer
        Dim N1 As Integer
        Dim N2 As Integer
        Dim NofN As Integer

        Try
            NofN = WLS.GetUpperBound(0)
        Catch ex As Exception
            NofN = -1
        End Try

        ' N1 is the current count of wale segments, so the new ones take indices from N1 upward
        ' and are named tempA plus that index. An unallocated WLS counts as zero segments.
        N1 = NofN + 1
        J = IsActive.GetUpperBound(0)

        Dim nSegs As Integer

        Try
            nSegs = WL.SEGS.GetUpperBound(0)
        Catch ex As Exception
            nSegs = -1
        End Try

        ' A WL with no segment array adds nothing.
        If nSegs < 0 Then Exit Sub

        ReDim Preserve WLS(0 To nSegs + N1)

        For I = 0 To nSegs

            K = I + N1

            WLS(K).Name = tempA & K
            WLS(K).AutoZ = True

            WLS(K).N1 = WL.SEGS(I).N1
            WLS(K).IsVar1 = WL.SEGS(I).IsVar1
            WLS(K).N2 = WL.SEGS(I).N2
            WLS(K).IsVar2 = WL.SEGS(I).IsVar2

            WLS(K).UserActive = True
            WLS(K).SP_Index = iSP
            WLS(K).WP_Index = iWP
            WLS(K).WS_Index = I
            WLS(K).WL_Index = iWaleSection
            WLS(K).Z = Z
            WLS(K).SP_Index = iSP

            ' Each new segment's activity array is shifted by MyN0: the first MyN0 entries are
            ' False and the caller's flags follow. For example, MyN0 = 2 with flags (a, b, c)
            ' gives (False, False, a, b, c).
            ReDim Preserve WLS(K).IsActive(0 To J + MyN0)

            For N = 0 To J
                WLS(K).IsActive(N + MyN0) = IsActive(N)
            Next N

            If MyN0 > 0 Then
                For N = 0 To MyN0 - 1
                    WLS(K).IsActive(N) = False
                Next N
            End If

        Next I

    End Sub

    ''' <summary>
    ''' Fills OFF with plan distances, measured from the wale's first end node, at which points sit
    ''' along the segment. It returns True only when at least two points result. On False, including
    ''' after any exception, OFF is left as passed.
    ''' </summary>
    Public Function Gen3D_DetermineOffsetPointsAlongWale(ByRef WLS As WaleSegment, ByRef NN() As NODE, ByRef NV() As NODE_VAR, ByRef Xoff As Double, ByRef S As Double, ByRef OFF() As Double) As Boolean

        Dim Xline(0 To 1) As Double, Yline(0 To 1) As Double
        Dim b As Boolean
        Dim Xp(), Yp(), Fp(), FvecX() As Double
        Dim Length, LengthXY As Double
        Dim I, NofP As Integer

        Gen3D_DetermineOffsetPointsAlongWale = False

        Try

            ' Each end is read from NV when its IsVar flag is set, otherwise from NN; Z is
            ' ignored.
            If Not WLS.IsVar1 Then
                Xline(0) = NN(WLS.N1).X
                Yline(0) = NN(WLS.N1).Y
            Else
                Xline(0) = NV(WLS.N1).X
                Yline(0) = NV(WLS.N1).Y
            End If
            If Not WLS.IsVar2 Then
                Xline(1) = NN(WLS.N2).X
                Yline(1) = NN(WLS.N2).Y
            Else
                Xline(1) = NV(WLS.N2).X
                Yline(1) = NV(WLS.N2).Y
            End If

            '(1b) get the total 2D length along the path
            LengthXY = Math.Sqrt((Xline(1) - Xline(0)) ^ 2 + (Yline(1) - Yline(0)) ^ 2)

            'subtract the overhang length
            LengthXY -= 2 * Xoff

            ' A segment no longer than both overhangs together yields no points.
            If LengthXY <= 0 Then Exit Function

            b = Find_PathIntervalPoints(Xline, Yline, Xoff, S, Xp, Yp, Fp, False)

            If b Then

                ' These distances only decide which trailing points are dropped, because every
                ' surviving entry is overwritten below. Only the number of points returned and
                ' kept shapes the result.
                NofP = Xp.GetUpperBound(0)

                ReDim Preserve FvecX(0 To NofP)

                For I = 0 To NofP
                    FvecX(I) = Math.Sqrt((Xp(I) - Xline(0)) ^ 2 + (Yp(I) - Yline(0)) ^ 2)
                Next

                LengthXY = Math.Sqrt((Xline(1) - Xline(0)) ^ 2 + (Yline(1) - Yline(0)) ^ 2)

                'Subtract the end overhang distances if any
                If (NofP > 1) Then
                    ' Entries past LengthXY - Xoff are passed to Array_RemoveItem. Walking
                    ' downward means any shift from a removal only touches indices already
                    ' checked. Indices 0 and 1 are never tested.
                    For I = NofP To 2 Step -1
                        If FvecX(I) > LengthXY - Xoff Then
                            Array_RemoveItem(FvecX, I)
                        End If
                    Next I
                End If

                NofP = FvecX.GetUpperBound(0)

                ' With exactly two points, they go at a quarter and three quarters of the full
                ' length, ignoring Xoff; for example, length 8 gives 2 and 6.
                If NofP = 1 Then
                    FvecX(0) = 0.25 * LengthXY
                    FvecX(1) = 0.75 * LengthXY

                    Gen3D_DetermineOffsetPointsAlongWale = True

                ElseIf NofP > 1 Then
                    ' With more than two points, the ends sit Xoff in from each node and the rest
                    ' are evenly spaced. Length 10, Xoff 1 and five points give 1, 3, 5, 7, 9. A
                    ' single remaining point leaves the result False.
                    FvecX(0) = Xoff
                    FvecX(NofP) = LengthXY - Xoff

                    For I = 1 To NofP - 1
                        FvecX(I) = FvecX(0) + (FvecX(NofP) - FvecX(0)) * I / (NofP)
                    Next I

                    Gen3D_DetermineOffsetPointsAlongWale = True
                End If

            End If



        Catch ex As Exception

        End Try

        If Gen3D_DetermineOffsetPointsAlongWale Then
            NofP = FvecX.GetUpperBound(0)

            ' OFF is replaced by a new array rather than resized, so the caller's old contents are
            ' discarded.
            ReDim OFF(0 To NofP)

            For I = 0 To NofP
                OFF(I) = FvecX(I)
            Next I
        End If

    End Function

End Module
