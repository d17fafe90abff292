' Recomputes support positions and free lengths and keeps surcharges, line loads, footings and
' water levels consistent with the current walls and ground surfaces of a design section. Support
' X coordinates are rebuilt from each wall's X, its width W and an optional pile offset, with
' separate rules for a single wall and for two walls. Surcharges and line loads are clipped to
' support lines taken from the ends of the stage surfaces or removed outright, and the scan
' restarts after each removal. The water routine hands surface loads, footings and groundwater to
' helper routines and then keeps the two water records of a dual-wall section in step.
' DrawButtonsArePushed reports whether any drawing tool is active.
Imports PLAXIS_2D_CONNECTION
Imports System
Imports System.Windows.Forms
Imports ZedGraph
Imports System.Reflection
Imports System.Runtime.InteropServices


Partial Module ModMain


    ''' <summary>
    ''' Sets X for every support, and Lfree/Lfix for some types, from the walls in MyW. The stage
    ''' loop repeats the placement once per stage of S, and only the AutoLength(m) test changes
    ''' between stages, so the value written for the last stage is the one that stays.
    ''' </summary>
    Public Sub Recheck_SupportLengths( _
    ByRef SP() As Support, _
    ByRef MyW() As Wall, _
    ByRef S() As Stage, _
    ByVal MyI As ProjectInformation, _
    ByRef DS As DesignSection)

        Dim i As Integer
        Dim UB As Integer, m As Integer
        Dim UBS As Integer, j As Integer
        Dim UBW As Integer, k As Integer
        ' The offsets stay 0 unless the wall is a diaphragm or secant pile wall with UsePileOffset
        ' set, so every "+ PileOffset" term below drops out for other wall types.
        Dim PileOffset1 As Double
        Dim PileOffset2 As Double

        UB = SP.GetUpperBound(0)
        UBS = S.GetUpperBound(0)


        If MyW(0).WallType = WallTypes.DiaphramWall Or MyW(0).WallType = WallTypes.SecantPileWall Then
            If MyW(0).UsePileOffset Then
                PileOffset1 = MyW(0).PileOffset
            End If
        End If
        ' The second wall's offset is read only when MyW has more than one entry, so single-wall
        ' sections never index MyW(1).
        If MyW.GetUpperBound(0) > 0 Then
            If MyW(1).WallType = WallTypes.DiaphramWall Or MyW(1).WallType = WallTypes.SecantPileWall Then
                If MyW(1).UsePileOffset Then
                    PileOffset2 = MyW(1).PileOffset
                End If
            End If
        End If

        UBW = S(0).SurfaceR.GetUpperBound(0)

        Dim Lbegin As Double
        ' Distance from the first wall's right face (plus offset) to the last point of the right
        ' surface in the first stage. Example: surface end 20, wall X 0, W 1, no offset gives
        ' Lbegin = 19.
        Lbegin = S(0).SurfaceR(UBW).X - MyW(0).X - MyW(0).W - PileOffset1

        Dim w1 As Integer
        Dim w2 As Integer
        For i = 0 To UB

            w1 = SP(i).WallIndex
            w2 = SP(i).WallIndexEnd

            Dim cosX As Double
            ' Angle is in degrees. The cosine is negative for angles between 90 and 270, and that
            ' sign picks the wall face for several support types.
            cosX = Math.Cos(SP(i).Angle * Math.PI / 180.0)

            ' A support with no start wall and no end wall is attached to the first wall, so the
            ' dual-wall branches below can index MyW(SP(i).WallIndex).
            If SP(i).WallIndex < 0 And SP(i).WallIndexEnd < 0 Then
                SP(i).WallIndex = 0
            End If


            For m = 0 To UBS
                ' With a single wall, a continuous beam keeps whatever X the supports already
                ' have, and every other wall type places them on the left face X or the right face
                ' X + W + offset.
                If MyW.GetUpperBound(0) = 0 Then 'single wall configuration

                    If MyW(0).WallType = WallTypes.wtContinuousBeam Then
                        'do nothing
                    Else
                        ' The inner check on wtContinuousBeam repeats the outer one and is never
                        ' true here.
                        If SP(i).AutoLength(m) Then
                            If MyW(0).WallType = WallTypes.wtContinuousBeam Then
                                'do nothing
                            Else


                                Select Case SP(i).Type
                                    Case SupportTypes.Anchor
                                        SP(i).X = MyW(0).X + MyW(0).W + PileOffset1
                                        ' Anchors start on the right face and move to the left
                                        ' face only when the cosine is negative. Example: angle
                                        ' 135 gives cos about -0.71, so X = MyW(0).X.
                                        If Math.Cos(SP(i).Angle * Math.PI / 180.0) < 0.0 Then
                                            SP(i).X = MyW(0).X
                                        End If

                                    Case SupportTypes.Strut
                                        ' This test uses the raw angle rather than its cosine, so
                                        ' an angle such as 300 (cosine 0.5) takes the Else branch
                                        ' and lands on the right face.
                                        If SP(i).Angle > -90.0 And SP(i).Angle < 90.0 Then
                                            SP(i).X = MyW(0).X
                                        Else
                                            SP(i).X = MyW(0).X + MyW(0).W + PileOffset1
                                        End If
                                        ' Auto-length struts get a free length of twice Lbegin,
                                        ' rounded to two decimals. Lbegin = 19 gives Lfree =
                                        ' 38.00.
                                        SP(i).Lfree = Math.Round(2.0 * Lbegin, 2)

                                    Case SupportTypes.Ribanchor
                                        If SP(i).Angle > -90.0 And SP(i).Angle < 90.0 Then
                                            SP(i).X = MyW(0).X
                                        Else
                                            SP(i).X = MyW(0).X + MyW(0).W + PileOffset1
                                        End If

                                    Case SupportTypes.Rakerstrut
                                        SP(i).X = MyW(0).X + MyW(0).W + PileOffset1
                                        SP(i).Lfree = Math.Round(2.0 * Lbegin, 2)
                                        ' Raker struts pointing with a positive cosine move to the
                                        ' left face, and an angle of exactly 90 leaves them on the
                                        ' right face.
                                        If cosX > 0 Then SP(i).X = MyW(0).X

                                    Case SupportTypes.Fixity
                                        ' Fixities and springs sit at the middle of the wall
                                        ' thickness including the offset. W = 0.8 and offset 0.2
                                        ' give X = MyW(0).X + 0.5.
                                        SP(i).X = MyW(0).X + 0.5 * (MyW(0).W + PileOffset1)

                                    Case SupportTypes.Spring
                                        SP(i).X = MyW(0).X + 0.5 * (MyW(0).W + PileOffset1)

                                End Select
                            End If
                        Else 'supports not autolength
                            ' Same placement as the auto-length branch, but Lfree is left as it is
                            ' for struts and rakers.
                            Select Case SP(i).Type
                                Case SupportTypes.Anchor
                                    If Math.Cos(SP(i).Angle * Math.PI / 180.0) < 0.0 Then
                                        SP(i).X = MyW(0).X
                                    Else
                                        SP(i).X = MyW(0).X + MyW(0).W + PileOffset1
                                    End If

                                Case SupportTypes.Strut
                                    If SP(i).Angle > -90.0 And SP(i).Angle < 90.0 Then
                                        SP(i).X = MyW(0).X
                                    Else
                                        SP(i).X = MyW(0).X + MyW(0).W + PileOffset1
                                    End If

                                Case SupportTypes.Ribanchor
                                    If SP(i).Angle > -90.0 And SP(i).Angle < 90.0 Then
                                        SP(i).X = MyW(0).X
                                    Else
                                        SP(i).X = MyW(0).X + MyW(0).W + PileOffset1
                                    End If

                                Case SupportTypes.Rakerstrut
                                    SP(i).X = MyW(0).X + MyW(0).W + PileOffset1
                                    If cosX > 0 Then SP(i).X = MyW(0).X

                                Case SupportTypes.Fixity
                                    SP(i).X = MyW(0).X + 0.5 * (MyW(0).W + PileOffset1)

                                Case SupportTypes.Spring
                                    SP(i).X = MyW(0).X + 0.5 * (MyW(0).W + PileOffset1)

                            End Select
                        End If 'autolength or not

                    End If

                Else 'Dual wall configuration

                    ' Two walls: only the first wall's type is tested, so a continuous-beam first
                    ' wall also leaves supports on the second wall untouched.
                    If MyW(0).WallType = WallTypes.wtContinuousBeam Then
                        'do nothing
                    Else


                        ' Rib anchors that are not piles go to their own wall's X when the cosine
                        ' is positive. Otherwise they go to the first point of the right surface
                        ' of stage 0 on that wall's side: Stages for wall 0, StagesR for wall 1.
                        If SP(i).Type = SupportTypes.Ribanchor And SP(i).IsPile = False Then
                            If cosX > 0 Then
                                SP(i).X = MyW(SP(i).WallIndex).X
                            Else
                                If SP(i).WallIndex = 0 Then
                                    SP(i).X = DS.Stages(0).SurfaceR(0).X
                                End If
                                If SP(i).WallIndex = 1 Then
                                    SP(i).X = DS.StagesR(0).SurfaceR(0).X
                                End If
                            End If

                        ElseIf SP(i).Type = SupportTypes.Rakerstrut And SP(i).IsPile = False And SP(i).WallIndexEnd < 0 Then
                            If cosX > 0 Then
                                SP(i).X = MyW(SP(i).WallIndex).X
                            Else
                                If SP(i).WallIndex = 0 Then
                                    SP(i).X = MyW(0).X + MyW(0).W + PileOffset1
                                End If
                                If SP(i).WallIndex = 1 Then
                                    SP(i).X = MyW(1).X + MyW(1).W + PileOffset2
                                End If
                            End If

                        Else 'anchored
                            ' Each support falls into at most one of the four index pairs below:
                            ' (0, none or 0), (1, none), (0 to 1) and (1 to 0). Any other pairing
                            ' leaves X unchanged.
                            If SP(i).WallIndex = 0 And SP(i).WallIndexEnd <= 0 Then

                                Select Case SP(i).Type
                                    Case SupportTypes.Anchor
                                        If Math.Cos(SP(i).Angle * Math.PI / 180.0) < 0.0 Then
                                            SP(i).X = MyW(0).X
                                        Else
                                            SP(i).X = MyW(0).X + MyW(0).W + PileOffset1
                                        End If

                                    Case SupportTypes.Strut
                                        If Math.Cos(SP(i).Angle * Math.PI / 180.0) >= 0.0 Then
                                            SP(i).X = MyW(0).X
                                        Else
                                            SP(i).X = MyW(0).X + MyW(0).W + PileOffset1
                                        End If

                                    Case SupportTypes.Ribanchor
                                        SP(i).X = MyW(0).X + MyW(0).W + PileOffset1

                                    Case SupportTypes.Rakerstrut
                                        SP(i).X = MyW(0).X
                                        If cosX < 0 Then SP(i).X = MyW(0).X + MyW(0).W + PileOffset1

                                    Case SupportTypes.Fixity
                                        SP(i).X = MyW(0).X + 0.5 * (MyW(0).W + PileOffset1)

                                    Case SupportTypes.Spring
                                        SP(i).X = MyW(0).X + 0.5 * (MyW(0).W + PileOffset1)

                                End Select
                            End If

                            ' On the right wall, a cosine of exactly 0 keeps struts and rakers on
                            ' the left face, while anchors need a negative cosine to use that
                            ' face.
                            If SP(i).WallIndex = 1 And SP(i).WallIndexEnd < 0 Then 'anchored right wall
                                Select Case SP(i).Type
                                    Case SupportTypes.Anchor
                                        If Math.Cos(SP(i).Angle * Math.PI / 180.0) < 0.0 Then
                                            SP(i).X = MyW(1).X
                                        Else
                                            SP(i).X = MyW(1).X + MyW(1).W + PileOffset2
                                        End If

                                    Case SupportTypes.Strut
                                        SP(i).X = MyW(1).X
                                        If cosX < 0 Then
                                            SP(i).X = MyW(1).X + MyW(1).W + PileOffset2
                                        End If

                                    Case SupportTypes.Ribanchor
                                        SP(i).X = MyW(1).X

                                    Case SupportTypes.Rakerstrut
                                        SP(i).X = MyW(1).X
                                        If cosX < 0 Then SP(i).X = MyW(1).X + MyW(1).W + PileOffset2

                                    Case SupportTypes.Fixity
                                        ' Fixities and springs on the second wall use half of W
                                        ' without PileOffset2.
                                        SP(i).X = MyW(1).X + 0.5 * MyW(1).W

                                    Case SupportTypes.Spring
                                        SP(i).X = MyW(1).X + 0.5 * MyW(1).W

                                End Select
                            End If

                            ' Supports spanning from wall 0 to wall 1 have Lfix set to 0 and Lfree
                            ' set to the horizontal span. Example: wall 0 at X 0 with W 1, wall 1
                            ' at X 10, no offsets: strut Lfree = 10 - 0 - 1 = 9.
                            If SP(i).WallIndex = 0 And SP(i).WallIndexEnd = 1 Then 'anchored

                                Select Case SP(i).Type
                                    Case SupportTypes.Anchor
                                        SP(i).X = MyW(0).X + PileOffset1
                                        SP(i).Lfix = 0.0
                                        ' An anchor measures from wall 0's X to the far face of
                                        ' wall 1. With the example figures, and W = 1 for wall 1,
                                        ' Lfree = 10 + 1 - 0 = 11.
                                        SP(i).Lfree = MyW(1).X + MyW(1).W - MyW(0).X

                                    Case SupportTypes.Strut
                                        SP(i).X = MyW(0).X + MyW(0).W + PileOffset1
                                        SP(i).Lfix = 0.0
                                        SP(i).Lfree = MyW(1).X - MyW(0).X - MyW(0).W - PileOffset1

                                    Case SupportTypes.Ribanchor
                                        SP(i).X = MyW(0).X + PileOffset1

                                    Case SupportTypes.Rakerstrut
                                        SP(i).X = MyW(0).X + MyW(0).W + PileOffset1
                                        SP(i).Lfix = 0.0
                                        SP(i).Lfree = MyW(1).X - MyW(0).X - MyW(0).W - PileOffset1

                                    ' Fixities and springs that span both walls keep their
                                    ' previous X.
                                    Case SupportTypes.Fixity

                                    Case SupportTypes.Spring

                                End Select

                            End If
                            ' Supports spanning from wall 1 back to wall 0 take their X on wall 1.
                            ' Struts and rakers measure the same gap as the 0-to-1 case, and
                            ' anchors add wall 1's width to it.
                            If SP(i).WallIndex = 1 And SP(i).WallIndexEnd = 0 Then 'anchored

                                Select Case SP(i).Type
                                    Case SupportTypes.Anchor
                                        SP(i).X = MyW(1).X + MyW(1).W
                                        SP(i).Lfix = 0.0
                                        SP(i).Lfree = MyW(1).X + MyW(1).W - MyW(0).X - MyW(0).W - PileOffset1

                                    Case SupportTypes.Strut
                                        SP(i).X = MyW(1).X
                                        SP(i).Lfix = 0.0
                                        SP(i).Lfree = MyW(1).X - MyW(0).X - MyW(0).W - PileOffset1

                                    Case SupportTypes.Ribanchor
                                        SP(i).X = MyW(1).X

                                    Case SupportTypes.Rakerstrut
                                        SP(i).X = MyW(1).X
                                        SP(i).Lfix = 0.0
                                        SP(i).Lfree = MyW(1).X - MyW(0).X - MyW(0).W - PileOffset1

                                    Case SupportTypes.Fixity

                                    Case SupportTypes.Spring

                                End Select

                            End If
                        End If


                    End If


                End If
            Next


            'recheck X coords wrt slave wall elements
            CheckSupportCoordinatesWithSlaveWallElements(SP(i), DS.WallElements)

        Next i
    End Sub

    ''' <summary>
    ''' Moves, clips or removes every surcharge in S so that both ends lie between the left and
    ''' right support lines of stage ST.
    ''' </summary>
    Public Sub Recheck_SurchargeXY( _
    ByRef S() As Surcharge, _
    ByRef MyI As ProjectInformation, _
    ByRef ST As Stage, _
    ByRef MyW() As Wall, _
    ByRef DS As DesignSection)


        Dim i As Integer
        Dim UBs As Integer, j As Integer
        Dim UBW As Integer
        Dim UBBu As Integer
        Dim UBBuR As Integer
        Dim dX As Double
        Dim LeftSupportLine As Double
        Dim RightSupportLine As Double
        UBW = ST.SurfaceR.GetUpperBound(0)
        ' The support lines are the last point of ST's right surface and the first point of its
        ' left surface. With a right wall and more than one wall, the right line comes from the
        ' first right-side stage instead.
        RightSupportLine = ST.SurfaceR(UBW).X
        LeftSupportLine = ST.SurfaceL(0).X

        If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then
            RightSupportLine = DS.StagesR(0).SurfaceR(DS.StagesR(0).SurfaceR.GetUpperBound(0)).X
        End If

292:        Try
            ' When S holds no array, GetUpperBound throws and the routine exits without changes.
            ' This labelled Try is also the target of the GoTo below, which re-reads the bound
            ' after an erase.
            UBs = S.GetUpperBound(0)
        Catch Excep As Exception
            Exit Sub
        End Try

        For i = 0 To UBs

            ' Keeps the surcharge's width but puts its right end XkeepBack in front of the first
            ' wall. Example: X(0) = -6, X(1) = -2, wall X 0, XkeepBack 1 gives dX = 4, X(1) = -1
            ' and X(0) = -5.
            If S(i).KeepBehindWall And Not DS.UseRightWall Then
                dX = S(i).X(1) - S(i).X(0)
                S(i).X(1) = MyW(0).X - S(i).XkeepBack
                S(i).X(0) = S(i).X(1) - dX
            End If

            ' A surcharge that lies entirely outside a support line, touching ends included, is
            ' erased. The scan then restarts from the first surcharge, so entries already checked
            ' are processed again.
            If S(i).X(0) <= LeftSupportLine And S(i).X(1) <= LeftSupportLine Then 'entirely left of main support line
                Call Erase_Surcharge(i, S)
                GoTo 292
            End If
            If S(i).X(0) >= RightSupportLine And S(i).X(1) >= RightSupportLine Then 'entirely right of main support line
                Call Erase_Surcharge(i, S)
                GoTo 292
            End If

            ' A surcharge on a wall shrinks to zero width at that wall's X.
            If S(i).IsOnWall = True Then

                If S(i).WallIndex = 0 Then
                    S(i).X(0) = MyW(0).X
                    S(i).X(1) = MyW(0).X
                End If
                If S(i).WallIndex = 1 Then
                    S(i).X(0) = MyW(1).X
                    S(i).X(1) = MyW(1).X
                End If
            End If

            ' Each end is clamped into the range between the support lines separately, so a
            ' surcharge that extends past a line keeps only the part inside it.
            If S(i).X(0) < LeftSupportLine Then S(i).X(0) = LeftSupportLine
            If S(i).X(1) < LeftSupportLine Then S(i).X(1) = LeftSupportLine
            If S(i).X(0) > RightSupportLine Then S(i).X(0) = RightSupportLine
            If S(i).X(1) > RightSupportLine Then S(i).X(1) = RightSupportLine

            ' A surcharge that straddles the first wall's left face is cut back to end at that
            ' face.
            If S(i).X(0) < MyW(0).X And S(i).X(1) > MyW(0).X Then S(i).X(1) = MyW(0).X
            ' This applies only when X(0) lies beyond the wall's right face while X(1) is left of
            ' the wall, and it then sets X(0) to the right face.
            If S(i).X(0) > (MyW(0).X + MyW(0).W) And S(i).X(1) < MyW(0).X Then S(i).X(0) = MyW(0).X + MyW(0).W

        Next i

    End Sub

    ''' <summary>
    ''' Repositions or removes each line load in L against the walls and against the support lines
    ''' of stage ST, using the same restart-after-erase scan as surcharges.
    ''' </summary>
    Public Sub Recheck_LineLoadXY( _
      ByRef L() As LineLoad, _
       ByRef MyI As ProjectInformation, _
       ByRef ST As Stage, _
       ByRef MyW() As Wall, _
        ByRef DS As DesignSection)

        Dim UBW As Integer
        Dim RightSupportLine As Double
        Dim LeftSupportLine As Double
        UBW = ST.SurfaceR.GetUpperBound(0)
        RightSupportLine = ST.SurfaceR(UBW).X
        LeftSupportLine = ST.SurfaceL(0).X
        Dim UBs As Integer, i As Integer

296:        Try
            ' When L holds no array, the routine exits. The labelled Try is the GoTo target, so
            ' the bound is read again after each erase.
            UBs = L.GetUpperBound(0)
        Catch ex As Exception
            Exit Sub
        End Try

        If Not DS.UseRightWall Then
            For i = 0 To UBs
                ' A kept-behind line load sits Xkeepback in front of the first wall's X. One that
                ' is on a wall moves to the wall's X unless the wall is a continuous beam.
                If L(i).KeepBehindWall And Not L(i).IsOnWall Then
                    L(i).X = MyW(0).X - L(i).Xkeepback
                ElseIf L(i).IsOnWall Then
                    If Not MyW(0).WallType = WallTypes.wtContinuousBeam Then
                        L(i).X = MyW(0).X
                    End If
                Else
                    ' Free line loads are removed when they lie strictly outside the support lines
                    ' or strictly inside the first wall's thickness. A load exactly on a face
                    ' stays.
                    If L(i).X < LeftSupportLine Or L(i).X > RightSupportLine Then
                        Call Erase_LineLoad(i, L)
                        GoTo 296
                    End If
                    If L(i).X > MyW(0).X And L(i).X < (MyW(0).X + MyW(0).W) Then
                        Call Erase_LineLoad(i, L)
                        GoTo 296
                    End If
                End If
            Next i
        Else
            ' With a right wall, the right support line is taken from the last surface point of
            ' the first right-side stage, replacing the ST value.
            RightSupportLine = DS.StagesR(0).SurfaceR(DS.StagesR(0).SurfaceR.GetUpperBound(0)).X
            For i = 0 To UBs
                ' Kept-behind loads on wall 1 go Xkeepback beyond its right face, and those on
                ' wall 0 go in front of it. Kept-behind loads with a negative WallIndex fall
                ' through to the checks below.
                If L(i).KeepBehindWall And L(i).WallIndex >= 0 Then
                    If L(i).WallIndex = 1 Then
                        L(i).X = MyW(1).X + MyW(1).W + L(i).Xkeepback
                    Else
                        L(i).X = MyW(0).X - L(i).Xkeepback
                    End If
                ElseIf L(i).IsOnWall Then
                    ' A load marked on a wall here needs a valid WallIndex, because it is used
                    ' directly as an index into MyW.
                    If Not MyW(L(i).WallIndex).WallType = WallTypes.wtContinuousBeam Then
                        L(i).X = MyW(L(i).WallIndex).X
                    End If
                Else
                    If L(i).X < LeftSupportLine Or L(i).X > RightSupportLine Then
                        Call Erase_LineLoad(i, L)
                        GoTo 296
                    End If
                    If L(i).X > MyW(0).X And L(i).X < (MyW(0).X + MyW(0).W) Then
                        Call Erase_LineLoad(i, L)
                        GoTo 296
                    End If
                    ' With two walls, a free load inside either wall's thickness is erased.
                    If L(i).X > MyW(1).X And L(i).X < (MyW(1).X + MyW(1).W) Then
                        Call Erase_LineLoad(i, L)
                        GoTo 296
                    End If
                End If
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Re-fits surface-following line loads, surcharges and footings, then updates water levels. nW
    ''' selects which water record drives the other.
    ''' </summary>
    Public Sub Recheck_LoadsWaterAndOthers(ByRef DS As DesignSection, ByRef nW As Integer)

        Dim L As Integer
        Dim i As Integer

        ' Each block has its own Try with an empty Catch, so a missing array or a failing helper
        ' ends only that block and the later ones still run.
        Try
            L = DS.LineLoads.GetUpperBound(0)
            For i = 0 To L
                If DS.LineLoads(i).IsSurface Then
                    AdjustSurfaceLineLoad(DS.LineLoads(i), DS.Stages, DS.StagesR, DS.MyWall, DS)
                End If
            Next i
        Catch ex As Exception
        End Try

        Try
            L = DS.Surcharges.GetUpperBound(0)
            For i = 0 To L
                If DS.Surcharges(i).IsSurface Then
                    AdjustSurfaceSurcharge(DS.Surcharges(i), DS.Stages, DS.StagesR, DS.MyWall, DS)
                End If
            Next i
        Catch ex As Exception
        End Try

        Try
            ' Footings is read at module level rather than from DS, and only footings marked
            ' IsSurface are adjusted, against the left-side stages.
            L = Footings.GetUpperBound(0)
            For i = 0 To L
                If Footings(i).IsSurface Then AdjustFootingLevel(Footings(i), DS.Stages, DS.MyWall)
            Next
        Catch ex As Exception
        End Try

        Try
            ' The first water record gets its groundwater elevation recalculated only when it is
            ' the driving one.
            If nW = 0 Then
                Set_GroundWaterEL(DS.Water(0), 0, DS.Stages.GetUpperBound(0), DS)
            End If
        Catch ex As Exception

        End Try


        If DS.UseRightWall And DS.Water.GetUpperBound(0) > 0 Then

            Try
                ' Saves Water(1).Zexc per stage so it can be restored at the end. This relies on
                ' Water(1) and StagesR having at least as many stage entries as Stages; otherwise
                ' the Catch ends the synchronisation partway.
                Dim ZWN(DS.Stages.GetUpperBound(0)) As Double
                For i = 0 To DS.Stages.GetUpperBound(0)
                    ZWN(i) = DS.Water(1).Zexc(i)
                Next
                If nW = 1 Then
                    Set_GroundWaterEL(DS.Water(1), 0, DS.StagesR.GetUpperBound(0), DS)
                End If
                For i = 0 To DS.Stages.GetUpperBound(0)
                    ' With nW = 0, the second record's Z copies the first record's excavation-side
                    ' level, except on stages that use a separate centre water level. With nW = 1,
                    ' the copy runs the other way.
                    If nW = 0 Then
                        If Not DS.StagesR(i).UseDifferentCenterWaterEL Then
                            DS.Water(1).Z(i) = DS.Water(0).Zexc(i)
                        End If
                    ElseIf nW = 1 Then
                        DS.Water(0).Zexc(i) = DS.Water(1).Z(i)
                    End If
                Next
                ' Water(1).Zexc ends with the values it had on entry, whatever the calls above did
                ' to it.
                For i = 0 To DS.Stages.GetUpperBound(0)
                    DS.Water(1).Zexc(i) = ZWN(i)
                Next i
            Catch ex As Exception
            End Try

        End If


    End Sub

    ''' <summary>
    ''' Declared without a return type, so callers receive an Object holding the Boolean result.
    ''' </summary>
    Public Function DrawButtonsArePushed()
        Dim DrawPushed As Boolean
        DrawPushed = False

        If PushSelect Then DrawPushed = True
        If PushDraw Then DrawPushed = True
        If PushErase Then DrawPushed = True
        If PushSplit Then DrawPushed = True
        If PushAddWall Then DrawPushed = True
        If PushAddTieback Then DrawPushed = True
        If PushAddStrut Then DrawPushed = True
        If PushAddRaker Then DrawPushed = True
        If PushAddSlab Then DrawPushed = True
        If PushAddFixity Then DrawPushed = True
        If PushAddSpring Then DrawPushed = True
        If PushAddSurcharge Then DrawPushed = True
        If PushAddPointLoad Then DrawPushed = True
        If PushAddWallSurcharge Then DrawPushed = True
        If PushAddWallLineLoad Then DrawPushed = True
        If PushExcavate Then DrawPushed = True
        If PushBackfill Then DrawPushed = True
        If PushAutodesign Then DrawPushed = True

        ' The result is True when any module-level Push flag is set or when DeepCommandManager
        ' reports an active drawing command.
        Dim ActiveDrawingBool As Boolean = DeepCommandManager.IsDrawButtonPushed()

        DrawButtonsArePushed = DrawPushed Or ActiveDrawingBool

    End Function

End Module
