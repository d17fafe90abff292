' Deletes one 3D plan item by kind and index, then repairs the stored index references that other
' items hold into the shrunk arrays. Before the delete, an identity map is built for each
' collection (entry i holds i). Removing the deleted position from that map leaves, at each new
' position, the old index of the item now stored there. Examine3D_Items then walks perimeters,
' surfaces, wall perimeters, wale segments, anchors and slabs in that order. It rewrites each
' stored reference to the new position whose map entry equals it, and drops references that have
' no match. Items found unusable are deleted too and their own map entries removed, so the repair
' cascades into the sections that follow.
Partial Module MOD_Draw2DPlan

#Region "Def for 3d Objects Items"

    'Declare the main 3D Variables

#End Region

#Region "3D Items"

    ''' <summary>
    ''' The order of the sections carries the cascade. Perimeters are repaired first because
    ''' surfaces, wall perimeters and slabs look them up through iPerOriginal. Wall perimeters come
    ''' before wales and anchors, which use iWallOriginal, and wales come before anchors, which use
    ''' iWaleOriginal. Anchors and slabs are read from the module arrays Anchors3D and Slabs3D, not
    ''' from parameters, and keep no map. Callers pass the maps in this parameter order, which puts
    ''' the wall map before the surface map, unlike Examine3D_PassOriginalIndexes.
    ''' </summary>
    Public Sub Examine3D_Items(ByRef NN() As NODE, ByRef NV() As NODE_VAR,
                                ByVal iOriginal() As Integer, ByVal iOriginalV() As Integer,
                                ByRef iPerOriginal() As Integer, ByRef iWallOriginal() As Integer,
                                ByRef iSurOriginal() As Integer, ByRef iWaleOriginal() As Integer,
                                ByRef PER() As Perimeter3D, ByRef SUR3D() As Surface3D,
                                ByRef STR3D() As Strut3D, ByRef WP() As WallPerimeter, ByRef WLS() As WaleSegment)


        'Correct stored Perimeters items after an item has been deleted
        '==============================================================
        Dim I, N, newN, SZ, K, M As Integer
        Dim Val As Boolean
        ' Ierror is shared by every section. J restarts at -1 and ReDim Preserve trims the array
        ' to the new count. Old entries survive only when a section flags nothing, and then the J
        ' >= 0 test skips them.
        Dim Ierror() As Integer
        Dim J As Integer

        'SumUp Nodes
        Try : N = NN.GetUpperBound(0) : Catch ex As Exception : N = -1 : End Try

        'Examine Perimeters
        '------------------
        J = -1 'set error index
        ' If PER is Nothing, GetUpperBound throws and the Catch skips the whole section, leaving
        ' iPerOriginal untouched. A zero-length array gives SZ = -1, so the loop does not run.
        Try : SZ = PER.GetUpperBound(0)
            For I = 0 To SZ
                'Pass values to check item
                Val = Examine_Perimeter3D(NN, NV, PER(I), iOriginal, iOriginalV)
                ' True means the perimeter is to be removed, so its position is appended to
                ' Ierror. Positions are collected in ascending order of I.
                If Val = True Then
                    J = J + 1
                    ReDim Preserve Ierror(J)
                    Ierror(J) = I
                End If
            Next I

            If J >= 0 Then
                Array.Sort(Ierror)
                ' Deleting from the highest index down keeps the lower flagged positions pointing
                ' at the same perimeters. For example, with {1,3} flagged out of five, removing 3
                ' first leaves 1 in place, while removing 1 first would move old 3 to position 2.
                For K = Ierror.GetUpperBound(0) To 0 Step -1
                    Delete_Perimeter(PER, Ierror(K))
                Next K
                'Rechange original index
                For K = Ierror.GetUpperBound(0) To 0 Step -1
                    ' Drops the map entry at the deleted item's position, so the checks
                    ' in later sections no longer find that item. Exit For removes one match
                    ' per deleted index.
                    For M = 0 To iPerOriginal.GetUpperBound(0)
                        If M = Ierror(K) Then
                            Array_RemoveItem(iPerOriginal, M)
                            Exit For
                        End If
                    Next M
                Next K
            End If

        Catch ex As Exception : End Try

        'Examine Surfaces
        '------------------
        Try : J = -1 'set error index
            ' This runs after the perimeter section, so Examine_Surface3D resolves each surface's
            ' perimeter through the already trimmed iPerOriginal.
            SZ = SUR3D.GetUpperBound(0)
            For I = 0 To SZ
                'Pass values to check item
                Val = Examine_Surface3D(NN, NV, SUR3D(I), iOriginal, iOriginalV, iPerOriginal)
                If Val = True Then
                    J = J + 1
                    ReDim Preserve Ierror(J)
                    Ierror(J) = I
                End If
            Next I

            If J >= 0 Then
                Array.Sort(Ierror)
                For K = Ierror.GetUpperBound(0) To 0 Step -1
                    Delete_Surface3D(SUR3D, Ierror(K))
                Next K
                'Rechange original index
                For K = Ierror.GetUpperBound(0) To 0 Step -1
                    ' The same map trimming as for perimeters, applied to iSurOriginal. The slab
                    ' section then no longer matches the removed surfaces.
                    For M = 0 To iSurOriginal.GetUpperBound(0)
                        If M = Ierror(K) Then
                            Array_RemoveItem(iSurOriginal, M)
                            Exit For
                        End If
                    Next M
                Next K
            End If
        Catch ex As Exception : End Try


        'Examine WallPerimeters
        '----------------------
        Try : J = -1 'set error index
            ' Examine_WallPerimeter3D receives PER and iPerOriginal as they stand after the
            ' perimeter deletions above.
            SZ = WP.GetUpperBound(0)
            For I = 0 To SZ
                'Pass values to check item
                Val = Examine_WallPerimeter3D(NN, NV, WP(I), PER, iOriginal, iOriginalV, iPerOriginal)
                If Val = True Then
                    J = J + 1
                    ReDim Preserve Ierror(J)
                    Ierror(J) = I
                End If
            Next I

            If J >= 0 Then
                Array.Sort(Ierror)
                For K = Ierror.GetUpperBound(0) To 0 Step -1
                    Delete_WallPerimeter3D(WP, Ierror(K))
                Next K
                'Rechange original index
                For K = Ierror.GetUpperBound(0) To 0 Step -1
                    For M = 0 To iWallOriginal.GetUpperBound(0)
                        If M = Ierror(K) Then
                            Array_RemoveItem(iWallOriginal, M)
                            Exit For
                        End If
                    Next M
                Next K
            End If
        Catch ex As Exception : End Try

        'Examine Wales
        '-------------
        Try : J = -1 'set error index
            ' Wales are checked against WP and iWallOriginal after the wall perimeter deletions,
            ' so references to removed wall perimeters no longer match.
            SZ = WLS.GetUpperBound(0)
            For I = 0 To SZ
                'Pass values to check item
                Val = Examine_WaleSegment3D(NN, NV, WLS(I), iOriginal, iOriginalV, iWallOriginal, WP)
                If Val = True Then
                    J = J + 1
                    ReDim Preserve Ierror(J)
                    Ierror(J) = I
                End If
            Next I

            If J >= 0 Then
                Array.Sort(Ierror)
                For K = Ierror.GetUpperBound(0) To 0 Step -1
                    Delete_WaleSegment3D(WLS, Ierror(K))
                Next K
                'Rechange original index
                For K = Ierror.GetUpperBound(0) To 0 Step -1
                    For M = 0 To iWaleOriginal.GetUpperBound(0)
                        If M = Ierror(K) Then
                            Array_RemoveItem(iWaleOriginal, M)
                            Exit For
                        End If
                    Next M
                Next K
            End If
        Catch ex As Exception : End Try

        'Examine Anchors
        '-------------
        Try : J = -1 'set error index
            ' No map is trimmed after the anchor deletions, because no later section receives an
            ' anchor map.
            SZ = Anchors3D.GetUpperBound(0)
            For I = 0 To SZ
                'Pass values to check item
                Val = Examine_Anchor3D(NN, NV, Anchors3D(I), iOriginal, iOriginalV, iWallOriginal, iWaleOriginal)
                If Val = True Then
                    J = J + 1
                    ReDim Preserve Ierror(J)
                    Ierror(J) = I
                End If
            Next I

            If J >= 0 Then
                Array.Sort(Ierror)
                For K = Ierror.GetUpperBound(0) To 0 Step -1
                    Delete_Anchor3D(Anchors3D, Ierror(K))
                Next K
            End If
        Catch ex As Exception : End Try

        'Examine Slabs
        '-------------
        Try : J = -1 'set error index
            ' This is the last section. It gets iPerOriginal and iSurOriginal after both have been
            ' trimmed above.
            SZ = Slabs3D.GetUpperBound(0)
            For I = 0 To SZ
                'Pass values to check item
                Val = Examine_Slab3D(NN, NV, Slabs3D(I), iOriginal, iOriginalV, iPerOriginal, iSurOriginal)
                If Val = True Then
                    J = J + 1
                    ReDim Preserve Ierror(J)
                    Ierror(J) = I
                End If
            Next I

            If J >= 0 Then
                Array.Sort(Ierror)
                For K = Ierror.GetUpperBound(0) To 0 Step -1
                    Delete_Slab3D(Slabs3D, Ierror(K))
                Next K
            End If
        Catch ex As Exception : End Try


    End Sub

    ''' <summary>
    ''' Builds one identity map per collection from the module arrays; for example, five perimeters
    ''' give {0,1,2,3,4}. It must run before anything is deleted, since the maps record positions as
    ''' they were then. A collection that is Nothing makes GetUpperBound throw and leaves its map as
    ''' passed in. A zero-length collection gets ReDim to -1, which is an empty map.
    ''' </summary>
    Public Sub Examine3D_PassOriginalIndexes(ByRef iOriginal() As Integer, ByRef iOriginalV() As Integer,
                                             ByRef iPerOriginal() As Integer, ByRef iSurOriginal() As Integer, ByRef iWallPerOriginal() As Integer, ByRef iWalesOriginal() As Integer)

        Dim I, SZ As Integer

        'SumUp Nodes
        '-----------
        Try : SZ = NODES.GetUpperBound(0)
            ReDim iOriginal(SZ)
            For I = 0 To SZ
                iOriginal(I) = I
            Next I
        Catch ex As Exception : End Try

        'SumUp Variant Nodes
        '-------------------
        Try : SZ = NODES_VAR.GetUpperBound(0)
            ReDim iOriginalV(SZ)
            For I = 0 To SZ
                iOriginalV(I) = I
            Next I
        Catch ex As Exception : End Try

        'SumUp Perimeters 
        '----------------
        Try : SZ = Perimeters3D.GetUpperBound(0)
            ReDim iPerOriginal(SZ)
            For I = 0 To SZ
                iPerOriginal(I) = I
            Next I
        Catch ex As Exception : End Try

        'SumUp Surfaces
        '--------------
        Try : SZ = Surfaces3D.GetUpperBound(0)
            ReDim iSurOriginal(SZ)
            For I = 0 To SZ
                iSurOriginal(I) = I
            Next I
        Catch ex As Exception : End Try

        'SumUp WallPerimeters
        '--------------------
        Try : SZ = WallPerimeters.GetUpperBound(0)
            ReDim iWallPerOriginal(SZ)
            For I = 0 To SZ
                iWallPerOriginal(I) = I
            Next I
        Catch ex As Exception : End Try

        'SumUp Wale Segments
        '--------------------
        Try : SZ = WaleSegments.GetUpperBound(0)
            ReDim iWalesOriginal(SZ)
            For I = 0 To SZ
                iWalesOriginal(I) = I
            Next I
        Catch ex As Exception : End Try


    End Sub

#Region "Data Handling"

    'Data Handling
    '=============

    Public Sub Call3D_ItemDelete(ByRef nType As Integer, ByRef n As Integer)

        ' The maps are declared without size, so a map whose collection is Nothing stays Nothing
        ' after Examine3D_PassOriginalIndexes.
        Dim iOriginal(), iOriginalV(), iPerOriginal(), iSurOriginal(), iWallOriginal(), iWaleOriginal() As Integer

        'Call 3D Items delete function
        '-----------------------------

        'PassOriginal Indexes to refer
        '-----------------------------
        Examine3D_PassOriginalIndexes(iOriginal, iOriginalV, iPerOriginal, iSurOriginal, iWallOriginal, iWaleOriginal)

        Try
            ' Deleting the item and removing position n from its map must go together. For
            ' example, deleting node 2 of five turns iOriginal into {0,1,3,4}. A stored reference
            ' to old node 3 then becomes 2, and one to node 2 finds no match and is dropped.
            Select Case nType
                Case 0 're NODES
                    Delete_Nodes3d(NODES, n)
                    Array_RemoveItem(iOriginal, n)
                Case 1 're VARIANT NODES
                    Delete_NodesVar3d(NODES_VAR, n)
                    Array_RemoveItem(iOriginalV, n)
                Case 2 're PERIMETERS
                    Delete_Perimeter(Perimeters3D, n)
                    Array_RemoveItem(iPerOriginal, n)
                Case 3 're SURFACES
                    Delete_Surface3D(Surfaces3D, n)
                    Array_RemoveItem(iSurOriginal, n)
                Case 4 're WALLPERIMETER
                    Delete_WallPerimeter3D(WallPerimeters, n)
                    Array_RemoveItem(iWallOriginal, n)
                Case 5 're WALE SEGMENTS
                    Delete_WaleSegment3D(WaleSegments, n)
                    Array_RemoveItem(iWaleOriginal, n)
                Case 6 're ANCHORS 3D
                    ' Anchors, struts and slabs have no map here, so deleting one shifts later
                    ' items of that kind without any reference repair.
                    Delete_Anchor3D(Anchors3D, n)
                Case 7 're STRUTS
                    Delete_Strut3D(Struts3D, n)
                Case 8 're SLABS
                    Delete_Slab3D(Slabs3D, n)
            End Select

        Catch ex As Exception
        End Try

        'Correct 
        Try : Examine3D_Items(NODES, NODES_VAR, iOriginal, iOriginalV, iPerOriginal, iWallOriginal, iSurOriginal, iWaleOriginal, Perimeters3D, Surfaces3D, Struts3D, WallPerimeters, WaleSegments)
        Catch ex As Exception : End Try

    End Sub

#End Region


#Region "NODES"

    'NODES
    '#####
    'Data Handling
    '=============
    Public Sub Copy_Node3D(ByRef N1 As NODE, ByRef N2 As NODE)
        N2 = N1
    End Sub

    ''' <summary>
    ''' Shifts every node after position n down one slot, then cuts the last slot. It touches no
    ''' index map; Call3D_ItemDelete updates the map itself.
    ''' </summary>
    Public Sub Delete_Nodes3d(ByRef NN() As NODE, ByRef n As Integer)

        'Remove node from node list
        '--------------------------
        Dim I, newN, SZ, K, M As Integer


        Try : SZ = NN.GetUpperBound(0)



            ' GetUpperBound gives -1 for a zero-length array. A Nothing array throws instead, and
            ' the Catch leaves it as it is.
            If SZ < 0 Then : Exit Sub : End If 'No Items to Delete
            If n < 0 Then : Exit Sub : End If 'Erroneous node id
            If SZ = 0 Then
                ' When a single element remains, the array itself becomes Nothing rather than
                ' zero-length, for any n >= 0.
                NN = Nothing ' node will be Deleted
                Exit Sub
            End If
            If n = SZ Then  'Last node: just drop it
                'no reduance will be required
                ReDim Preserve NN(SZ - 1)
                Exit Sub
            End If


            'Reduce all latter nodes by 1 Row
            For I = n To SZ - 1
                ' For example, removing n = 1 from {A,B,C,D} moves C to 1 and D to 2, and the
                ' resize then gives {A,C,D}.
                Copy_Node3D(NN(I + 1), NN(I))
            Next I
            'Resize
            ReDim Preserve NN(SZ - 1)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Copies Name, X and Y directly, but copies Z element by element. Because ReDim Preserve
    ''' allocates a new array, N2 ends up with its own Z instead of a reference to N1's.
    ''' </summary>
    Public Sub Copy_NodeVar3D(ByRef N1 As NODE_VAR, ByRef N2 As NODE_VAR)
        N2.Name = N1.Name
        N2.X = N1.X
        N2.Y = N1.Y
        'Dynamic Array
        Try
            Dim I, SZ As Integer
            SZ = N1.Z.GetUpperBound(0)
            ReDim Preserve N2.Z(SZ)
            For I = 0 To SZ
                N2.Z(I) = N1.Z(I)
            Next I
        Catch ex As Exception
            ' N1.Z being Nothing makes GetUpperBound throw, so the copy carries the missing Z over
            ' as Nothing.
            N2.Z = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same shift-and-shrink as Delete_Nodes3d, but moves each later variant node with
    ''' Copy_NodeVar3D so its Z array is rebuilt rather than shared.
    ''' </summary>
    Public Sub Delete_NodesVar3d(ByRef NN() As NODE_VAR, ByRef n As Integer)

        'Remove node from node list
        '--------------------------

        Dim I, newN, SZ, K, M As Integer

        Try : SZ = NN.GetUpperBound(0)


            If SZ < 0 Then : Exit Sub : End If 'No Items to Delete
            If n < 0 Then : Exit Sub : End If 'Erroneous node id
            If SZ = 0 Then
                NN = Nothing ' node will be Deleted
                Exit Sub
            End If
            If n = SZ Then  'Last node: just drop it
                'no reduance will be required
                ReDim Preserve NN(SZ - 1)
                Exit Sub
            End If


            'Reduce all latter nodes by 1 Row
            For I = n To SZ - 1
                Copy_NodeVar3D(NN(I + 1), NN(I))
            Next I
            'Resize
            ReDim Preserve NN(SZ - 1)
        Catch ex As Exception
        End Try

    End Sub


#End Region

#Region "Perimeters"

    'Examination
    '===========
    Public Function Examine_Perimeter3D(ByRef NN() As NODE,
                                         ByRef NV() As NODE_VAR,
                                         ByRef PER As Perimeter3D,
                                           ByRef iOriginal() As Integer,
                                           ByRef iOriginalV() As Integer) As Boolean

        Dim N, NV_count, I, IP, SZ, J, JR As Integer
        Dim Ierror() As Integer

        ' Val is the result, and True asks Examine3D_Items to delete the perimeter. It ends False
        ' once N1 could be read, even if every vertex was dropped. It is True only when reading N1
        ' throws, for example when N1 is Nothing.
        Dim Val As Boolean = True

        'Get Upper Bound of Node arrays
        Try : N = NN.GetUpperBound(0) : Catch ex As Exception : End Try
        Try : NV_count = NV.GetUpperBound(0) : Catch ex As Exception : End Try

        'Check Nodes
        '-----------
        Try : SZ = PER.N1.GetUpperBound(0)

            'Check N1 Array
            JR = -1
            ' Each vertex is looked up in the map for its kind: iOriginalV when IsVAR(I) is set,
            ' otherwise iOriginal. For example, with iOriginal = {0,1,3,4}, N1 = {1,3,2} maps 1 to
            ' 1 and 3 to 2. Old node 2 has no match, so that vertex is dropped, leaving {1,2}.
            For I = 0 To SZ
                If PER.IsVAR(I) = False Then

                    'Check N1 Array
                    Try : IP = iOriginal.GetUpperBound(0)
                        For J = 0 To IP
                            If iOriginal(J) = PER.N1(I) Then
                                PER.N1(I) = J
                                ' The GoTo skips the three lines below, which are what record a
                                ' vertex as missing.
                                GoTo NXN1
                            End If
                        Next J
                        JR = JR + 1
                        ReDim Preserve Ierror(JR)
                        Ierror(JR) = I
                    Catch ex As Exception : End Try

                Else
                    'Include variant into  N1 Array
                    Try : IP = iOriginalV.GetUpperBound(0)
                        For J = 0 To IP
                            If iOriginalV(J) = PER.N1(I) Then
                                PER.N1(I) = J
                                GoTo NXN1
                            End If
                        Next J
                        JR = JR + 1
                        ReDim Preserve Ierror(JR)
                        Ierror(JR) = I
                    Catch ex As Exception : End Try

                End If

NXN1:           Next I

            If JR >= 0 Then
                ' The same positions are removed from all three arrays, so IsVAR(I), N1(I) and
                ' OFF(I) still describe the same vertex.
                Array_RemoveItems(PER.IsVAR, Ierror)
                Array_RemoveItems(PER.N1, Ierror)
                Array_RemoveItems(PER.OFF, Ierror)
            End If


            Val = False

        Catch ex As Exception
            Val = True
        End Try

        'set return values
        '-----------------
        Return Val
    End Function

    'Data Handling
    '=============
    Public Sub Delete_Perimeter(ByRef PER() As Perimeter3D, ByRef n As Integer)

        'Remove perimeter from perimeter list
        '------------------------------------
        Dim I, J, K, newN, SZ, SZ1, SZ2 As Integer

        ' Uses the same shift-and-shrink as Delete_Nodes3d, moving each later perimeter down with
        ' Copy_Perimeter3D. Nothing and zero-length arrays are left unchanged, and a single
        ' perimeter turns the array into Nothing.
        Try : SZ = PER.GetUpperBound(0)

            If SZ < 0 Then : Exit Sub : End If 'No Items to Delete
            If n < 0 Then : Exit Sub : End If 'Erroneous perimeter id
            If SZ = 0 Then
                PER = Nothing ' perimeter will be Deleted
                Exit Sub
            End If
            If n = SZ Then  'Last perimeter: just drop it
                'no reduance will be required
                ReDim Preserve PER(SZ - 1)
                Exit Sub
            End If


            'Reduce all latter perimeters by 1 Row
            For I = n To SZ - 1
                Copy_Perimeter3D(PER(I + 1), PER(I))
            Next I
            'Resize
            ReDim Preserve PER(SZ - 1)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' All three per-vertex arrays are sized from PER1.N1, so PER1.OFF and PER1.IsVAR must be at
    ''' least as long as N1. If either is shorter, the loop throws and PER2 keeps a partial copy.
    ''' ReDim Preserve gives PER2 new arrays rather than PER1's.
    ''' </summary>
    Public Sub Copy_Perimeter3D(ByRef PER1 As Perimeter3D, ByRef PER2 As Perimeter3D)

        Dim I, J, SZ As Integer
        Dim SZ1, SZ2 As Integer

        SZ = -1
        Try
            PER2.Name = PER1.Name
            PER2.IsOpen = PER1.IsOpen

            'Dynamic Integer Array N1
            SZ = PER1.N1.GetUpperBound(0)
            ReDim Preserve PER2.N1(SZ)
            ReDim Preserve PER2.OFF(SZ)
            ReDim Preserve PER2.IsVAR(SZ)

            'Dynamic Double Array OFF
            For I = 0 To SZ
                PER2.N1(I) = PER1.N1(I)
                PER2.OFF(I) = PER1.OFF(I)
                PER2.IsVAR(I) = PER1.IsVAR(I)
            Next I

        Catch ex As Exception
        End Try

        ' A zero-length N1 (upper bound -1) clears the three arrays. If reading N1
        ' throws, SZ stays -1 and the arrays are cleared as well.
        Try : If SZ < 0 Then : PER2.N1 = Nothing : PER2.IsVAR = Nothing : PER2.OFF = Nothing : End If
        Catch ex As Exception : End Try

    End Sub

#End Region

#Region "Surfaces3D"

    'Examination
    '===========

    Public Function Examine_Surface3D(ByRef NN() As NODE,
                                      ByRef NV() As NODE_VAR,
                                      ByRef SUR As Surface3D,
                                             ByRef iOriginal() As Integer, ByRef iOriginalV() As Integer,
                                             ByRef iPerOriginal() As Integer) As Boolean

        Dim N, NV_count, I, IP, SZ, J, JR As Integer
        Dim Ierror() As Integer

        ' Val True asks for the surface to be deleted. Val_Fix and Val_Var record whether NFIX and
        ' NVAR could be read. Val_Per records whether the surface's perimeter index was found in
        ' iPerOriginal.
        Dim Val As Boolean = True
        Dim K1, K2 As Integer
        K1 = -1
        Dim Val_Fix, Val_Var, Val_Per As Boolean

        'Get Upper Bound of Node arrays
        Try : N = NN.GetUpperBound(0) : Catch ex As Exception : End Try
        Try : NV_count = NV.GetUpperBound(0) : Catch ex As Exception : End Try

        'Check Fixed Nodes
        '-----------------
        Try : SZ = SUR.NFIX.GetUpperBound(0)
            K1 = -1
            For I = 0 To SZ

                ' NFIX entries are remapped through iOriginal as in Examine_Perimeter3D, with
                ' misses collected in Ierror and removed afterwards. If the map is Nothing, the
                ' entry is left as it was.
                Try : IP = iOriginal.GetUpperBound(0)
                    For J = 0 To IP
                        If iOriginal(J) = SUR.NFIX(I) Then
                            SUR.NFIX(I) = J
                            GoTo NXN1Fix
                        End If
                    Next J
                    K1 = K1 + 1
                    ReDim Preserve Ierror(K1)
                    Ierror(K1) = I
                Catch ex As Exception : End Try
NXN1Fix:
            Next I

            If K1 >= 0 Then : Array_RemoveItems(SUR.NFIX, Ierror) : End If

            ' Val_Fix is set even if every fixed node was dropped; only an NFIX that cannot be
            ' read gives False.
            Val_Fix = True

        Catch ex As Exception
            Val_Fix = False
        End Try

        'Check Variant Nodes
        '-------------------
        Try : SZ = SUR.NVAR.GetUpperBound(0)
            ' K1 and Ierror are reused for variant nodes. ReDim Preserve restarts Ierror at the
            ' first miss, and with no miss K1 stays -1, so leftover fixed-node positions are never
            ' applied to NVAR.
            K1 = -1
            For I = 0 To SZ
                Try : IP = iOriginalV.GetUpperBound(0)
                    For J = 0 To IP
                        If iOriginalV(J) = SUR.NVAR(I) Then
                            SUR.NVAR(I) = J
                            GoTo NXN1Var
                        End If
                    Next J
                    K1 = K1 + 1
                    ReDim Preserve Ierror(K1)
                    Ierror(K1) = I
                Catch ex As Exception : End Try
NXN1Var:

            Next I
            If K1 >= 0 Then : Array_RemoveItems(SUR.NVAR, Ierror) : End If

            Val_Var = True
        Catch ex As Exception
            Val_Var = False
        End Try

        'Check PERIMETER
        '---------------
        Try : SZ = SUR.iPER
            ' For example, if iPER = 3 after perimeter 1 was deleted, iPerOriginal is {0,2,3}. The
            ' match is at I = 2, so iPER becomes 2.
            IP = iPerOriginal.GetUpperBound(0)
            For I = 0 To IP
                If SZ = iPerOriginal(I) Then
                    SUR.iPER = I
                    GoTo NXNPer
                End If

            Next I
            ' This is reached only when no map entry matches. The throw routes a removed
            ' perimeter, like a Nothing map, into the Catch below.
            Throw New System.Exception
NXNPer:
            Val_Per = True

        Catch ex As Exception
            Val_Per = False
            ' A surface whose perimeter is gone falls back to not using a perimeter, with index 0,
            ' and relies on its node arrays from then on.
            SUR.UsePerimeter = False
            SUR.iPER = 0
        End Try

        'Surface Existance
        If (Val_Fix = False) And (Val_Var = False) And (Val_Per = False) Then
            ' The surface is deleted when nothing is left to define it: neither node array could
            ' be read and no perimeter was found.
            Val = True
        Else
            Val = False
        End If
        ' A surface that still has its perimeter but does not use it is deleted as well when
        ' neither node array could be read. One that does use its perimeter survives even with
        ' unreadable node arrays.
        If (Val_Per = True) And (SUR.UsePerimeter = False) Then : If (Val_Fix = False) And (Val_Var = False) Then : Val = True : End If : End If

        'set return values
        '-----------------
        Return Val
    End Function

#End Region

#Region "Slabs"

#End Region

#End Region

End Module
