' Holds the load and support-reaction arithmetic for a wall. Mbot_about_i adds up a moment from
' segment loads over a range of levels. Place_SupportReaction scales a force into one support's
' start or end slot for one stage, chosen by which wall index the support's ends sit on.
' Place_SupportReactions_FINAL then walks every stage and support and turns FxST and FxEND into
' the final Fx. Because FINAL only reads those two slots, its result depends on them having been
' filled for each stage beforehand.
Option Strict Off
Option Explicit On

Partial Module ModMain

    '************************************************************************************************
    Public Function Mbot_about_i(ByVal iSP As Integer, ByVal i0 As Integer, ByRef MyW As Wall, ByRef QL() As Double, ByRef wi() As Double, ByVal wj() As Double, ByVal Mtop As Double, _
                                 ByVal DR_Side As Integer) As Double
        'DR_Side = 0 Downstream, = 1 Upstream

        Dim i As Integer
        Dim C As Integer = -1
        Dim N As Integer = wi.GetUpperBound(0)
        ' The sum starts from Mtop, so when i0 is not greater than iSP the loop is skipped and
        ' Mtop is returned unchanged.
        Dim MM As Double = Mtop
        Dim Li As Double
        Dim Lj As Double

        ' Each pass reads EL(i + 1) and wi(i + 1), so EL and wi must reach index i0.
        For i = iSP To i0 - 1
            ' Li is the lever arm from the reference level iSP to the start of segment i. It is
            ' zero on the first pass.
            Li = MyW.EL(i) - MyW.EL(iSP)
            Lj = MyW.EL(i) - MyW.EL(i + 1)
            ' Each segment load is a trapezoid, split into a rectangle of intensity wj(i) and a
            ' triangle of the excess wi(i + 1) - wj(i), each with its own centroid arm. For
            ' example, EL = 10 then 8, wj = 1 and wi = 3 give Li = 0 and Lj = 2, so the rectangle
            ' adds 1*2*(0 - 1) = -2 and the triangle adds 2*2/2*(0 - 4/3) ≈ -2.667.
            MM = MM + wj(i) * Lj * (Li - Lj / 2) + (wi(i + 1) - wj(i)) * Lj / 2 * (Li - 2 * Lj / 3)
            ' The point load QL(i) acts at the top of the segment, so its arm is Li alone.
            MM = MM + QL(i) * (Li)
        Next i

        Mbot_about_i = MM

    End Function

    '************************************************************************************************
    Public Function Place_SupportReaction(ByVal MyN As Integer, ByRef MySP As Support, _
                                          ByVal WallSpace As Double, _
                                          ByVal FX As Double, ByVal xDir As Integer, ByVal Windex As Integer)

        Dim s As Double
        Dim Ang As Double

        Dim Ux As Integer = 0

        ' Types 0, 4 and 5 give +1 and type 2 gives -1. Types 1 and 3 give -1 unless Angle is
        ' exactly 0. Any other type leaves Ux at 0, which makes the placed force 0.
        Select Case MySP.Type
            Case 0
                Ux = 1
            Case 1
                Ux = -1
                Select Case MySP.Angle
                    Case 0.0# : Ux = 1
                    Case 180.0# : Ux = -1
                    Case -180.0# : Ux = -1
                End Select
            Case 2
                Ux = -1
            Case 3
                Ux = -1
                Select Case MySP.Angle
                    Case 0.0# : Ux = 1
                    Case 180.0# : Ux = -1
                    Case -180.0# : Ux = -1
                End Select
            Case 4
                Ux = 1
            Case 5
                Ux = 1
        End Select

        If Windex = 1 And MySP.WallIndex = 1 Then
            Select Case MySP.Type
                Case 0
                    Ux = 1
                Case 1
                    Ux = -1
                    Select Case MySP.Angle
                        Case 0.0# : Ux = 1
                        Case 180.0# : Ux = -1
                        Case -180.0# : Ux = -1
                    End Select
                Case 2
                    Ux = -1
                Case 3
                    Ux = -1
                    Select Case MySP.Angle
                        Case 0.0# : Ux = 1
                        Case 180.0# : Ux = -1
                        Case -180.0# : Ux = -1
                    End Select
                Case 4
                    Ux = 1
                Case 5
                    Ux = 1
            End Select
        End If

        Ang = MySP.Angle
        s = MySP.S

        ' The force is scaled by support spacing over wall spacing and divided by the cosine of
        ' the angle. For example, FX = 100, s = 2, WallSpace = 4 and Ux = 1 give 50 at 0 degrees
        ' and 100 at 60 degrees. A WallSpace of 0 yields an infinite or NaN value before rounding.
        FX = System.Math.Round((Ux * FX * s / WallSpace) / System.Math.Cos(Ang * Math.PI / 180), 3)

        ' A Windex other than 0 or 1 stores nothing in FxST or FxEND.
        Select Case Windex
            Case 0
                'upstream-s-------------------------------------------------------------
                If MySP.WallIndex = Windex Then
                    MySP.FxST(MyN) = FX
                End If
                If MySP.WallIndexEnd = Windex Then
                    MySP.FxEND(MyN) = FX

                End If
            Case 1
                'downstream-s-------------------------------------------------------------
                If MySP.WallIndex = Windex Then
                    MySP.FxST(MyN) = FX
                End If
                If MySP.WallIndexEnd = Windex Then
                    MySP.FxEND(MyN) = FX

                    ' A type 0 support that starts on wall 0 and ends on wall 1 keeps the opposite
                    ' sign in its end slot.
                    If MySP.Type = 0 And MySP.WallIndex = 0 Then
                        MySP.FxEND(MyN) = -FX
                    End If
                End If

        End Select

        ' A wall index of -1 marks an end with no wall, and its slot is cleared.
        If MySP.WallIndex = -1 Then
            MySP.FxST(MyN) = 0

        End If
        If MySP.WallIndexEnd = -1 Then
            ' Only supports with no end wall get Fx set here, copied from the start slot.
            MySP.Fx(MyN) = MySP.FxST(MyN)
            MySP.FxEND(MyN) = 0

        End If

    End Function
    '*******************************************************************
    Public Function Place_SupportReactions_FINAL(ByRef MyW() As Wall, ByRef MySP() As Support, ByVal nST As Integer)

        Dim i As Integer
        Dim j As Integer

        ' An exception ends both loops and is passed on to the caller; supports and stages not yet
        ' reached keep their earlier values.
        Try

            ' Stages run from 0 through nST inclusive, so every per-stage array must hold nST + 1
            ' entries.
            For j = 0 To nST
                For i = 0 To MySP.GetUpperBound(0)

                    ' An inactive support has all three values cleared for that stage.
                    If MySP(i).IsActive(j) = True Then


                        If MySP(i).WallIndex = 0 Then  'INSIDE

                            MySP(i).Fx(j) = MySP(i).FxST(j)

                            If MySP(i).Angle > -90 And MySP(i).Angle < 90 Then
                                MySP(i).Fx(j) = MySP(i).FxST(j)
                            End If

                            If MySP(i).Angle < -90 Or MySP(i).Angle > 90 Then
                                MySP(i).Fx(j) = MySP(i).FxST(j)
                            End If

                            ' Types 1 and 3 at exactly 0 degrees with no end wall have their sign
                            ' flipped.
                            If MySP(i).Type = 1 Or MySP(i).Type = 3 Then
                                If MySP(i).WallIndexEnd < 0 And MySP(i).Angle = 0 Then
                                    MySP(i).Fx(j) *= -1
                                End If
                            End If


                            'CANTILEVER CASE
                            If MySP(i).WallIndexEnd >= 1 Then
                                If MySP(i).Type <> 0 Then
                                    ' When both candidates are negative, the more negative one
                                    ' wins; otherwise the larger one does. For example, Fx = -5
                                    ' and FxEND = 3 give min(-5, -3) = -5, while Fx = 4 and FxEND
                                    ' = 6 give max(4, -6) = 4.
                                    If MySP(i).Fx(j) < 0 And -MySP(i).FxEND(j) < 0 Then
                                        MySP(i).Fx(j) = Math.Min(MySP(i).Fx(j), -MySP(i).FxEND(j))
                                    Else
                                        MySP(i).Fx(j) = Math.Max(MySP(i).Fx(j), -MySP(i).FxEND(j))
                                    End If
                                Else
                                    ' Type 0 compares against FxEND without negating it.
                                    MySP(i).Fx(j) = Math.Max(MySP(i).Fx(j), MySP(i).FxEND(j))

                                End If

                            End If

                            '-------------------------------------------------
                        ElseIf MySP(i).WallIndex = 1 Then 'OUTSIDE
                            ' The angle tests that follow replace this with FxST for any angle
                            ' except exactly -90 or 90, so only those two angles keep the negated
                            ' value.
                            MySP(i).Fx(j) = -MySP(i).FxST(j)

                            If MySP(i).Angle > -90 And MySP(i).Angle < 90 Then
                                MySP(i).Fx(j) = MySP(i).FxST(j)
                            End If

                            If MySP(i).Angle < -90 Or MySP(i).Angle > 90 Then
                                MySP(i).Fx(j) = MySP(i).FxST(j)
                            End If
                            ' With the end on wall 0, the result is the magnitude of the larger of
                            ' Fx and -FxEND.
                            If MySP(i).WallIndexEnd = 0 Then MySP(i).Fx(j) = Math.Abs(Math.Max(MySP(i).Fx(j), -MySP(i).FxEND(j)))

                            If MySP(i).Type = 1 Or MySP(i).Type = 3 Then
                                If MySP(i).WallIndexEnd < 0 And MySP(i).Angle = 0 Then
                                    MySP(i).Fx(j) *= -1
                                End If
                            End If


                        End If

                    Else
                        ' Supports whose WallIndex is neither 0 nor 1 keep whatever Fx they
                        ' already had. Only inactive ones reach this reset.
                        MySP(i).Fx(j) = 0
                        MySP(i).FxST(j) = 0
                        MySP(i).FxEND(j) = 0

                    End If

                Next i
            Next j
        Catch ex As Exception
            Throw
        End Try

    End Function
    '************************************************************************************************
    Public Function Place_CantileverDX(ByVal MyN As Integer, ByRef MySP As Support, ByRef WT() As Double, ByRef WB() As Double)

    End Function
End Module
