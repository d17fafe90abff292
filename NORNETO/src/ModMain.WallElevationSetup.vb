' Builds the node elevations of a wall and sizes its per-node, per-stage result arrays.
' SetUpWallElevations and SetUpWallElevationsNoSupports first spread Nd+1 nodes evenly from a top
' to a bottom elevation into EL. They then move the nearest existing nodes onto stratum contacts,
' support elevations and boring layer elevations. When wall elements are used, they also insert
' wall-element points and put a node at the wall's own bottom. AssignSlabIndexToWall then maps
' each final node to a slab, and RedimensionWallParameters sizes the result arrays from the Nd
' current at call time. Find_iExc and Find_iSur return the node index at the lower and the higher
' ground surface beside the wall.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data.OleDb
Imports DeepEx
Imports DEEPEX_TOOLS0
Imports CBIOS
Imports System.IO.Path
Imports NORNETO.FreeFieldPressureForceClass
Imports NORNETO.BaseWallClass
Imports DevExpress

Partial Module ModMain


    ''' <summary>
    ''' Older variant that spreads nodes only over the wall's own Top and length L, with no
    ''' wall-element adjustment. It then runs the stratum, support and boring snapping in the same
    ''' order as the newer version. Every step moves existing nodes rather than adding new ones, so
    ''' Nd stays as it was on entry.
    ''' </summary>
    Public Sub SetUpWallElevations_OLD(ByRef MyWL As Wall, ByVal MySP() As Support, ByVal MyST() As Stage, ByVal MyB As Boring,
                                   ByVal Windex As Integer, ByRef DS As DesignSection)
        Dim iw, is_, ns, nst, isw, ni, [iS], i, j As Integer
        Dim Top, Bottom As Double
        Dim dy1, yS, yw, dy2 As Double
        'Perform Setup Wall Elevations according to the Wall.Top and Base and itipEl
        '------------------------------------------------------------------------------

        nst = MyST.GetUpperBound(0)
        Top = MyWL.Top
        Bottom = MyWL.Top - MyWL.L

        ' Every entry is overwritten by the loop below, so only the new size of Nd+1 entries
        ' matters here.
        ReDim Preserve MyWL.EL(0 To MyWL.Nd)


        For iw = 0 To MyWL.Nd
            ' Even spacing from the top downwards. With Top = 10, L = 20 and Nd = 10, EL becomes
            ' 10, 8, 6, ..., -10, so EL(0) is the top and EL(Nd) is the tip.
            MyWL.EL(iw) = Top - MyWL.L * iw / MyWL.Nd
        Next iw

        ' For wall type 7 the stem index is looked up on the evenly spaced nodes. It is not
        ' recomputed after the snapping below moves nodes.
        If MyWL.WallType = 7 Then 'RAKER STEM TIP ELEVATION
            ' The stem tip elevation is the y of the first point of the first raker entry plus the
            ' smaller of its Th and Tt.
            yw = DS.RT_Wal(0).y(0) + Math.Min(DS.RT_Wal(0).Th, DS.RT_Wal(0).Tt)
            MyWL.RT_Istem = Find_iAtEL(MyWL, yw)
        End If

        'First to Consider the strata. Make sure that there is a segment limit point at each layer contact.
        '-----------------------------------------------------------------------------------------

        For is_ = 0 To MyST.GetUpperBound(0)

            'Find The Point of Strata Contcats
            [iS] = MyST(is_).SurfaceL.GetUpperBound(0)
            ' Takes the y of the last point of this stage's left surface as the contact to place.
            yS = MyST(is_).SurfaceL([iS]).y

            For iw = 1 To MyWL.Nd
                ' Only a contact strictly inside a segment is handled, because a contact equal to
                ' a node already has one. The nearer end node is moved onto it. Example: EL(2) = 6
                ' and EL(3) = 4 with yS = 5.5 give dy1 = 0.5 and dy2 = 1.5, so EL(2) becomes 5.5.
                If (yS < MyWL.EL(iw - 1)) And (yS > MyWL.EL(iw)) Then
                    dy1 = Math.Abs(MyWL.EL(iw - 1) - yS)
                    dy2 = Math.Abs(yS - MyWL.EL(iw))

                    ' The top node is never moved here. If the contact is nearer EL(0) than EL(1),
                    ' neither node changes and that contact gets no node of its own. A tie (dy1 =
                    ' dy2) moves the lower node.
                    If (dy1 < dy2) And (iw - 1 > 0) Then
                        If iw - 1 > 0 Then
                            MyWL.EL(iw - 1) = yS
                        Else

                        End If
                    End If
                    If dy1 >= dy2 Then
                        MyWL.EL(iw) = yS
                    End If
                End If
                ' The search stops as soon as a node sits on the contact. Exact equality holds
                ' because the node was assigned yS itself.
                If MyWL.EL(iw) = yS Then Exit For
            Next iw
        Next is_

        ' The same snapping is repeated using the first point of each stage's right surface. It
        ' runs after the left pass, so a right contact can move a node that a left contact already
        ' placed.
        For is_ = 0 To MyST.GetUpperBound(0)
            'Find The Point of Strata Contcats
            [iS] = MyST(is_).SurfaceL.GetUpperBound(0)
            yS = MyST(is_).SurfaceR(0).y

            For iw = 1 To MyWL.Nd
                If (yS < MyWL.EL(iw - 1)) And (yS > MyWL.EL(iw)) Then
                    dy1 = Math.Abs(MyWL.EL(iw - 1) - yS)
                    dy2 = Math.Abs(yS - MyWL.EL(iw))
                    If (dy1 < dy2) And (iw - 1 > 0) Then
                        If iw - 1 > 0 Then
                            MyWL.EL(iw - 1) = yS
                        Else

                        End If
                    End If
                    If dy1 >= dy2 Then
                        MyWL.EL(iw) = yS
                    End If
                End If
                If MyWL.EL(iw) = yS Then Exit For
            Next iw
        Next is_

        Dim nSP As Integer

        nSP = MySP.GetUpperBound(0)

        ' One flag per support means each support is snapped to at most one node, even when its Z
        ' equals a node shared by two segments.
        Dim isCon(nSP) As Boolean
        ni = 1

        ' Segments are walked top to bottom. At most one support is snapped per segment, because
        ' the inner loop exits after its first match.
        For iw = 0 To MyWL.Nd - 1
            ' An exception inside a segment is swallowed and the walk continues with the next
            ' segment.
            Try
                For isw = 0 To nSP
                    ' A support counts when either of its two wall indices matches this wall.
                    If (MySP(isw).WallIndex = Windex) Or (MySP(isw).WallIndexEnd = Windex) Then
                        'Support is attached to Current Wall
                        If (MySP(isw).Z <= MyWL.EL(iw) And MySP(isw).Z >= MyWL.EL(iw + 1) And isCon(isw) = False) Then
                            'Con is between Wall
                            dy1 = Math.Abs(MyWL.EL(iw) - MySP(isw).Z)
                            dy2 = Math.Abs(MySP(isw).Z - MyWL.EL(iw + 1))

                            ' When the support is nearer the upper node, that node moves to Z. At
                            ' iw = 0 the top stays and EL(1) is moved instead, provided Z is below
                            ' the top. Example: top 10, EL(1) = 8 and a support at 9.5 put EL(1)
                            ' at 9.5. A support exactly at the top is marked connected and no node
                            ' moves.
                            If (dy1 <= dy2) Then
                                If iw > 0 Then MyWL.EL(iw) = MySP(isw).Z
                                If iw = 0 Then
                                    If MySP(isw).Z < MyWL.EL(iw) Then MyWL.EL(iw + 1) = MySP(isw).Z
                                End If
                                isCon(isw) = True
                                Exit For
                            End If
                            ' A support nearer the lower node moves that node, which is the tip
                            ' EL(Nd) when the support lies in the last segment.
                            If (dy1 > dy2) Then
                                MyWL.EL(iw + 1) = MySP(isw).Z
                                isCon(isw) = True
                                Exit For
                            End If
                        End If

                    End If
                Next isw
            Catch ex As Exception

            End Try
        Next iw

        'also make sure that there is an elevation for every Boring Layer
        '----------------------------------------------------------------

        For iw = 0 To MyWL.Nd - 1
            ' Boring elevations are matched in order, starting at MyB.EL(2). ni advances only
            ' after a match, so each one must be found in a segment at or below the previous
            ' match. Borings with a single layer are skipped.
            If MyB.Nlayers > 1 Then
                ' The test iw + 1 < Nd leaves out the last segment, so the tip is never moved to a
                ' boring elevation.
                If (ni < MyB.Nlayers And iw + 1 < MyWL.Nd) Then
                    ' Unlike the strata step, this can move the top node when a boring elevation
                    ' is nearer EL(0). Example: a segment from 6 to 4 with a boring elevation of 5
                    ' gives dy1 = dy2 = 1, so EL(iw) becomes 5.
                    If (MyB.EL(ni + 1) <= MyWL.EL(iw) And MyB.EL(ni + 1) > MyWL.EL(iw + 1)) Then
                        dy1 = Math.Abs(MyWL.EL(iw) - MyB.EL(ni + 1))

                        dy2 = Math.Abs(MyB.EL(ni + 1) - MyWL.EL(iw + 1))
                        If dy1 <= dy2 Then MyWL.EL(iw) = MyB.EL(ni + 1)
                        If dy1 > dy2 Then MyWL.EL(iw + 1) = MyB.EL(ni + 1)

                        ni += 1
                        If ni > MyB.Nlayers Then ni = MyB.Nlayers
                    End If
                End If
            End If
        Next iw


        ' Slab indices are rebuilt from the final EL, so this call has to follow every node move.
        AssignSlabIndexToWall(MyWL)


    End Sub

    ''' <summary>
    ''' Older variant with no strata or support snapping. It spaces the nodes evenly over Top and L,
    ''' snaps them to boring layer elevations and then assigns slab indices.
    ''' </summary>
    Public Sub SetUpWallElevationsNoSupports_OLD(ByRef MyWL As Wall, ByVal MyST() As Stage, ByVal MyB As Boring)
        Dim iw, ni, nst As Integer
        Dim Top, Bottom As Double
        Dim dy1, dy2 As Double
        'Perform Setup Wall Elevations according to the Wall.Top and Base and itipEl
        '------------------------------------------------------------------------------

        nst = MyST.GetUpperBound(0)
        Top = MyWL.Top
        Bottom = MyWL.Top - MyWL.L

        ReDim Preserve MyWL.EL(0 To MyWL.Nd)


        For iw = 0 To MyWL.Nd
            MyWL.EL(iw) = Top - MyWL.L * iw / MyWL.Nd
        Next iw

        'also make sure that there is an elevation for every Boring Layer
        '----------------------------------------------------------------
        ni = 1
        ' The loop runs to Nd, but the iw + 1 < Nd test keeps EL(iw + 1) inside the array.
        For iw = 0 To MyWL.Nd
            If MyB.Nlayers > 1 Then
                If (ni < MyB.Nlayers And iw + 1 < MyWL.Nd) Then
                    If (MyB.EL(ni + 1) <= MyWL.EL(iw) And MyB.EL(ni + 1) > MyWL.EL(iw + 1)) Then
                        dy1 = Math.Abs(MyWL.EL(iw) - MyB.EL(ni + 1))
                        dy2 = Math.Abs(MyB.EL(ni + 1) - MyWL.EL(iw + 1))
                        If dy1 <= dy2 Then MyWL.EL(iw) = MyB.EL(ni + 1)
                        If dy1 > dy2 Then MyWL.EL(iw + 1) = MyB.EL(ni + 1)

                        ni += 1
                        If ni > MyB.Nlayers Then ni = MyB.Nlayers
                    End If
                End If
            End If
        Next iw

        AssignSlabIndexToWall(MyWL)

    End Sub

    ''' <summary>
    ''' Optionally widens the node range to cover the wall elements, then snaps nodes to strata,
    ''' supports and boring layers by the same rules as the older version. Wall-element top points
    ''' are then inserted. When the nodes reach below the wall's own bottom, a node is placed
    ''' exactly at Top - L. Nd is read back from EL, so it can differ from its value on entry.
    ''' </summary>
    Public Sub SetUpWallElevations(ByRef MyWL As Wall, ByVal MySP() As Support, ByVal MyST() As Stage, ByVal MyB As Boring,
                                   ByVal Windex As Integer, ByRef DS As DesignSection, ByRef OptionIncludeWallElementsB As Boolean)
        Dim iw, is_, ns, nst, isw, ni, [iS], i, j As Integer
        Dim Top, Bottom As Double
        Dim dy1, yS, yw, dy2 As Double
        'Perform Setup Wall Elevations according to the Wall.Top and Base and itipEl
        '------------------------------------------------------------------------------

        nst = MyST.GetUpperBound(0)

        Dim TopCurrentStage As Double = MyWL.Top
        Dim TopToUse As Double = MyWL.Top
        Dim BotToUse As Double = MyWL.Top - MyWL.L
        Dim useWallElementsTopEL As Boolean = False

        'MODIICATION ADDED SEP 2014 TO CONSIDER WALL ELEMENTS
        If (OptionIncludeWallElementsB = True) Then
            ' If any wall-element lookup fails, the top falls back to the current wall top and the
            ' flag is cleared, so no wall-element points are inserted later. BotToUse stays at Top
            ' - L because it is assigned last.
            Try
                is_ = DS.WallElements.GetUpperBound(0)
                TopToUse = DS.WallElements(0).WallElementsTopEL(MyWL, DS.WallElements, Windex)
                ' The top is never lowered below the current top. Example: a wall top of 0 with a
                ' wall-element top of 2 gives 2, and with -1 gives 0.
                TopToUse = Math.Max(TopCurrentStage, TopToUse)
                useWallElementsTopEL = True
                BotToUse = DS.WallElements(0).WallElementsBotEL(MyWL, DS.WallElements, Windex)

            Catch ex As Exception
                TopToUse = TopCurrentStage
                useWallElementsTopEL = False
                'Do nothing. keep original TOP of the wall
            End Try
        End If

        Top = TopToUse
        Bottom = BotToUse

        ' Lused replaces L in the spacing, so nodes cover the wall-element extent. Example: Top 2,
        ' Bottom -12 and Nd 7 give a node every 2.
        Dim Lused As Double = Top - Bottom

        ReDim Preserve MyWL.EL(0 To MyWL.Nd)


        For iw = 0 To MyWL.Nd
            MyWL.EL(iw) = Top - Lused * iw / MyWL.Nd
        Next iw

        If MyWL.WallType = 7 Then 'RAKER STEM TIP ELEVATION
            yw = DS.RT_Wal(0).y(0) + Math.Min(DS.RT_Wal(0).Th, DS.RT_Wal(0).Tt)
            ' RT_Istem is found before snapping and point insertion, and nothing below recomputes
            ' it.
            MyWL.RT_Istem = Find_iAtEL(MyWL, yw)
        End If

        'First to Consider the strata. Make sure that there is a segment limit point at each layer contact.
        '-----------------------------------------------------------------------------------------

        For is_ = 0 To MyST.GetUpperBound(0)

            'Find The Point of Strata Contcats
            [iS] = MyST(is_).SurfaceL.GetUpperBound(0)
            yS = MyST(is_).SurfaceL([iS]).y

            For iw = 1 To MyWL.Nd
                If (yS < MyWL.EL(iw - 1)) And (yS > MyWL.EL(iw)) Then
                    dy1 = Math.Abs(MyWL.EL(iw - 1) - yS)
                    dy2 = Math.Abs(yS - MyWL.EL(iw))

                    If (dy1 < dy2) And (iw - 1 > 0) Then
                        If iw - 1 > 0 Then
                            MyWL.EL(iw - 1) = yS
                        Else

                        End If
                    End If
                    If dy1 >= dy2 Then
                        MyWL.EL(iw) = yS
                    End If
                End If
                If MyWL.EL(iw) = yS Then Exit For
            Next iw
        Next is_

        For is_ = 0 To MyST.GetUpperBound(0)
            'Find The Point of Strata Contcats
            [iS] = MyST(is_).SurfaceL.GetUpperBound(0)
            yS = MyST(is_).SurfaceR(0).y

            For iw = 1 To MyWL.Nd
                If (yS < MyWL.EL(iw - 1)) And (yS > MyWL.EL(iw)) Then
                    dy1 = Math.Abs(MyWL.EL(iw - 1) - yS)
                    dy2 = Math.Abs(yS - MyWL.EL(iw))
                    If (dy1 < dy2) And (iw - 1 > 0) Then
                        If iw - 1 > 0 Then
                            MyWL.EL(iw - 1) = yS
                        Else

                        End If
                    End If
                    If dy1 >= dy2 Then
                        MyWL.EL(iw) = yS
                    End If
                End If
                If MyWL.EL(iw) = yS Then Exit For
            Next iw
        Next is_

        Dim nSP As Integer

        nSP = MySP.GetUpperBound(0)

        ' As in the older version, each support is flagged once it has been snapped, so no support
        ' moves a second node.
        Dim isCon(nSP) As Boolean
        ni = 1

        For iw = 0 To MyWL.Nd - 1
            Try
                For isw = 0 To nSP
                    If (MySP(isw).WallIndex = Windex) Or (MySP(isw).WallIndexEnd = Windex) Then
                        'Support is attached to Current Wall
                        If (MySP(isw).Z <= MyWL.EL(iw) And MySP(isw).Z >= MyWL.EL(iw + 1) And isCon(isw) = False) Then
                            'Con is between Wall
                            dy1 = Math.Abs(MyWL.EL(iw) - MySP(isw).Z)
                            dy2 = Math.Abs(MySP(isw).Z - MyWL.EL(iw + 1))

                            If (dy1 <= dy2) Then
                                If iw > 0 Then MyWL.EL(iw) = MySP(isw).Z
                                If iw = 0 Then
                                    If MySP(isw).Z < MyWL.EL(iw) Then MyWL.EL(iw + 1) = MySP(isw).Z
                                End If
                                isCon(isw) = True
                                Exit For
                            End If
                            If (dy1 > dy2) Then
                                MyWL.EL(iw + 1) = MySP(isw).Z
                                isCon(isw) = True
                                Exit For
                            End If
                        End If

                    End If
                Next isw
            Catch ex As Exception

            End Try
        Next iw

        'also make sure that there is an elevation for every Boring Layer
        '----------------------------------------------------------------

        For iw = 0 To MyWL.Nd - 1
            If MyB.Nlayers > 1 Then
                If (ni < MyB.Nlayers And iw + 1 < MyWL.Nd) Then
                    ' Same boring rule as the older version: only one boring elevation is tried
                    ' per segment, and the last segment is skipped.
                    If (MyB.EL(ni + 1) <= MyWL.EL(iw) And MyB.EL(ni + 1) > MyWL.EL(iw + 1)) Then
                        dy1 = Math.Abs(MyWL.EL(iw) - MyB.EL(ni + 1))

                        dy2 = Math.Abs(MyB.EL(ni + 1) - MyWL.EL(iw + 1))
                        If dy1 <= dy2 Then MyWL.EL(iw) = MyB.EL(ni + 1)
                        If dy1 > dy2 Then MyWL.EL(iw + 1) = MyB.EL(ni + 1)

                        ni += 1
                        If ni > MyB.Nlayers Then ni = MyB.Nlayers
                    End If
                End If
            End If
        Next iw

        'assign wall elemnt positioning

        Try
            ' InsertWallElementTopPointsToWall works on EL directly, and Nd is then re-read from
            ' EL's upper bound so the two stay in step. If the insert fails, Nd keeps its earlier
            ' value.
            If (useWallElementsTopEL = True) Then
                DS.WallElements(0).InsertWallElementTopPointsToWall(DS.WallElements, MyWL.EL, Windex, MyWL.Top)
                MyWL.Nd = MyWL.EL.GetUpperBound(0)
            End If

        Catch ex As Exception
            'do nothing
        End Try
        '----------------
        'correction 6/23/2019
        '--------------
        Try
            If (1 = 1) Then
                ' Checks whether the deepest node lies below the wall's own bottom, Top - L, as
                ' can happen when the wall-element bottom is deeper. If so, scanning upward from
                ' the tip, the nearest node at or above that bottom is moved onto it. Example:
                ' nodes 0, -3, -6, -9, -12 with Top 0 and L 10 become 0, -3, -6, -10, -12, and
                ' deeper nodes stay where they are.
                If (MyWL.EL(MyWL.EL.GetUpperBound(0)) < (MyWL.Top - MyWL.L)) Then
                    'YES
                    'determine new top and bottom elevation of the wall

                    yS = MyWL.Top - MyWL.L


                    'find the wall element node at which the new bot elevation
                    'is different

                    For iw = MyWL.Nd - 1 To 0 Step -1
                        If ((yS <= MyWL.EL(iw)) And (yS > MyWL.EL(iw + 1))) Then
                            MyWL.EL(iw) = yS
                            Exit For
                        End If
                        ' A segment whose lower node is already at or above the bottom cannot
                        ' contain it, so the upward scan stops there.
                        If (MyWL.EL(iw + 1) >= yS) Then Exit For
                    Next iw


                End If

                'assign wall elemnt positioning
                MyWL.Nd = MyWL.EL.GetUpperBound(0)
            End If

        Catch ex As Exception
            'do nothing
        End Try
        ' Runs even when the insertion or the bottom correction failed, using EL as it stands.
        AssignSlabIndexToWall(MyWL)

    End Sub

    ''' <summary>
    ''' Variant for walls without support snapping. It uses the same wall-element top and bottom
    ''' handling, then only boring layer snapping, wall-element point insertion and the bottom
    ''' correction before slab indices.
    ''' </summary>
    Public Sub SetUpWallElevationsNoSupports(ByRef MyWL As Wall, ByVal MyST() As Stage, ByVal MyB As Boring,
                                             ByRef DS As DesignSection, ByRef Windex As Integer, ByRef OptionIncludeWallElementsB As Boolean)
        Dim iw, ni, nst As Integer
        Dim Top, Bottom As Double
        Dim dy1, dy2, yS As Double
        'Perform Setup Wall Elevations according to the Wall.Top and Base and itipEl
        '------------------------------------------------------------------------------

        nst = MyST.GetUpperBound(0)

        Dim TopCurrentStage As Double = MyWL.Top
        Dim TopToUse As Double = MyWL.Top
        Dim BotToUse As Double = MyWL.Top - MyWL.L
        Dim useWallElementsTopEL As Boolean = False

        'MODIICATION ADDED SEP 2014 TO CONSIDER WALL ELEMENTS
        If (OptionIncludeWallElementsB = True) Then
            Try
                ni = DS.WallElements.GetUpperBound(0)
                TopToUse = DS.WallElements(0).WallElementsTopEL(MyWL, DS.WallElements, Windex)
                TopToUse = Math.Max(TopCurrentStage, TopToUse)
                useWallElementsTopEL = True
                BotToUse = DS.WallElements(0).WallElementsBotEL(MyWL, DS.WallElements, Windex)

            Catch ex As Exception
                TopToUse = TopCurrentStage
                useWallElementsTopEL = False
                'Do nothing. keep original TOP of the wall
            End Try
        End If

        Dim Ltop As Double = TopToUse
        Dim Lbot As Double = BotToUse
        Dim Lused As Double
        Top = Ltop
        Bottom = Lbot

        Lused = MyWL.L

        '-------------------------------

        Top = Ltop
        Bottom = Lbot
        ' The earlier Lused = L is overwritten here. Spacing therefore follows the wall-element
        ' extent when that option succeeded, and Top - L otherwise.
        Lused = Top - Bottom


        ReDim Preserve MyWL.EL(0 To MyWL.Nd)


        For iw = 0 To MyWL.Nd
            MyWL.EL(iw) = Top - Lused * iw / MyWL.Nd
        Next iw

        'also make sure that there is an elevation for every Boring Layer
        '----------------------------------------------------------------
        ni = 1
        For iw = 0 To MyWL.Nd
            If MyB.Nlayers > 1 Then
                If (ni < MyB.Nlayers And iw + 1 < MyWL.Nd) Then
                    If (MyB.EL(ni + 1) <= MyWL.EL(iw) And MyB.EL(ni + 1) > MyWL.EL(iw + 1)) Then
                        dy1 = Math.Abs(MyWL.EL(iw) - MyB.EL(ni + 1))
                        dy2 = Math.Abs(MyB.EL(ni + 1) - MyWL.EL(iw + 1))
                        If dy1 <= dy2 Then MyWL.EL(iw) = MyB.EL(ni + 1)
                        If dy1 > dy2 Then MyWL.EL(iw + 1) = MyB.EL(ni + 1)

                        ni += 1
                        If ni > MyB.Nlayers Then ni = MyB.Nlayers
                    End If
                End If
            End If
        Next iw

        'assign wall elemnt positioning

        Try
            If (useWallElementsTopEL = True) Then
                DS.WallElements(0).InsertWallElementTopPointsToWall(DS.WallElements, MyWL.EL, Windex, MyWL.Top)
                MyWL.Nd = MyWL.EL.GetUpperBound(0)
            End If
        Catch ex As Exception
            'do nothing
        End Try
        '----------------
        'correction 6/23/2019
        '--------------
        Try
            If (1 = 1) Then
                ' Same bottom correction as in SetUpWallElevations. It compares against the wall's
                ' own Top and L, not against TopToUse or BotToUse.
                If (MyWL.EL(MyWL.EL.GetUpperBound(0)) < (MyWL.Top - MyWL.L)) Then
                    'YES
                    'determine new top and bottom elevation of the wall

                    yS = MyWL.Top - MyWL.L


                    'find the wall element node at which the new bot elevation
                    'is different

                    For iw = MyWL.Nd - 1 To 0 Step -1
                        If ((yS <= MyWL.EL(iw)) And (yS > MyWL.EL(iw + 1))) Then
                            MyWL.EL(iw) = yS
                            Exit For
                        End If
                        If (MyWL.EL(iw + 1) >= yS) Then Exit For
                    Next iw
                End If

                'assign wall elemnt positioning

                MyWL.Nd = MyWL.EL.GetUpperBound(0)
            End If

        Catch ex As Exception
            'do nothing
        End Try
        AssignSlabIndexToWall(MyWL)


    End Sub
    ''' <summary>
    ''' Sizes per-node, per-stage arrays as (0..Nd, 0..MyNST) and per-stage arrays as (0..MyNST),
    ''' using the Nd current at call time. If Nd changes afterwards, these arrays no longer match
    ''' the nodes.
    ''' </summary>
    Public Sub RedimensionWallParameters(ByRef MyW As Wall, ByVal MyNST As Integer, ByRef DS As DesignSection, ByRef RedimRTB As Boolean, ByVal RTwindex As Integer, ByRef Windex As Integer)
        'so far I will delete rarely used variables that will have to be redimendioned in any case.
        Dim ni, nw, ia As Integer
        Dim Windex_Mem As Integer

        nw = MyW.Nd
        ni = MyNST

        ' Preserve keeps existing excavation and surface node indices for stages already present.
        ' Most arrays below are redimensioned without Preserve and come back as zero or False.
        ReDim Preserve MyW.iExc(0 To ni)
        ReDim Preserve MyW.iSur(0 To ni)

        ' The plain ReDim clears EI first, so the following ReDim Preserve has nothing to keep and
        ' EI starts at zero.
        ReDim MyW.EI(0 To nw, 0 To ni)
        ReDim Preserve MyW.EI(0 To nw, 0 To ni)

        ReDim MyW.DoNotUseBaseWall(0 To nw, 0 To ni)

        ''deep changes sept 17.2014
        ReDim MyW.TpresI(0 To nw, 0 To ni)
        ReDim MyW.TpresJ(0 To nw, 0 To ni)
        ReDim MyW.WpresL(0 To nw, 0 To ni)
        ReDim MyW.WpresR(0 To nw, 0 To ni)
        ReDim MyW.QpresI(0 To nw, 0 To ni)
        ReDim MyW.QpresJ(0 To nw, 0 To ni)
        'deep changes sept 17.2014

        ReDim MyW.SvL(0 To nw, 0 To ni)
        ReDim MyW.SvR(0 To nw, 0 To ni)
        ReDim MyW.SvTL(0 To nw, 0 To ni)
        ReDim MyW.SvTR(0 To nw, 0 To ni)
        ReDim MyW.HTL(0 To nw, 0 To ni)
        ReDim MyW.HTR(0 To nw, 0 To ni)

        ReDim MyW.MultL(0 To nw, 0 To ni)
        ReDim MyW.MultR(0 To nw, 0 To ni)
        ReDim MyW.VultL(0 To nw, 0 To ni)
        ReDim MyW.VultR(0 To nw, 0 To ni)

        ReDim MyW.EIeff(0 To nw, 0 To ni)
        ReDim MyW.an(0 To nw, 0 To ni)
        ReDim MyW.StressCheck(0 To nw, 0 To ni)
        ReDim MyW.StressCheckM(0 To nw, 0 To ni)
        ReDim MyW.StressCheckV(0 To nw, 0 To ni)

        ReDim MyW.FIC(0 To nw, 0 To ni)
        ReDim MyW.FIS(0 To nw, 0 To ni)

        ReDim MyW.STRmaxMST(0 To ni)
        ReDim MyW.STRmaxVST(0 To ni)
        ReDim MyW.STRmaxST(0 To ni)
        '--------------------------------------------------------

        ReDim MyW.EQI(0 To nw, 0 To ni)
        ReDim MyW.EQJ(0 To nw, 0 To ni)
        ReDim MyW.EQIw(0 To nw, 0 To ni)
        ReDim MyW.EQJw(0 To nw, 0 To ni)

        ReDim MyW.WI(0 To nw, 0 To ni)
        ReDim MyW.WJ(0 To nw, 0 To ni)
        ReDim MyW.WIL(0 To nw, 0 To ni)
        ReDim MyW.WJL(0 To nw, 0 To ni)
        ReDim MyW.Wnet(0 To nw, 0 To ni)

        ReDim MyW.nPoissonI(0 To nw)
        ReDim MyW.nPoissonJ(0 To nw)

        ' SlabIndex keeps the values set by AssignSlabIndexToWall for nodes 0..Nd.
        ReDim Preserve MyW.SlabIndex(0 To nw)

        ReDim MyW.BL(0 To nw)
        ReDim MyW.BR(0 To nw)

        ReDim MyW.SpLI(0 To nw)
        ReDim MyW.SpLJ(0 To nw)
        ReDim MyW.SpRI(0 To nw)
        ReDim MyW.SpRJ(0 To nw)

        ' Each of the four spring arrays has one entry per node. Each entry is then sized for
        ' stages 0..ni by Redim_SoilSpringStages.
        For ia = 0 To nw
            Redim_SoilSpringStages(MyW.SpLI(ia), ni)
            Redim_SoilSpringStages(MyW.SpLJ(ia), ni)
            Redim_SoilSpringStages(MyW.SpRI(ia), ni)
            Redim_SoilSpringStages(MyW.SpRJ(ia), ni)
        Next ia
        '-----------------------
        ReDim MyW.P(0 To nw, 0 To ni)
        ReDim MyW.PmaxST(0 To ni)
        ReDim MyW.PminST(0 To ni)

        ReDim MyW.VI(0 To nw, 0 To ni)
        ReDim MyW.VJ(0 To nw, 0 To ni)

        ReDim MyW.M(0 To nw, 0 To ni)
        ReDim MyW.dx(0 To nw, 0 To ni)
        ReDim MyW.dxSlave(0 To nw, 0 To ni)

        ReDim MyW.an(0 To nw, 0 To ni)
        ReDim MyW.HTL(0 To nw, 0 To ni)
        ReDim MyW.HTR(0 To nw, 0 To ni)
        ReDim MyW.WpresL(0 To nw, 0 To ni)
        ReDim MyW.WpresR(0 To nw, 0 To ni)
        ReDim MyW.iHydL(0 To nw, 0 To ni)
        ReDim MyW.iHydR(0 To nw, 0 To ni)
        ReDim MyW.MenvN(0 To nw)
        ReDim MyW.MenvP(0 To nw)
        ReDim MyW.Mcrack(0 To nw)


        ReDim MyW.EIeff(0 To nw, 0 To ni)

        ReDim MyW.PaxialCapCompressionGEO(0 To nw, 0 To ni)
        ReDim MyW.PaxialCapCompressionGEO_DES(0 To nw, 0 To ni)
        ReDim MyW.PaxialCapTensionGEO(0 To nw, 0 To ni)
        ReDim MyW.PaxialCapTensionGEO_DES(0 To nw, 0 To ni)
        ReDim MyW.PaxialBearingCap(0 To ni)
        ReDim MyW.PaxialBearingCap_DES(0 To ni)
        MyW.MmaxN = 0
        MyW.MmaxP = 0


        'changes done dur to the RT footing branch.
        If MyW.WallType = 7 Then
            ' Raker parameters for wall type 7 are redimensioned only when RedimRTB is True, using
            ' the raker entry at RTwindex.
            If RedimRTB = True Then Call Redim_RT_Wall_Param(DS.RT_Wal(RTwindex), ni)
        End If

        ' Math.Asin(1) is π/2 radians, so every node of a non-raker wall gets BL and BR of 90
        ' degrees. Type 7 walls take their angles from the raker data instead.
        If MyW.WallType <> 7 Then
            For ia = 0 To MyW.Nd
                MyW.BL(ia) = Math.Asin(1)
                MyW.BR(ia) = Math.Asin(1)
            Next ia
        ElseIf MyW.WallType = 7 Then

            'changes done dur to the RT footing branch.
            If RedimRTB = True Then Call Set_RT_Wall_Angles(DS.RT_Wal(RTwindex), MyW)
        End If

        If MyW.WallType = 7 Then
            ' The raker elevation refinement runs after the angles are set and reads the
            ' module-level Borings(1).
            If RedimRTB = True Then Call Refine_RT_Wall_EL(DS.RT_Wal(RTwindex), MyW, Borings(1))
            'changes done dur to the RT footing branch.
        End If

        '------------------------------------------------------

        ReDim MyW.LagPressure(0 To ni)
        ReDim MyW.LagMcap(0 To ni)
        ReDim MyW.LagVcap(0 To ni)
        ReDim MyW.LagM(0 To ni)
        ReDim MyW.LagV(0 To ni)
        ReDim MyW.LagFSv(0 To ni)
        ReDim MyW.LagFSm(0 To ni)
        ReDim MyW.LagP(0 To ni)

        ReDim MyW.Secant_StressRo(0 To ni)
        ReDim MyW.Secant_StressRi(0 To ni)
        ReDim MyW.Secant_QuCap(0 To ni)
        ReDim MyW.Secant_QuCapT(0 To ni)


        ' Shear check results are reset before a new check: -1.0 for numeric results and False for
        ' pass flags.
        MyW.Shear_ReinforcementIsChecked = False
        MyW.Shear_MeetsMinArea = False
        MyW.Shear_MinShearAreaCode = -1.0
        MyW.Shear_MaxSpaceV = -1.0
        MyW.Shear_MinSpaceV = -1.0
        MyW.Shear_MeetsSpacing = False
        MyW.Shear_MinSize = -1.0
        MyW.Shear_MeetsMinSize = False
        ReDim MyW.Crack_Checked(0 To ni)
        ReDim MyW.Crack_Good(0 To ni)
        ReDim MyW.Crack_Width(0 To ni)
        ReDim MyW.Crack_IsTop(0 To ni)
        ' Deactivation is called for each stage 0..ni. An exception, for example when there is no
        ' first wall element, silently ends the loop and leaves the remaining stages untouched.
        Try
            For ia = 0 To ni
                Call DS.WallElements(0).DeactivateBaseWallSTRaboveCurrentWallTop(ia, MyW, DS.WallElements, Windex)
            Next ia
        Catch ex As Exception
        End Try


        ReDim MyW.PdesignComp(0 To nw, 0 To ni)
        ReDim MyW.PdesignTension(0 To nw, 0 To ni)
        ReDim MyW.PileCapIsCalculated(0 To ni)
        ReDim MyW.PileCap_Comp(0 To ni)
        ReDim MyW.PileCap_Tension(0 To ni)
        ReDim MyW.RAT_PileComp(0 To ni)
        ReDim MyW.RAT_PileTension(0 To ni)


    End Sub


    ''' <summary>
    ''' Gives every node in EL the index of the slab it lies in. With multiple slabs, slab tops are
    ''' stacked down from W.Top by each section length, and nodes walked top down move to the next
    ''' slab once they reach its top. Example: Top 0 with section lengths 4 and 6 gives slab tops 0,
    ''' -4 and -10, so nodes 0, -2, -4, -6, -10, -12 get 0, 0, 1, 1, 2, 2.
    ''' </summary>
    Public Sub AssignSlabIndexToWall(ByRef W As Wall)
        'This is not account for stem with variable thickness or slabs in step.
        'currently only for rectangular slabs
        Dim i As Integer = W.EL.GetUpperBound(0)
        ' A plain ReDim zeroes SlabIndex, so with one diaphragm, or with UseMultipleSlabs False,
        ' every node stays at slab 0.
        ReDim W.SlabIndex(0 To i)

        ' An upper bound above 0 means at least two diaphragms.
        If W.UseMultipleSlabs And W.Diaphragm.GetUpperBound(0) > 0 Then
            Dim nSl As Integer = W.Diaphragm.GetUpperBound(0)
            Dim SlabTopEL(0 To nSl) As Double
            SlabTopEL(0) = W.Top
            For ix = 1 To nSl
                ' Reads Lslabsection entries 0..nSl-1.
                SlabTopEL(ix) = SlabTopEL(ix - 1) - W.Lslabsection(ix - 1)
            Next ix
            Dim islb As Integer = 0
            Dim imax As Integer = islb + 1
            For l = 0 To i
                If imax <= nSl Then
                    ' A node equal to a slab top belongs to the slab below that top. The index
                    ' advances by one slab per node only, so a node past two slab tops gets the
                    ' next slab, not the one after.
                    If W.EL(l) > SlabTopEL(imax) Then
                        W.SlabIndex(l) = islb
                    Else
                        'assign to the Slab index above
                        islb = islb + 1
                        imax = imax + 1
                        W.SlabIndex(l) = islb
                    End If
                Else
                    'SLAB INDEX IS THE LAST SLAB
                    W.SlabIndex(l) = nSl
                End If
            Next l

        End If

        ' When EL(0) is above W.Top, as after TopToUse raised the node range, nodes above W.Top
        ' are set to slab 0. The walk stops at the first node at or below W.Top.
        If W.Top < W.EL(0) Then
            'in case of an anchored wall above the top of the slab.
            For l = 0 To W.EL.GetUpperBound(0)
                If W.EL(l) > W.Top Then W.SlabIndex(l) = 0
                If W.EL(l) <= W.Top Then Exit For
            Next l
        End If
    End Sub


    ''' <summary>
    ''' Scans EL from the top and returns the index of the first node at or below the lower of two
    ''' surfaces: the last point of SurfaceL and the first point of SurfaceR. If that surface lies
    ''' below the tip EL(Nd), it returns Nd. Example: nodes 10, 8, 6, 4, ... with left 10 and right
    ''' 5 give 3, since EL(3) = 4. When the surfaces are equal, the right one is used.
    ''' </summary>
    Public Function Find_iExc(ByRef MyW As Wall, ByRef MyST As Stage) As Integer
        Dim iL, iR, i, Iexc As Integer
        iL = MyST.SurfaceL.GetUpperBound(0)
        iR = 0
        If MyST.SurfaceL(iL).Y >= MyST.SurfaceR(iR).Y Then
            If MyST.SurfaceR(iR).Y < MyW.EL(MyW.Nd) Then
                Iexc = MyW.Nd

            ElseIf MyST.SurfaceR(iR).Y >= MyW.EL(MyW.Nd) Then
                For i = 0 To MyW.Nd
                    If MyW.EL(i) <= MyST.SurfaceR(iR).Y Then
                        Iexc = i
                        Return Iexc
                    End If

                Next i


            End If
        End If

        If MyST.SurfaceL(iL).Y < MyST.SurfaceR(iR).Y Then
            If MyST.SurfaceL(iL).Y < MyW.EL(MyW.Nd) Then
                Iexc = MyW.Nd
            Else
                For i = 0 To MyW.Nd
                    If MyW.EL(i) <= MyST.SurfaceL(iL).Y Then
                        Iexc = i
                        Exit For
                    End If
                Next i
            End If

        End If
        Return Iexc

    End Function
    ''' <summary>
    ''' Mirror of Find_iExc for the higher of the two surfaces. The same example gives 0, because
    ''' EL(0) = 10 is at or below the left surface of 10. When the surfaces are equal, the left one
    ''' is used, so both functions then return the same index.
    ''' </summary>
    Public Function Find_iSur(ByRef MyW As Wall, ByRef MyST As Stage) As Integer
        Dim iL, iR, i, Iexc As Integer
        iL = MyST.SurfaceL.GetUpperBound(0)
        iR = 0
        If MyST.SurfaceL(iL).Y >= MyST.SurfaceR(iR).Y Then
            If MyST.SurfaceL(iL).Y < MyW.EL(MyW.Nd) Then
                Iexc = MyW.Nd

            ElseIf MyST.SurfaceL(iL).Y >= MyW.EL(MyW.Nd) Then
                For i = 0 To MyW.Nd
                    If MyW.EL(i) <= MyST.SurfaceL(iL).Y Then
                        Iexc = i
                        Return Iexc
                    End If

                Next i


            End If
        End If

        If MyST.SurfaceL(iL).Y < MyST.SurfaceR(iR).Y Then

            If MyST.SurfaceR(iR).Y < MyW.EL(MyW.Nd) Then
                Iexc = MyW.Nd
            Else
                For i = 0 To MyW.Nd
                    If MyW.EL(i) <= MyST.SurfaceR(iR).Y Then
                        Iexc = i
                        Exit For
                    End If
                Next i
            End If

        End If
        Return Iexc

    End Function



End Module
