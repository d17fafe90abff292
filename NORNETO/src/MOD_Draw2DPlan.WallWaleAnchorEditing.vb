' Renumbering, copying and deletion routines for 3D surfaces, wall perimeters, wale segments and
' anchors, used after nodes, perimeters or wales have been renumbered. The Examine_ functions
' remap each stored index through "original" arrays, where position j holds the old number that
' now lives at index j. They return False when the element still has valid references and True
' when a needed reference cannot be matched, or when a wall perimeter has no segments left. The
' Delete_ routines remove entry n by shifting later entries down with the matching Copy_ routine
' and shrinking the array with ReDim Preserve. A Nothing array makes GetUpperBound throw, and the
' Catch blocks treat that as an upper bound of -1.
Option Strict Off
Option Explicit On

Imports correlationControl
Imports ZedGraph

Partial Module MOD_Draw2DPlan


    ''' <summary>
    ''' Copies the scalar fields first, then copies each array separately, so the destination's
    ''' array lengths follow the source and are not kept from the destination's old contents.
    ''' </summary>
    Public Sub Copy_Surface3D(ByRef S3D1 As Surface3D, ByRef S3D2 As Surface3D)
        '*******************************************************************************
        'This subroutine copies the 3D surface S3D1 data to S3D2
        '*******************************************************************************
        Dim n1 As Integer
        Dim iseg As Integer
        S3D2.Name = S3D1.Name
        S3D2.MyColor = S3D1.MyColor
        S3D2.ForceZ = S3D1.ForceZ
        S3D2.ForceZfix = S3D1.ForceZfix
        S3D2.ForceZper = S3D1.ForceZper
        S3D2.ForceZvar = S3D1.ForceZvar
        S3D2.iPER = S3D1.iPER
        S3D2.IsExcavation = S3D1.IsExcavation
        S3D2.IsNatural = S3D1.IsNatural
        S3D2.UsePerimeter = S3D1.UsePerimeter
        S3D2.UseWallOffset = S3D1.UseWallOffset
        S3D2.UserZ = S3D1.UserZ
        S3D2.Z = S3D1.Z
        S3D2.Zper = S3D1.Zper
        S3D2.Zfix = S3D1.Zfix
        S3D2.Zvar = S3D1.Zvar
        ' GetUpperBound throws when NFIX is Nothing, so the Catch maps a missing array to -1 and
        ' the destination array is cleared to Nothing below.
        Try
            n1 = S3D1.NFIX.GetUpperBound(0)
        Catch ex As Exception
            n1 = -1
        End Try
        If (n1 < 0) Then
            S3D2.NFIX = Nothing
        Else
            ' ReDim Preserve allocates a new array of the source's length, so S3D2.NFIX gets its
            ' own array, and the loop then fills every slot from the source.
            ReDim Preserve S3D2.NFIX(n1)
            For iseg = 0 To n1
                S3D2.NFIX(iseg) = S3D1.NFIX(iseg)
            Next iseg
        End If
        Try
            n1 = S3D1.NVAR.GetUpperBound(0)
        Catch ex As Exception
            n1 = -1
        End Try
        If n1 < 0 Then
            S3D2.NVAR = Nothing
        Else
            ReDim Preserve S3D2.NVAR(n1)
            For iseg = 0 To n1
                S3D2.NVAR(iseg) = S3D1.NVAR(iseg)
            Next iseg
        End If
        ' IsActive also sets the length used for Zuser, so both destination arrays end up with the
        ' same number of entries.
        Try
            n1 = S3D1.IsActive.GetUpperBound(0)
        Catch ex As Exception
            n1 = -1
        End Try
        ' Unlike NFIX and NVAR, a missing IsActive is not copied as Nothing: the destination gets
        ' one-element IsActive and Zuser arrays holding default values.
        If n1 < 0 Then
            ReDim S3D2.IsActive(0)
            ReDim S3D2.Zuser(0)
        Else
            ' Zuser is sized from the IsActive bound rather than its own, so the loop reads
            ' S3D1.Zuser up to that bound and the source needs a Zuser entry for every IsActive
            ' index.
            ReDim Preserve S3D2.IsActive(0 To n1)
            ReDim Preserve S3D2.Zuser(0 To n1)
            For iseg = 0 To n1
                S3D2.IsActive(iseg) = S3D1.IsActive(iseg)
                S3D2.Zuser(iseg) = S3D1.Zuser(iseg)
            Next iseg
        End If
        S3D2.UseWallOffset = S3D1.UseWallOffset
        S3D2.WP_Index = S3D1.WP_Index

    End Sub
    ''' <summary>
    ''' Removes entry n from S3D. Example: with upper bound 4 and n = 1, entries 2, 3 and 4 are
    ''' copied into slots 1, 2 and 3, and the array is cut to upper bound 3. A one-entry array
    ''' becomes Nothing for any n &gt;= 0, a negative n changes nothing, and an n above the last
    ''' index skips the shift but still drops the last entry.
    ''' </summary>
    Public Sub Delete_Surface3D(ByRef S3D() As Surface3D, ByRef n As Integer)
        Dim np As Integer, iper As Integer
        np = -1
        Try
            iper = S3D.GetUpperBound(0)
        Catch ex As Exception
            iper = -1
        End Try
        If iper <> -1 Then
            If n >= 0 Then
                If iper = 0 Then
                    S3D = Nothing
                Else
                    If (n = iper) Then
                        ReDim Preserve S3D(iper - 1)
                    Else
                        For np = n To iper - 1
                            Call Copy_Surface3D(S3D(np + 1), S3D(np))
                        Next np
                        ReDim Preserve S3D(iper - 1)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Remaps a wall perimeter's references after renumbering. In perimeter-only mode it looks up
    ''' PER_Index and rebuilds the segments from the matching perimeter. Otherwise it maps each
    ''' segment's end nodes and removes any segment with an end that has no new index. It returns
    ''' False while the wall perimeter still has content and True when nothing usable remains; True
    ''' is also the result when an exception escapes the segment pass.
    ''' </summary>
    Public Function Examine_WallPerimeter3D(ByRef NN() As NODE, ByRef NV() As NODE_VAR, ByRef WP As WallPerimeter, ByRef PER() As Perimeter3D, ByRef iOriginal() As Integer, ByRef iOriginalV() As Integer, ByRef iPERoriginal() As Integer) As Boolean
        '*******************************************************************************************************
        'This subroutine renumbers and Checks the wall perimeter from the original 3D perimeters
        'and resolves any variations from the original perimeter
        '*********************************************************************************************************
        Dim iSEGS() As Integer
        Dim i As Integer, iSEG As Integer, j As Integer, n1 As Integer, n2 As Integer, NN3 As Integer
        Dim NNV3 As Integer
        Dim iPER As Integer
        Dim nitems As Integer

        Examine_WallPerimeter3D = True

        Try
            n1 = NN.GetUpperBound(0)
        Catch ex As Exception
        End Try
        Try
            NNV3 = NV.GetUpperBound(0)
        Catch ex As Exception
        End Try
        ' Perimeter-only walls are matched by their perimeter index alone. Example: iPERoriginal =
        ' {3, 8} and PER_Index = 8 give PER_Index = 1, and the segments are then regenerated from
        ' PER(1).
        If WP.UsePerimeterOnly = True Then
            iPER = WP.PER_Index
            For n2 = 0 To iPERoriginal.GetUpperBound(0)
                If iPER = iPERoriginal(n2) Then
                    WP.PER_Index = n2
                    WallPerimeterFromPerimeter3D(WP, PER(n2), NN, NV, WP.DS_Index, WP.W_Index)
                    Examine_WallPerimeter3D = False
                    Exit Function
                End If
            Next n2
            Examine_WallPerimeter3D = True
        Else
            Try
                NN3 = WP.SEGS.GetUpperBound(0)
                nitems = -1
                ' Each segment's old node numbers are replaced by the index where they appear in
                ' the original-number array. Example: iOriginal = {4, 7, 9} turns N1 = 7 into N1 =
                ' 1, while N1 = 5 has no match and the segment is queued for removal.
                For iSEG = 0 To NN3
                    'look for first node
                    If WP.SEGS(iSEG).IsVar1 = False Then
                        Try
                            n1 = iOriginal.GetUpperBound(0)
                            For j = 0 To n1
                                If (iOriginal(j) = WP.SEGS(iSEG).N1) Then
                                    WP.SEGS(iSEG).N1 = j
                                    GoTo Label1
                                End If
                            Next j
                            ' An unmatched N1 queues the segment and jumps past the N2 lookup, so
                            ' each segment is queued at most once.
                            nitems = nitems + 1
                            ReDim Preserve iSEGS(nitems)
                            iSEGS(nitems) = iSEG
                            GoTo Label2
                        Catch ex As Exception
                        End Try
                    Else
                        ' Ends flagged as variable nodes are looked up in iOriginalV instead of
                        ' iOriginal.
                        Try
                            n1 = iOriginalV.GetUpperBound(0)
                            For j = 0 To n1
                                If (iOriginalV(j) = WP.SEGS(iSEG).N1) Then
                                    WP.SEGS(iSEG).N1 = j
                                    GoTo Label2
                                End If
                            Next j
                            nitems = nitems + 1
                            ReDim Preserve iSEGS(nitems)
                            iSEGS(nitems) = iSEG
                            GoTo Label2
                        Catch ex As Exception
                        End Try
                    End If
Label1:
                    ' The second end is reached only after N1 matched a regular node, and it uses
                    ' the same lookup rule, chosen by IsVar2.
                    If WP.SEGS(iSEG).IsVar2 = False Then
                        Try
                            n1 = iOriginal.GetUpperBound(0)
                            For j = 0 To n1
                                If (iOriginal(j) = WP.SEGS(iSEG).N2) Then
                                    WP.SEGS(iSEG).N2 = j
                                    GoTo Label2
                                End If
                            Next j
                            nitems = nitems + 1
                            ReDim Preserve iSEGS(nitems)
                            iSEGS(nitems) = iSEG
                        Catch ex As Exception
                        End Try
                    Else
                        Try
                            n1 = iOriginalV.GetUpperBound(0)
                            For j = 0 To n1
                                If (iOriginalV(j) = WP.SEGS(iSEG).N2) Then
                                    WP.SEGS(iSEG).N2 = j
                                    GoTo Label2
                                End If
                            Next j
                            nitems = nitems + 1
                            ReDim Preserve iSEGS(nitems)
                            iSEGS(nitems) = iSEG
                        Catch ex As Exception
                        End Try
                    End If
Label2:
                Next iSEG
                Try
                    If nitems >= 0 Then
                        ' Queued indices are sorted ascending and removed from the highest down,
                        ' so each removal shifts only segments that have already been handled.
                        ' Example: queue {4, 1} is sorted to {1, 4}, then 4 is removed first and 1
                        ' still points at the right segment.
                        System.Array.Sort(iSEGS)


                        For iSEG = iSEGS.GetUpperBound(0) To 0 Step -1
                            Call WallPerimeterRemoveSegment3D(WP, iSEGS(iSEG))
                        Next iSEG
                    End If
                Catch ex As Exception
                End Try
                'Renumber WallPerimeter  If WallPerimeter is not empty
                Try
                    ' After removals, SEGS is Nothing only if every segment was dropped, and that
                    ' case reports the wall perimeter as empty.
                    NN3 = WP.SEGS.GetUpperBound(0)
                Catch ex As Exception
                    NN3 = -1
                End Try
                If NN3 < 0 Then
                    '     ALL WP.SEGS have been removed - WallPerimeter is Empty
                    Examine_WallPerimeter3D = True
                    Exit Function
                Else
                    Examine_WallPerimeter3D = False
                End If
            Catch ex As Exception
            End Try
        End If

    End Function
    ''' <summary>
    ''' Rebuilds WP.SEGS as a chain through PER's node list, marks the wall as perimeter-only, and
    ''' stores the given design section and wall indices. Example: nodes {10, 11, 12} give segments
    ''' 10-11 and 11-12, plus 12-10 when the perimeter is closed. Any exception is swallowed and
    ''' leaves WP as far as it had been changed.
    ''' </summary>
    Public Sub WallPerimeterFromPerimeter3D(ByRef WP As WallPerimeter, ByRef PER As Perimeter3D, ByRef NN() As NODE, ByRef NV() As NODE_VAR, ByRef DS_Index As Integer, ByRef iWall As Integer)
        '*******************************************************************************
        'This subroutine reforms the wall perimeter WP1  PERIMETER3D for PERIMETER

        '*******************************************************************************
        Dim i As Integer, np1 As Integer, np2 As Integer, iPER As Integer, iSEG As Integer, n1 As Integer
        Try
            iPER = WP.PER_Index
            n1 = PER.N1.GetUpperBound(0)
            ' Sizes SEGS to one slot per perimeter node, which is enough for the closing segment.
            ' ReDim Preserve keeps any fields in existing slots that are not overwritten below.
            ReDim Preserve WP.SEGS(n1)
            With WP
                .UsePerimeterOnly = True
                .DS_Index = DS_Index
                .W_Index = iWall

                For i = 0 To n1 - 1

                    .SEGS(i).Name = "WPS_" & i
                    .SEGS(i).N1 = PER.N1(i)
                    .SEGS(i).N2 = PER.N1(i + 1)
                    .SEGS(i).ToeType = 0
                Next i

                ' The open or closed test and the closing nodes are read from the module-level
                ' Perimeters3D at WP.PER_Index, not from the PER argument, so that entry must
                ' describe the same perimeter as PER.
                If Perimeters3D(iPER).IsOpen = False Then
                    i = n1
                    .SEGS(i).Name = "WPS_" & i
                    .SEGS(i).N1 = Perimeters3D(iPER).N1(n1)
                    .SEGS(i).N2 = Perimeters3D(iPER).N1(0)
                    .SEGS(i).ToeType = 0

                Else
                    ' An open perimeter has one segment fewer than it has nodes, so the spare
                    ' closing slot is dropped. With a single node this leaves an empty array.
                    ReDim Preserve WP.SEGS(n1 - 1)

                End If

            End With


        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Removes segment nRemove by moving each later segment down one slot and shrinking the array.
    ''' A lone segment 0 turns SEGS into Nothing. An index above the last one changes nothing, and a
    ''' negative index throws inside the loop before anything moves, which the Catch swallows.
    ''' </summary>
    Public Sub WallPerimeterRemoveSegment3D(ByRef WP As WallPerimeter, ByRef nRemove As Integer)
        '*******************************************************************************
        'This subroutine removes the WallSegment Number nRemove from the WallPerimeter
        'The Stage Arrays are also resized
        '*******************************************************************************

        Dim i As Integer, n_segs As Integer
        Try
            n_segs = WP.SEGS.GetUpperBound(0)

            If n_segs = 0 Then
                If n_segs = nRemove Then WP.SEGS = Nothing
            Else
                If n_segs = nRemove Then
                    ReDim Preserve WP.SEGS(n_segs - 1)
                ElseIf nRemove < n_segs Then
                    For i = nRemove To n_segs - 1
                        WP.SEGS(i) = WP.SEGS(i + 1)
                    Next i
                    ReDim Preserve WP.SEGS(n_segs - 1)
                End If
            End If
        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Copies a wall perimeter, clamping DS_Index to the module-level DesignSections range and
    ''' rebuilding SEGS field by field. Everything sits inside one Try, so if DesignSections is
    ''' Nothing the copy stops after Name.
    ''' </summary>
    Public Sub Copy_WallPerimeter3D(ByRef WP1 As WallPerimeter, ByRef WP2 As WallPerimeter)

        '*******************************************************************************
        'This subroutine copies the wall perimeter WP1 data to WP2 for WALL PERIMETER
        '*******************************************************************************
        Dim n1, iseg As Integer, i As Integer
        Try
            WP2.Name = WP1.Name
            ' Clamps the design-section index to the last DesignSections entry. Example: with
            ' upper bound 3, DS_Index 5 becomes 3 and DS_Index 2 stays 2.
            If (WP1.DS_Index < DesignSections.GetUpperBound(0)) Then
                WP2.DS_Index = WP1.DS_Index
            Else
                WP2.DS_Index = DesignSections.GetUpperBound(0)
            End If
            WP2.W_Index = WP1.W_Index

            WP2.UserActive = WP1.UserActive

            WP2.PER_Index = WP1.PER_Index
            WP2.UsePerimeterOnly = WP1.UsePerimeterOnly
            Try
                n1 = WP1.SEGS.GetUpperBound(0)
                ' ReDim without Preserve creates a fresh array of default segments, so only the
                ' fields copied in the loop carry over from WP1.
                ReDim WP2.SEGS(n1)
                For iseg = 0 To n1

                    WP2.SEGS(iseg).L1 = WP1.SEGS(iseg).L1
                    WP2.SEGS(iseg).L2 = WP1.SEGS(iseg).L2

                    WP2.SEGS(iseg).N1 = WP1.SEGS(iseg).N1
                    WP2.SEGS(iseg).N2 = WP1.SEGS(iseg).N2
                    WP2.SEGS(iseg).IsVar1 = WP1.SEGS(iseg).IsVar1
                    WP2.SEGS(iseg).IsVar2 = WP1.SEGS(iseg).IsVar2

                    WP2.SEGS(iseg).Name = WP1.SEGS(iseg).Name


                    WP2.SEGS(iseg).ToeType = WP1.SEGS(iseg).ToeType

                Next iseg
            Catch ex As Exception
                ' A missing SEGS, or a failure during the copy, sets n1 to -1, which clears
                ' WP2.SEGS to Nothing after the IsActive step.
                n1 = -1
            End Try
            Try
                ' When WP1.IsActive is Nothing, GetUpperBound throws and WP2.IsActive keeps
                ' whatever it held before.
                iseg = WP1.IsActive.GetUpperBound(0)

                ReDim Preserve WP2.IsActive(0 To iseg)

                For i = 0 To iseg
                    WP2.IsActive(i) = WP1.IsActive(i)
                Next i
            Catch ex As Exception
            End Try
            If (n1 < 0) Then
                WP2.SEGS = Nothing
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Same shift-and-shrink removal as Delete_Surface3D, using Copy_WallPerimeter3D for each move.
    ''' A Nothing list throws at GetUpperBound and is left untouched.
    ''' </summary>
    Public Sub Delete_WallPerimeter3D(ByRef WP() As WallPerimeter, ByRef n As Integer)
        '*******************************************************************************
        'This subroutine removes wall Perimeter number n from the list WP()
        '*******************************************************************************
        Dim np As Integer, iper As Integer

        Try
            iper = WP.GetUpperBound(0)
            If iper >= 0 Then
                If (n >= 0) Then
                    If iper = 0 Then
                        WP = Nothing
                    Else
                        If (n = iper) Then
                            ReDim Preserve WP(iper - 1)
                        Else
                            For np = n To iper - 1
                                Call Copy_WallPerimeter3D(WP(np + 1), WP(np))
                            Next np
                            ReDim Preserve WP(iper - 1)
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Remaps a wale segment's references after renumbering. It returns False when they all match
    ''' and True when something cannot be matched. Wall-based wales only remap WP_Index, and any
    ''' other wale maps its two end nodes.
    ''' </summary>
    Public Function Examine_WaleSegment3D(ByRef NN() As NODE, ByRef NV() As NODE_VAR, ByRef WL As MOD_Wales.WaleSegment, ByRef iOriginal() As Integer, ByRef iOriginalV() As Integer, ByRef iWallPerOriginal() As Integer, ByRef WP() As WallPerimeter) As Boolean

        '*******************************************************************
        'This subroutine renumbers and Checks the Waleperimeter from the original perimeters
        'and resolves any variations from the original perimeter
        '*******************************************************************
        Dim iRemove() As Integer, i As Integer, iWL As Integer
        Dim j As Integer, n1 As Integer, n2 As Integer, NN3 As Integer, NNV3 As Integer, answer As Integer

        answer = 9999
        Examine_WaleSegment3D = True
        Try
            n1 = NN.GetUpperBound(0)
        Catch ex As Exception
        End Try
        Try
            NNV3 = NV.GetUpperBound(0)
        Catch ex As Exception
        End Try
        ' Wall-based wales are matched through iWallPerOriginal. Example: iWallPerOriginal = {2,
        ' 5} with WP_Index = 5 gives WP_Index = 1 and False. If iWallPerOriginal is Nothing, the
        ' Catch falls through to the node lookup below.
        If WL.UseWallSegment = True Then
            Try

                For n2 = 0 To iWallPerOriginal.GetUpperBound(0)
                    If WL.WP_Index = iWallPerOriginal(n2) Then

                        WL.WP_Index = n2
                        Examine_WaleSegment3D = False
                        GoTo REMOVEFROMPAN
                    End If
                Next n2

                Examine_WaleSegment3D = True
                GoTo REMOVEFROMPAN
            Catch ex As Exception
            End Try
        End If
        Try

            ' iWL counts unmatched ends, and any count of zero or more makes the result True.
            iWL = -1
            'look for first node
            Try
                ' Both wale ends are looked up only in iOriginal, and the position of the match
                ' becomes the new node number.
                n1 = iOriginal.GetUpperBound(0)
                For j = 0 To n1
                    If (iOriginal(j) = WL.N1) Then
                        WL.N1 = j
                        GoTo Label1
                    End If
                Next j
                ' An unmatched N1 records one entry and jumps past the N2 lookup.
                iWL = iWL + 1
                ReDim Preserve iRemove(iWL)
                iRemove(iWL) = i
                GoTo Label2
            Catch ex As Exception
            End Try
Label1:
            Try
                n1 = iOriginal.GetUpperBound(0)
                For j = 0 To n1
                    If (iOriginal(j) = WL.N2) Then
                        WL.N2 = j
                        GoTo Label2
                    End If
                Next j
                iWL = iWL + 1
                ReDim Preserve iRemove(iWL)
                iRemove(iWL) = i
            Catch ex As Exception
            End Try
Label2:

            If iWL >= 0 Then
                Examine_WaleSegment3D = True
            Else
                Examine_WaleSegment3D = False

            End If
        Catch ex As Exception
            Examine_WaleSegment3D = True
        End Try
REMOVEFROMPAN:
    End Function
    ''' <summary>
    ''' Copies the IsActive entries into WS2's array first, then assigns the whole of WS1 to WS2.
    ''' </summary>
    Public Sub Copy_WaleSegment3D(ByRef WS1 As MOD_Wales.WaleSegment, ByRef WS2 As MOD_Wales.WaleSegment)
        '**************************************************************************************************
        'This subroutine copies the wale segment WS1 to WS2 for WALE SEGMENT
        '**************************************************************************************************
        Dim i As Integer, n1 As Integer

        Try
            n1 = WS1.IsActive.GetUpperBound(0)
        Catch ex As Exception
            n1 = -1
        End Try
        If (n1 >= 0) Then
            ReDim Preserve WS2.IsActive(0 To n1)
            For i = 0 To n1
                WS2.IsActive(i) = WS1.IsActive(i)

            Next i
        Else
            ' With no source IsActive, WS2 gets a single-entry IsActive array, keeping its first
            ' value through Preserve.
            ReDim Preserve WS2.IsActive(0)


        End If
        ' The whole-value assignment makes WS2 take every field of WS1, so in Delete_WaleSegment3D
        ' each shifted slot ends up equal to its successor.
        WS2 = WS1

    End Sub
    ''' <summary>
    ''' Same shift-and-shrink removal as Delete_Surface3D, with Copy_WaleSegment3D moving each later
    ''' wale down one slot.
    ''' </summary>
    Public Sub Delete_WaleSegment3D(ByRef WL3D() As MOD_Wales.WaleSegment, ByRef n As Integer)
        '***************************************************************************************************
        'This subroutine removes a wale number n from the list of 3D waleS wl3D ()
        '**************************************************************************************************
        Dim np As Integer, iw As Integer


        Try
            iw = WL3D.GetUpperBound(0)
        Catch ex As Exception
            iw = -1
        End Try

        If iw <> -1 Then
            If (n >= 0) Then
                If iw = 0 Then
                    WL3D = Nothing
                Else
                    If n = iw Then
                        ReDim Preserve WL3D(iw - 1)

                    Else
                        For np = n To iw - 1
                            Call Copy_WaleSegment3D(WL3D(np + 1), WL3D(np))
                        Next np
                        ReDim Preserve WL3D(iw - 1)

                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Remaps an anchor's two ends after renumbering. Each end is either a node, looked up in
    ''' iOriginal, or a wale, looked up in iWaleOriginal. It returns True when a needed end cannot
    ''' be matched and False when every end in use is matched.
    ''' </summary>
    Public Function Examine_Anchor3D(ByRef NN() As NODE, ByRef NV() As NODE_VAR, ByRef A3D As Anchor3D, ByRef iOriginal() As Integer, ByRef iOriginalV() As Integer, ByRef iWallPerOriginal() As Integer, ByRef iWaleOriginal() As Integer) As Boolean

        '*******************************************************************
        'This subroutine renumbers and Checks the perimeters from the original perimeters
        'and resolves any variations from the original perimeter
        '*******************************************************************
        Dim i As Integer, n1 As Integer, n2 As Integer, NN3 As Integer, NNV3 As Integer, answer As Integer

        answer = 9999
        Examine_Anchor3D = True
        Try
            n1 = NN.GetUpperBound(0)
        Catch ex As Exception
        End Try
        Try
            NNV3 = NV.GetUpperBound(0)
        Catch ex As Exception
        End Try

        ' First end: a node number or wale index is replaced by its position in the matching
        ' original array. A match sets False and continues at Nodestart.
        If Not (A3D.UseWale1) Then
            Try
                Examine_Anchor3D = True
                For n2 = 0 To iOriginal.GetUpperBound(0)
                    If iOriginal(n2) = A3D.N1 Then
                        A3D.N1 = n2
                        Examine_Anchor3D = False
                        GoTo Nodestart
                    End If
                Next n2
                'WARNING: THIS ELEMENT IS NOT REFERRENCED
                'ANCHORS WITH NO REFERRENCE MUST BE DELETED
            Catch ex As Exception
                Examine_Anchor3D = True
            End Try
        Else
            Try
                Examine_Anchor3D = True
                For n2 = 0 To iWaleOriginal.GetUpperBound(0)
                    If iWaleOriginal(n2) = A3D.WS_Index1 Then
                        A3D.WS_Index1 = n2
                        Examine_Anchor3D = False
                        GoTo Nodestart
                    End If
                Next n2
                'WARNING: THIS ELEMENT IS NOT REFERRENCED
                'ANCHORS WITH NO REFERRENCE MUST BE DELETED
            Catch ex As Exception
                Examine_Anchor3D = True
            End Try
        End If
        ' Reached only when the first end found no match or the lookup threw, so the result is
        ' True.
        Exit Function
Nodestart:

        ' An anchor without a second end is finished here, and it keeps the False set when the
        ' first end matched.
        If Not (A3D.UseNode2) Then
            Exit Function

        End If

        ' Second end: the same lookup rule, chosen by UseWale2. Exit Try keeps the False result
        ' after a match, while no match leaves True.
        If Not (A3D.UseWale2) Then
            Try
                Examine_Anchor3D = True
                For n2 = 0 To iOriginal.GetUpperBound(0)
                    If iOriginal(n2) = A3D.N2 Then
                        A3D.N2 = n2
                        Examine_Anchor3D = False
                        Exit Try
                    End If
                Next n2
                'WARNING: THIS ELEMENT IS NOT REFERRENCED
                'ANCHORS WITH NO REFERRENCE MUST BE DELETED
            Catch ex As Exception
            End Try
        Else
            Try
                Examine_Anchor3D = True
                For n2 = 0 To iWaleOriginal.GetUpperBound(0)
                    If iWaleOriginal(n2) = A3D.WS_Index2 Then
                        A3D.WS_Index2 = n2
                        Examine_Anchor3D = False
                        Exit Try
                    End If
                Next n2
                'WARNING: THIS ELEMENT IS NOT REFERRENCED
                'ANCHORS WITH NO REFERRENCE MUST BE DELETED
            Catch ex As Exception
            End Try
        End If

    End Function
    ''' <summary>
    ''' Copies the IsActive entries, or clears A2.IsActive when A1 has none, then assigns the whole
    ''' of A1 to A2.
    ''' </summary>
    Public Sub Copy_Anchor3D(ByRef A1 As Anchor3D, ByRef A2 As Anchor3D)
        '*******************************************************************************
        'This subroutine copies the anchor A1 to A2 for Anchor3D
        '*******************************************************************************
        Dim i As Integer, n1 As Integer
        Try
            n1 = A1.IsActive.GetUpperBound(0)
        Catch ex As Exception
            n1 = -1
        End Try
        If (n1 >= 0) Then
            ReDim Preserve A2.IsActive(0 To n1)
            For i = 0 To n1
                A2.IsActive(i) = A1.IsActive(i)

            Next i
        Else
            Try
                A2.IsActive = Nothing
            Catch ex As Exception
            End Try

        End If
        ' The whole-value assignment makes A2 take every field of A1, including IsActive.
        A2 = A1
    End Sub
End Module
