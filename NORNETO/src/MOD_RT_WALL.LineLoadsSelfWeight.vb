' Distributes vertical line loads of one construction stage onto the segments of the restraint
' lines of an RT wall polygon, and computes the wall's self weight and centroid.
' Calc_RT_Wall_QyLineLoads clears column MyN of every restraint line's QLy array, then passes each
' active load to Calc_RT_Wall_QyLineLoad with the F_LV factor of the soil code's first S entry.
' That routine branches on the sign from Detect_RT_Wall_POS and adds each load to at most one
' segment, so the clearing must come first or totals would pile up over repeated calls.
' Calc_RT_Wall_SelfW is independent and returns its results through ByRef arguments.
Option Strict Off
Option Explicit On 
Partial Module MOD_RT_WALL
    Public Sub Calc_RT_Wall_QyLineLoads(ByRef MyN As Integer, ByRef R As RT_Wall, ByRef ST As ModMain.Stage, ByRef MyW As ModMain.Wall, ByRef L() As ModMain.LineLoad, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode)
        Dim Nq, k As Integer
        Try
            ' The first S entry's F_LV scales every load; if reading it fails, the outer handler
            ' exits before anything is cleared.
            Dim tempLF As Double = tempUserCode.S(0).F_LV
            ' The loads of this stage are summed below, so the stage's earlier values are cleared.
            For k = 0 To R.RL.GetUpperBound(0)
                For Nq = 0 To R.RL(k).QLy.GetUpperBound(0) : R.RL(k).QLy(Nq, MyN) = 0 : Next
            Next
            For Nq = 0 To L.GetUpperBound(0)
                ' The inner Try lets one failing load be skipped while the remaining loads are
                ' still applied.
                Try
                    If L(Nq).IsActive(MyN) Then Calc_RT_Wall_QyLineLoad(MyN, R, ST, MyW, L(Nq), tempLF)
                Catch ex As Exception
                    'Do Nothing
                End Try
            Next Nq
        Catch ex As Exception
            'Do Nothing
        End Try
    End Sub
    Public Sub Calc_RT_Wall_QyLineLoad(ByRef MyN As Integer, ByRef R As RT_Wall, ByRef ST As ModMain.Stage, ByRef MyW As ModMain.Wall, ByRef L As ModMain.LineLoad, ByRef LF As Double)
        Dim k, j, i As Integer
        Try
            Dim YP, DX, XL, XR, YT, YB, XWT, ZST, ZLT, q, Sx, fx(,) As Double
            ' XL, XR, YT and YB become the bounding box of the wall outline, with YT the smallest
            ' y and YB the largest.
            XL = R.x(0)
            XR = R.x(0)
            YT = R.y(0)
            YB = R.y(1)
            If L.IsActive(MyN) = False Then Exit Sub
            If L.Pz(MyN) = 0 Then Exit Sub
            For k = 0 To R.x.GetUpperBound(0)
                XL = Math.Min(R.x(k), XL)
                XR = Math.Max(R.x(k), XR)
                YT = Math.Min(R.y(k), YT)
                YB = Math.Max(R.y(k), YB)
            Next
            ' Loads outside the box in x, or with Z below the smallest wall y, add nothing; Z is
            ' not checked against YB.
            If L.X < XL Then Exit Sub
            If L.X > XR Then Exit Sub
            If L.Z(MyN) < YT Then Exit Sub
            ZST = Y_Surface(MyN, L.X, ST, MyW, R)
            ' A zero result selects the vertical interface branch, a positive one the bottom
            ' horizontal interface, and a negative one the top interface and outside.
            Dim tempUpDown As Integer = Detect_RT_Wall_POS(R, L.X, L.Z(MyN))
            If tempUpDown = 0 Then
                '---------------------------
                'Vertical Interface
                'Deal with restrain rct segments
                Dim tempCoords() As Double
VerticalInterface:
                ' tempCoords receives the y values where the vertical line at L.X crosses the wall
                ' outline.
                Dim XOnInter As Boolean = Inter_ClosedPath_MultiYatX(R.x, R.y, tempCoords, L.X, True)

                If XOnInter Then
                    Dim tempXBotCoord As Double = R.y(0)
                    Dim tempDepth As Double
                    ' The first crossing not greater than Z becomes the target level; if none
                    ' qualifies, R.y(0) is kept.
                    For k = 0 To tempCoords.GetUpperBound(0)
                        If tempCoords(k) <= L.Z(MyN) Then
                            tempXBotCoord = tempCoords(k)
                            Exit For
                        End If
                    Next
                    For j = 0 To R.RL.GetUpperBound(0)
                        i = R.RL(j).xp.GetUpperBound(0)
                        ' Restraint lines whose end points share an x are skipped, which also
                        ' keeps the slope divisor non-zero.
                        If R.RL(j).xp(0) <> R.RL(j).xp(i) Then
                            XR = Math.Max(R.RL(j).xp(0), R.RL(j).xp(i))
                            XL = Math.Min(R.RL(j).xp(0), R.RL(j).xp(i))
                            If L.X >= XL And L.X <= XR Then
                                ' The level at L.X comes from the straight chord between the first
                                ' and last points, not from the segments: for xp = {0, 2, 4}, yp =
                                ' {5, 5, 7} and L.X = 3, YP = 0.5 and DX = 6.5.
                                YP = (R.RL(j).yp(i) - R.RL(j).yp(0)) / (R.RL(j).xp(i) - R.RL(j).xp(0))
                                DX = R.RL(j).yp(0) + (L.X - R.RL(j).xp(0)) * YP
                                ' Levels are compared after rounding to three decimals, so 6.4996
                                ' and 6.5004 both match 6.5.
                                If Math.Round(DX, 3) = Math.Round(tempXBotCoord, 3) Then
                                    For k = 0 To i - 1
                                        ' Segments are searched by ascending xp; in the example k
                                        ' = 1, since 2 <= 3 <= 4, and at an interior point the
                                        ' earlier segment wins.
                                        If R.RL(j).xp(k) <= L.X And R.RL(j).xp(k + 1) >= L.X Then
                                            R.RL(j).QLy(k, MyN) += L.Pz(MyN) * LF
                                            ' Only the first matching segment over all restraint
                                            ' lines takes the load; loads on the same segment add
                                            ' up.
                                            GoTo NextStep
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Next
NextStep:
                End If
                    '---------------------------
            ElseIf tempUpDown > 0 Then
                '---------------------------
                'Bottom Horizontal Interface
                For j = 0 To R.RL.GetUpperBound(0)
                    i = R.RL(j).xp.GetUpperBound(0)
                    If R.RL(j).xp(0) <> R.RL(j).xp(i) Then
                        XR = Math.Max(R.RL(j).xp(0), R.RL(j).xp(i))
                        XL = Math.Min(R.RL(j).xp(0), R.RL(j).xp(i))
                        If L.X >= XL And L.X <= XR Then
                            YP = (R.RL(j).yp(i) - R.RL(j).yp(0)) / (R.RL(j).xp(i) - R.RL(j).xp(0))
                            DX = R.RL(j).yp(0) + (L.X - R.RL(j).xp(0)) * YP
                            ' Here the chord level must equal the load's own Z, not an outline
                            ' crossing.
                            If Math.Round(DX, 3) = Math.Round(L.Z(MyN), 3) Then
                                For k = 0 To i - 1
                                    If R.RL(j).xp(k) <= L.X And R.RL(j).xp(k + 1) >= L.X Then
                                        R.RL(j).QLy(k, MyN) += L.Pz(MyN) * LF
                                        GoTo NextStep1
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next
NextStep1:
                '---------------------------
            ElseIf tempUpDown < 0 Then
                '---------------------------
                'Top Horizontal Interface & Out
                If L.Z(MyN) <= ZST Then GoTo VerticalInterface
                '---------------------------
            End If
        Catch ex As Exception
            'Do Nothing
        End Try
    End Sub
    Public Sub Calc_RT_Wall_SelfW(ByRef R As RT_Wall, ByRef W As Double, ByRef Xc As Double, ByRef Yc As Double, ByRef gWall As Double)
        Try
            Dim Area As Double
            Area = Mod_Math.Region_Area(R.x, R.y, True)
            ' The absolute value keeps W non-negative; a 2 by 3 area with gWall 24 gives W = 144.
            Area = Math.Abs(Area)
            Mod_Math.Region_Area_Centroid(R.x, R.y, Area, Xc, Yc)
            ' If an earlier call throws, W keeps its incoming value because errors are swallowed.
            W = Area * gWall
        Catch ex As Exception

        End Try
    End Sub
End Module
