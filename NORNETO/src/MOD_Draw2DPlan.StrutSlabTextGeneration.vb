' Keeps the 3D anchor, strut and slab arrays in order and turns the model into phase-tagged text
' for 3D display. Each Delete routine removes one entry by shifting later entries down with the
' matching Copy routine and then shrinking the array. The Examine functions look a strut's or
' slab's references up in lists of original indices. Generate3DText writes one stage, MyN, by
' appending the text of each active element in a fixed order, numbering items with one running
' counter. GEN3D_MaxNoOfStages reports the highest stage index found across the module-level
' collections.
Option Strict Off
Option Explicit On
Imports System.Math
Imports Microsoft.Office.Interop

Partial Module MOD_Draw2DPlan

    ''' <summary>
    ''' Removes entry n by copying each later entry one slot down with Copy_Anchor3D and then
    ''' dropping the last slot. An array that is Nothing is left alone, because GetUpperBound throws
    ''' and iupper becomes -1; a negative n changes nothing. With entries 0..3 and n=1, entries 2
    ''' and 3 move to slots 1 and 2 and the array ends at bound 2.
    ''' </summary>
    Public Sub Delete_Anchor3D(ByRef A3D() As Anchor3D, ByRef n As Integer)
        Dim i As Integer, iupper As Integer, ubu As Integer
        Try
            iupper = A3D.GetUpperBound(0)
        Catch ex As Exception
            iupper = -1
        End Try
        If iupper >= 0 Then
            If n >= 0 Then
                ' With a single entry, any non-negative n empties the array by setting it to
                ' Nothing rather than leaving a zero-length array.
                If iupper = 0 Then
                    'erase the array
                    A3D = Nothing
                Else
                    ' Removing the last entry needs no copying, since ReDim Preserve simply drops
                    ' it.
                    If n = iupper Then
                        ReDim Preserve A3D(iupper - 1)
                    Else
                        'copy next entries on top of current ones
                        For i = n To iupper - 1
                            Copy_Anchor3D(A3D(i + 1), A3D(i))
                        Next
                        ReDim Preserve A3D(iupper - 1)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns False only when both strut ends are found in the matching list: N1 and N2 are looked
    ''' up in iOriginal for node ends, or in iWaleOriginal for wale ends when UseWaleN1 or UseWaleN2
    ''' is set. If the first end is missing, the code jumps straight to S_1 with True, so the second
    ''' end is never checked. A list that is Nothing throws on GetUpperBound, and the catch also
    ''' yields True. iOriginalV and iWallPerOriginal are not read.
    ''' </summary>
    Public Function Examine_Strut3D(ByRef NN() As NODE, ByRef NV() As NODE_VAR, ByRef A3D As Strut3D _
                                    , ByRef iOriginal() As Integer, ByRef iOriginalV() As Integer, ByRef iWallPerOriginal() As Integer, ByRef iWaleOriginal() As Integer) As Boolean

        Dim i As Integer, iup As Integer, ibu As Integer, iuc As Integer, ibn As Integer, ibv As Integer
        Examine_Strut3D = True

        Try
            ibn = NN.GetUpperBound(0)
        Catch ex As Exception
        End Try
        Try
            ibv = NV.GetUpperBound(0)
        Catch ex As Exception
        End Try

        'node 1
        If A3D.UseWaleN1 = False Then
            Try
                iuc = iOriginal.GetUpperBound(0)
                For i = 0 To iuc
                    If iOriginal(i) = A3D.N1 Then
                        A3D.N1 = iOriginal(i)
                        Examine_Strut3D = False
                        ' The first end was found, so the check continues with the second end at
                        ' S_0.
                        GoTo S_0
                    End If
                Next i
                Examine_Strut3D = True
            Catch ex As Exception
                Examine_Strut3D = True
            End Try
        Else
            Try
                iuc = iWaleOriginal.GetUpperBound(0)
                For i = 0 To iuc
                    If iWaleOriginal(i) = A3D.N1 Then
                        ' For a wale end, the matched value is stored in WL1_Index instead of N1.
                        A3D.WL1_Index = iWaleOriginal(i)
                        Examine_Strut3D = False
                        GoTo S_0
                    End If
                Next i
                Examine_Strut3D = True
            Catch ex As Exception
                Examine_Strut3D = True
            End Try
        End If
        ' Reached only when the first end was not found, so the second-end check is skipped and
        ' the result stays True.
        GoTo S_1
S_0:
        'node 2
        If A3D.UseWaleN2 = False Then
            Try
                iuc = iOriginal.GetUpperBound(0)
                For i = 0 To iuc
                    If iOriginal(i) = A3D.N2 Then
                        A3D.N2 = iOriginal(i)
                        Examine_Strut3D = False
                        GoTo S_1
                    End If
                Next i
                Examine_Strut3D = True
            Catch ex As Exception
                Examine_Strut3D = True
            End Try
        Else
            Try
                iuc = iWaleOriginal.GetUpperBound(0)
                For i = 0 To iuc
                    If iWaleOriginal(i) = A3D.N2 Then
                        ' As with the first end, a matched wale end updates WL2_Index and leaves
                        ' N2 as it was.
                        A3D.WL2_Index = iWaleOriginal(i)
                        Examine_Strut3D = False
                        GoTo S_1
                    End If
                Next i
                Examine_Strut3D = True
            Catch ex As Exception
                Examine_Strut3D = True
            End Try
        End If

S_1:

    End Function
    ''' <summary>
    ''' Copies A1 into A2. A2's IsActive array is first resized to A1's bound and filled entry by
    ''' entry, or cleared when A1 has no array, and then the whole value is assigned. The Try around
    ''' the clear swallows any error raised by setting that field.
    ''' </summary>
    Public Sub Copy_Strut3D(ByRef A1 As Strut3D, ByRef A2 As Strut3D)

        Dim i As Integer, iu As Integer
        Try
            iu = A1.IsActive.GetUpperBound(0)
        Catch ex As Exception
            iu = -1
        End Try
        If iu >= 0 Then
            ReDim Preserve A2.IsActive(iu)
            For i = 0 To iu
                A2.IsActive(i) = A1.IsActive(i)
            Next i
        Else
            Try
                A2.IsActive = Nothing
            Catch ex As Exception
            End Try
        End If
        A2 = A1
    End Sub
    ''' <summary>
    ''' Uses the same removal scheme as Delete_Anchor3D but shifts entries with Copy_Strut3D; a
    ''' Nothing array or a negative n leaves everything unchanged.
    ''' </summary>
    Public Sub Delete_Strut3D(ByRef A3D() As Strut3D, ByRef n As Integer)
        Dim i As Integer, iupper As Integer, ubu As Integer
        Try
            iupper = A3D.GetUpperBound(0)
        Catch ex As Exception
            iupper = -1
        End Try
        If iupper >= 0 Then
            If n >= 0 Then
                If iupper = 0 Then
                    'erase the array
                    A3D = Nothing
                Else
                    If n = iupper Then
                        ReDim Preserve A3D(iupper - 1)
                    Else
                        'copy next entries on top of current ones
                        For i = n To iupper - 1
                            Copy_Strut3D(A3D(i + 1), A3D(i))
                        Next
                        ReDim Preserve A3D(iupper - 1)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Remaps a slab's reference to a position in an original-index list. Type 0 looks up PER_Index
    ''' in iPerOriginal, and any other Type looks up SUR_Index in iSurOriginal. On a match, the
    ''' index is replaced by the position where it was found and the result is False; for example,
    ''' PER_Index 7 with iPerOriginal {3, 7, 9} becomes 1. No match, or a list that is Nothing,
    ''' leaves the index unchanged and returns True.
    ''' </summary>
    Public Function Examine_Slab3D(ByRef NN() As NODE, ByRef NV() As NODE_VAR, ByRef A3D As Slab3D _
                                    , ByRef iOriginal() As Integer, ByRef iOriginalV() As Integer, ByRef iPerOriginal() As Integer, ByRef iSurOriginal() As Integer) As Boolean

        Dim i As Integer, iup As Integer, ibu As Integer, iuc As Integer, ibn As Integer, ibv As Integer
        Examine_Slab3D = True

        Try
            ibn = NN.GetUpperBound(0)
        Catch ex As Exception
        End Try
        Try
            ibv = NV.GetUpperBound(0)
        Catch ex As Exception
        End Try

        If A3D.Type = 0 Then
            Try
                iuc = iPerOriginal.GetUpperBound(0)
                For i = 0 To iuc
                    If A3D.PER_Index = iPerOriginal(i) Then
                        A3D.PER_Index = i
                        Examine_Slab3D = False
                        GoTo S_0
                    End If
                Next i
                Examine_Slab3D = True
            Catch ex As Exception
                Examine_Slab3D = True
            End Try
        Else
            Try
                iuc = iSurOriginal.GetUpperBound(0)
                For i = 0 To iuc
                    If A3D.SUR_Index = iSurOriginal(i) Then
                        A3D.SUR_Index = i
                        Examine_Slab3D = False
                        GoTo S_0
                    End If
                Next i
                Examine_Slab3D = True
            Catch ex As Exception
                Examine_Slab3D = True
            End Try
        End If
S_0:
    End Function
    ''' <summary>
    ''' Follows the same steps as Copy_Strut3D: it resizes and fills A2's IsActive array from A1's,
    ''' or clears it, and then assigns the whole value.
    ''' </summary>
    Public Sub Copy_Slab3D(ByRef A1 As Slab3D, ByRef A2 As Slab3D)

        Dim i As Integer, iu As Integer
        Try
            iu = A1.IsActive.GetUpperBound(0)
        Catch ex As Exception
            iu = -1
        End Try
        If iu >= 0 Then
            ReDim Preserve A2.IsActive(iu)
            For i = 0 To iu
                A2.IsActive(i) = A1.IsActive(i)
            Next i
        Else
            Try
                A2.IsActive = Nothing
            Catch ex As Exception
            End Try
        End If
        A2 = A1
    End Sub
    ''' <summary>
    ''' Uses the same removal scheme as Delete_Anchor3D, shifting entries down with Copy_Slab3D.
    ''' </summary>
    Public Sub Delete_Slab3D(ByRef A3D() As Slab3D, ByRef n As Integer)
        Dim i As Integer, iupper As Integer, ubu As Integer
        Try
            iupper = A3D.GetUpperBound(0)
        Catch ex As Exception
            iupper = -1
        End Try
        If iupper >= 0 Then
            If n >= 0 Then
                If iupper = 0 Then
                    'erase the array
                    A3D = Nothing
                Else
                    If n = iupper Then
                        ReDim Preserve A3D(iupper - 1)
                    Else
                        'copy next entries on top of current ones
                        For i = n To iupper - 1
                            Copy_Slab3D(A3D(i + 1), A3D(i))
                        Next
                        ReDim Preserve A3D(iupper - 1)
                    End If
                End If
            End If
        End If
    End Sub
    'OK
    Public Function Generate3DText(ByRef MyN As Integer, ByRef NN() As NODE, ByRef NV() As NODE_VAR, ByRef WP() As WallPerimeter _
                                   , ByRef SUR() As Surface3D, ByRef PER() As Perimeter3D _
                                   , ByRef STR3D() As Strut3D, ByVal ANCH3D() As Anchor3D, ByRef SLB3D() As Slab3D, ByRef WL3D() As WaleSegment, ByRef DS() As DesignSection) As String

        ' Builds the text for stage MyN between the "#STARTPHASE MyN" and "#ENDPHASE MyN" markers,
        ' appending items in a fixed order: natural surfaces, other non-excavation surfaces,
        ' excavations, wall perimeters, wales, anchors, struts, slabs, buildings and footings.
        ' Each category runs in its own Try, so an error stops the rest of that category while
        ' later categories are still written. The function value starts as Nothing, which VB
        ' concatenation treats as an empty string.
        Dim i As Integer, ss As String, phase As String, bIsActive As Boolean
        Dim ix As Integer, ix1 As Integer
        ' Running item number shared by all categories. It is incremented before each emitted
        ' surface, wall perimeter, wale, anchor, building and footing, so the first item gets 0
        ' and numbers rise across the whole phase. Struts and slabs receive the current value
        ' without incrementing it.
        Dim isur As Integer = -1
        ' The unit system is taken from the first design section, so DS must have at least one
        ' entry or this line throws before any text is built.
        Dim Iunits As Integer = DS(0).ProjectInfo.UnitSystem

        phase = "#STARTPHASE " & MyN & vbNewLine

        Generate3DText = Generate3DText & phase

        'MATERIAL SET NEEDS TO BE INTERPRETED IN EACH GRAPHIC PROGRAMM      
        If MyN = 0 Then
            ss = SetCameraFromMyWall(WP(0), ";")
            Generate3DText = Generate3DText & ss
        End If
        Generate3DText = Generate3DText & vbNewLine

        Try
            ix = SUR.GetUpperBound(0)
        Catch ex As Exception
            ix = -1
        End Try
        Dim free_water As Double
        Dim lwp_index As Integer
        ' DRAW MATERIAL
        Try
            For i = 0 To SUR.GetUpperBound(0)
                If SUR(i).IsActive Is Nothing Then Continue For
                ' Clamps the stage to the last one the surface defines, so a surface keeps its
                ' last state in later phases; with IsActive bounds 0..3 and MyN=5, stage 3 is
                ' used. Surfaces without an IsActive array are skipped in all three surface loops.
                ix1 = Min(MyN, SUR(i).IsActive.GetUpperBound(0))
                If SUR(i).IsNatural And SUR(i).IsActive(ix1) = True Then
                    isur = isur + 1
                    ss = GEN3D_Topographical(ix1, isur.ToString(), NN, NV, SUR(i), PER)
                    Generate3DText = Generate3DText & ss
                    Generate3DText = Generate3DText & vbNewLine
                End If
            Next i
        Catch ex As Exception
        End Try
        Try
            For i = 0 To SUR.GetUpperBound(0)
                If SUR(i).IsActive Is Nothing Then Continue For
                ix1 = Min(MyN, SUR(i).IsActive.GetUpperBound(0))
                If SUR(i).IsNatural = False And SUR(i).IsActive(ix1) = True And SUR(i).IsExcavation = False Then
                    isur = isur + 1
                    ss = GEN3D_Topographical(ix1, isur.ToString(), NN, NV, SUR(i), PER)
                    Generate3DText = Generate3DText & ss
                    Generate3DText = Generate3DText & vbNewLine
                End If
            Next i
        Catch ex As Exception
        End Try
        Try
            For i = 0 To SUR.GetUpperBound(0)
                If SUR(i).IsActive Is Nothing Then Continue For
                ix1 = Min(MyN, SUR(i).IsActive.GetUpperBound(0))
                If SUR(i).IsNatural = False And SUR(i).IsExcavation = True And SUR(i).IsActive(ix1) = True Then
                    isur = isur + 1

                    Try
                        ' Reset for each excavation, so a failed lookup below leaves an offset of
                        ' 0 instead of the previous excavation's value.
                        free_water = 0
                        If SUR(i).WP_Index >= 0 Then
                            ' A WP_Index past the end is clamped to the last wall perimeter; a
                            ' negative index means no wall and no offset. The offset comes from
                            ' the wall that this wall perimeter points to inside its design
                            ' section.
                            lwp_index = WP(Min(SUR(i).WP_Index, WP.GetUpperBound(0))).W_Index
                            free_water = WallOffset_forExcavation(DesignSections(WP(Min(SUR(i).WP_Index, WP.GetUpperBound(0))).DS_Index).MyWall(lwp_index), Iunits)
                        End If
                    Catch ex As Exception
                    End Try

                    ss = GEN3D_VerticalCut(ix1, isur.ToString(), NN, NV, SUR(i), PER, free_water)
                    Generate3DText = Generate3DText & ss
                    Generate3DText = Generate3DText & vbNewLine
                End If
            Next i
        Catch ex As Exception
        End Try

        'Wall Perimeters
        Try
            For i = 0 To WP.GetUpperBound(0)
                ' Only a user-controlled perimeter follows its per-stage IsActive flags, with the
                ' stage clamped. Otherwise it is drawn in every phase, and MyN is passed on
                ' unclamped.
                If WP(i).UserActive Then
                    ix1 = Min(MyN, WP(i).IsActive.GetUpperBound(0))
                    bIsActive = WP(i).IsActive(ix1)
                Else
                    ix1 = MyN
                    bIsActive = True
                End If
                If bIsActive Then
                    isur = isur + 1
                    ss = GEN3D_WallPerimeter(ix1, isur, WP(i), NN, DS, Iunits)
                    Generate3DText = Generate3DText & ss
                    Generate3DText = Generate3DText & vbNewLine
                End If
            Next
        Catch ex As Exception
        End Try

        'create wales and supports
        Try
            For i = 0 To WL3D.GetUpperBound(0)
                ' GEN3D_waleIsactive decides whether the wale is drawn. The wale sections come
                ' from the module-level WaleSections rather than from a parameter.
                bIsActive = GEN3D_waleIsactive(MyN, WL3D(i), WP)
                If bIsActive Then
                    ss = ""
                    isur = isur + 1
                    ss = GEN3D_Wale3D(MyN, isur, WL3D(i), WaleSections, NN, NV, WP, DS, Iunits, PER)
                    Generate3DText = Generate3DText & ss & vbNewLine
                End If
            Next
        Catch ex As Exception
        End Try

        Try
            For i = 0 To ANCH3D.GetUpperBound(0)
                ' Anchors and struts both use GEN3D_SupportIsActive, which also receives the wales
                ' and wall perimeters.
                bIsActive = GEN3D_SupportIsActive(MyN, ANCH3D(i), WP, WL3D, DS)
                If bIsActive Then
                    isur = isur + 1
                    ss = GEN3D_Anchor3D(MyN, isur, ANCH3D(i), NN, DS, WP, WL3D, Iunits, PER, NV)
                    Generate3DText = Generate3DText & ss
                    Generate3DText = Generate3DText & vbNewLine
                End If
            Next
        Catch ex As Exception
        End Try

        Try
            For i = 0 To STR3D.GetUpperBound(0)
                bIsActive = GEN3D_SupportIsActive(MyN, STR3D(i), WP, WL3D, DS)
                If bIsActive Then
                    ' isur is not incremented for struts, so each strut receives the number of the
                    ' last item emitted before it.
                    ss = GEN3D_Strut3D(MyN, isur, STR3D(i), NN, DS, WP, WL3D, Iunits, NV, PER)
                    Generate3DText = Generate3DText & ss
                    Generate3DText = Generate3DText & vbNewLine
                End If
            Next
        Catch ex As Exception
        End Try

        Try
            For i = 0 To SLB3D.GetUpperBound(0)
                ss = ""
                ' Slab activity is not checked here. An empty string from GEN3D_Slab3D means there
                ' is nothing to write, and only non-empty text is appended with its line break.
                ss = GEN3D_Slab3D(MyN, isur, NN, NV, SLB3D(i), DS, PER, SUR, Iunits)
                If ss <> "" Then
                    Generate3DText = Generate3DText & ss
                    Generate3DText = Generate3DText & vbNewLine
                End If
            Next
        Catch ex As Exception
        End Try

        Try
            ' Buildings and Footings are module-level collections, not parameters, and their stage
            ' index is clamped the same way as for surfaces.
            For i = 0 To Buildings.GetUpperBound(0)
                ix = Min(MyN, Buildings(i).IsActive.GetUpperBound(0))
                If Buildings(i).IsActive(ix) Then
                    isur = isur + 1
                    ss = GEN3D_Building(ix, isur, Buildings(i))
                    Generate3DText = Generate3DText & ss
                    Generate3DText = Generate3DText & vbNewLine
                End If
            Next
        Catch ex As Exception
        End Try

        Try
            For i = 0 To Footings.GetUpperBound(0)
                ix = Min(MyN, Footings(i).IsActive.GetUpperBound(0))
                If Footings(i).IsActive(ix) Then
                    isur = isur + 1
                    ss = GEN3D_Footing(ix, isur, Footings(i))
                    ' Footing text is appended without the extra line break that the other
                    ' categories add.
                    Generate3DText = Generate3DText & ss
                End If
            Next
        Catch ex As Exception
        End Try

        ' The end marker is followed by a blank line, separating this phase from the next phase's
        ' text when the results are joined.
        Generate3DText = Generate3DText & "#ENDPHASE " & MyN & vbNewLine
        Generate3DText = Generate3DText & vbNewLine

    End Function
    ''' <summary>
    ''' Returns the highest stage index found across the module-level collections: node Z arrays,
    ''' the IsActive arrays of wall perimeters, anchors, struts, slabs and surfaces, and
    ''' design-section Stages. The result is an upper bound, not a count, so bounds 2 and 4 give 4.
    ''' It starts at 0, so with no data it is 0. A collection or inner array that is Nothing throws,
    ''' which ends that collection's scan but keeps the maximum found so far.
    ''' </summary>
    Public Function GEN3D_MaxNoOfStages() As Integer

        Dim imax As Integer, i As Integer
        Try
            imax = NODES_VAR.GetUpperBound(0)
            For i = 0 To imax
                GEN3D_MaxNoOfStages = Math.Max(GEN3D_MaxNoOfStages, NODES_VAR(i).Z.GetUpperBound(0))
            Next i
        Catch ex As Exception
        End Try
        Try
            imax = WallPerimeters.GetUpperBound(0)
            For i = 0 To imax
                GEN3D_MaxNoOfStages = Math.Max(GEN3D_MaxNoOfStages, WallPerimeters(i).IsActive.GetUpperBound(0))
            Next i
        Catch ex As Exception
        End Try
        Try
            imax = Anchors3D.GetUpperBound(0)
            For i = 0 To imax
                GEN3D_MaxNoOfStages = Math.Max(GEN3D_MaxNoOfStages, Anchors3D(i).IsActive.GetUpperBound(0))
            Next i
        Catch ex As Exception
        End Try
        Try
            imax = Struts3D.GetUpperBound(0)
            For i = 0 To imax
                GEN3D_MaxNoOfStages = Math.Max(GEN3D_MaxNoOfStages, Struts3D(i).IsActive.GetUpperBound(0))
            Next i
        Catch ex As Exception
        End Try
        Try
            imax = Slabs3D.GetUpperBound(0)
            For i = 0 To imax
                GEN3D_MaxNoOfStages = Math.Max(GEN3D_MaxNoOfStages, Slabs3D(i).IsActive.GetUpperBound(0))
            Next i
        Catch ex As Exception
        End Try
        Try
            imax = Surfaces3D.GetUpperBound(0)
            For i = 0 To imax
                GEN3D_MaxNoOfStages = Math.Max(GEN3D_MaxNoOfStages, Surfaces3D(i).IsActive.GetUpperBound(0))
            Next i
        Catch ex As Exception
        End Try
        Try
            imax = DesignSections.GetUpperBound(0)
            For i = 0 To imax
                GEN3D_MaxNoOfStages = Math.Max(GEN3D_MaxNoOfStages, DesignSections(i).Stages.GetUpperBound(0))
            Next i
        Catch ex As Exception
        End Try

    End Function

End Module
