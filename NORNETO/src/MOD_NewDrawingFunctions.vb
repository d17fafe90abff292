' Highlights, in one colour, the drawable elements of a design section that are currently marked
' as selected. Each group of items is walked in turn: walls, wall elements, wale beams, stage
' surfaces, layer and pore-pressure lines, supports, nails, loads, footings, the boring, water,
' MSE walls, buildings and slope results. Items whose DetectPath.IsSelected is true are drawn in
' one of two ways: their GRP path is stroked with a 2-pixel pen, or their DetectPath.Draw is
' called with the colour. Each group sits in its own Try block, so an unallocated array, a bad
' index or a missing stage skips that group and the rest still draw. The stage index picks which
' stage's surfaces, water surface and slope results are used.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports NORNETO.Issue713
Imports System.Drawing.Drawing2D

Partial Module MOD_NewDrawingFunctions

    ''' <summary>
    ''' iST must index DS.Stages, and also DS.StagesR when the right wall is used. An out-of-range
    ''' value does not raise an error to the caller; the stage-dependent groups are just skipped
    ''' without drawing.
    ''' </summary>
    Public Function DrawSelectedPaths(ByRef g As Graphics, ByRef DS As MOD_DesignSections.DesignSection, ByRef nDES As Integer, ByRef iST As Integer, ByRef MyColor As Color)

        Dim i As Integer
        ' One pen serves all the groups that stroke GRP directly. Its width of 2 makes the outline
        ' stand out, and it is released at the end.
        Dim myPen As New Pen(MyColor)
        myPen.Width = 2
        Dim j As Integer

        'Draws the beams and nailfacings selected
        Try
            ' GetUpperBound throws on an array that was never allocated, and the empty Catch then
            ' skips only this group. An exception partway through the loop also ends this group,
            ' so later items in the same array are not drawn.
            For i = 0 To DS.MyWall.GetUpperBound(0)
                If DS.MyWall(i).DetectPath.IsSelected Then
                    g.DrawPath(myPen, DS.MyWall(i).DetectPath.GRP)
                End If
            Next
        Catch ex As Exception
        End Try

        Try
            For i = 0 To DS.WallElements.GetUpperBound(0)
                If DS.WallElements(i).DetectPath.IsSelected Then
                    g.DrawPath(myPen, DS.WallElements(i).DetectPath.GRP)
                End If
            Next
        Catch ex As Exception
        End Try

        Try
            For i = 0 To DS.WaleBeams.GetUpperBound(0)
                If DS.WaleBeams(i).DetectPath.IsSelected Then
                    g.DrawPath(myPen, DS.WaleBeams(i).DetectPath.GRP)
                End If
            Next
        Catch ex As Exception
        End Try

        'Draws the surface selected
        Try
            ' The left and right surfaces come from the chosen stage, so the same element can be
            ' highlighted in one stage and not in another.
            For i = 0 To DS.Stages(iST).SurfaceL.GetUpperBound(0)
                If DS.Stages(iST).SurfaceL(i).DetectPath.IsSelected Then
                    g.DrawPath(myPen, DS.Stages(iST).SurfaceL(i).DetectPath.GRP)
                End If
            Next
        Catch ex As Exception
        End Try

        Try
            For i = 0 To DS.Stages(iST).SurfaceR.GetUpperBound(0)
                If DS.Stages(iST).SurfaceR(i).DetectPath.IsSelected Then
                    g.DrawPath(myPen, DS.Stages(iST).SurfaceR(i).DetectPath.GRP)
                End If
            Next
        Catch ex As Exception
        End Try

        ' Right-wall surfaces are looked at only when the section uses a right wall, and the
        ' right-wall stage list is indexed with the same iST.
        If DS.UseRightWall Then
            Try
                For i = 0 To DS.StagesR(iST).SurfaceR.GetUpperBound(0)
                    If DS.StagesR(iST).SurfaceR(i).DetectPath.IsSelected Then
                        g.DrawPath(myPen, DS.StagesR(iST).SurfaceR(i).DetectPath.GRP)
                    End If
                Next
            Catch ex As Exception
            End Try
        End If

        Try
            ' Layer lines are checked only in custom line mode. These and the groups drawn below
            ' through DetectPath.Draw get the colour rather than the shared pen.
            If DS.UseCustomLineMode Then
                For i = 0 To DS.LayerLines.GetUpperBound(0)
                    If DS.LayerLines(i).DetectPath.IsSelected Then
                        Call DS.LayerLines(i).DetectPath.Draw(g, MyColor)
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        Try
            ' When there are no pore-pressure lines, Exit Try leaves the block early without
            ' raising an exception.
            If DS.PorePressureLines Is Nothing Then Exit Try
            For i = 0 To DS.PorePressureLines.GetUpperBound(0)
                If DS.PorePressureLines(i).DetectPath.IsSelected Then
                    Call DS.PorePressureLines(i).DetectPath.Draw(g, MyColor)
                End If
            Next
        Catch ex As Exception
        End Try

        Try
            For i = 0 To DS.Stages(iST).CustomSlopeSurface.GetUpperBound(0)
                If DS.Stages(iST).CustomSlopeSurface(i).DetectPath.IsSelected Then Call DS.Stages(iST).CustomSlopeSurface(i).DetectPath.Draw(g, MyColor)
            Next
        Catch ex As Exception

        End Try

        'Draws the supports/anchors
        Try
            For i = 0 To DS.Supports.GetUpperBound(0)
                If DS.Supports(i).DetectPath.IsSelected Then
                    g.DrawPath(myPen, DS.Supports(i).DetectPath.GRP)
                End If
            Next
        Catch ex As Exception
        End Try

        'Draws the Soil Nails
        Try
            For i = 0 To DS.SoilNails.GetUpperBound(0)
                If DS.SoilNails(i).DetectPath.IsSelected Then g.DrawPath(myPen, DS.SoilNails(i).DetectPath.GRP)
            Next
        Catch ex As Exception
        End Try

        Try
            For i = 0 To DS.SoilReinforcements.GetUpperBound(0)
                If DS.SoilReinforcements(i).DetectPath.IsSelected Then g.DrawPath(myPen, DS.SoilReinforcements(i).DetectPath.GRP)
            Next
        Catch ex As Exception
        End Try

        Try
            For i = 0 To DS.SoilNailFacings.GetUpperBound(0)
                If DS.SoilNailFacings(i).DetectPath.IsSelected Then g.DrawPath(myPen, DS.SoilNailFacings(i).DetectPath.GRP)
            Next
        Catch ex As Exception
        End Try

        'Draws the custom loads
        Try
            For i = 0 To DS.Surcharges.GetUpperBound(0)
                If DS.Surcharges(i).DetectPath.IsSelected Then g.DrawPath(myPen, DS.Surcharges(i).DetectPath.GRP)
            Next
        Catch ex As Exception
        End Try

        'Draws the line loads
        Try
            For i = 0 To DS.LineLoads.GetUpperBound(0)
                If DS.LineLoads(i).DetectPath.IsSelected Then g.DrawPath(myPen, DS.LineLoads(i).DetectPath.GRP)
            Next
        Catch ex As Exception
        End Try


        'Draws the footings
        Try
            ' Footings, borings, uniform area surcharges, point loads, vehicles and buildings are
            ' not taken from DS, so they are checked whichever section is passed in.
            For i = 0 To Footings.GetUpperBound(0)
                If Footings(i).DetectPath.IsSelected Then g.DrawPath(myPen, Footings(i).DetectPath.GRP)
            Next
        Catch ex As Exception
        End Try

        'Draws the Boring
        Try
            ' Only the boring at DS.BoringIndex is looked at. An invalid index is absorbed by the
            ' Catch.
            If Borings(DS.BoringIndex).DetectPath.IsSelected Then g.DrawPath(myPen, Borings(DS.BoringIndex).DetectPath.GRP)
        Catch ex As Exception
        End Try

        'Draws the water

        Try
            ' The stage's flag chooses the water geometry. When UseCustomSurface(iST) is False,
            ' the left and right lines of Water(0) are checked, plus the right line of Water(1)
            ' with a right wall. When it is True, only CustomSurface(iST) is checked.
            If DS.Water(0).UseCustomSurface(iST) = False Then
                If DS.Water(0).DetectPathL.IsSelected Then Call DS.Water(0).DetectPathL.Draw(g, MyColor)
                If DS.Water(0).DetectPathR.IsSelected Then Call DS.Water(0).DetectPathR.Draw(g, MyColor)
                If DS.UseRightWall = True Then
                    If DS.Water(1).DetectPathR.IsSelected Then Call DS.Water(1).DetectPathR.Draw(g, MyColor)
                End If
            Else
                If DS.Water(0).CustomSurface(iST).DetectPath.IsSelected Then Call DS.Water(0).CustomSurface(iST).DetectPath.Draw(g, MyColor)
            End If
        Catch ex As Exception
        End Try

        'Draws prescribed loads
        Try
            ' The inner Try wraps each item, so a failure on one prescribed load skips just that
            ' item and the loop goes on. In the earlier groups, a single bad item ends the whole
            ' group.
            For i = 0 To DS.PrescribedLoads.GetUpperBound(0)
                Try
                    If DS.PrescribedLoads(i).DetectPath.IsSelected Then Call DS.PrescribedLoads(i).DetectPath.Draw(g, MyColor)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try

        'Draws moment loads
        Try
            For i = 0 To DS.MomentLoads.GetUpperBound(0)
                Try
                    If DS.MomentLoads(i).DetectPath.IsSelected Then Call DS.MomentLoads(i).DetectPath.Draw(g, MyColor)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try

        'Draws uniform area surcharges
        Try
            For i = 0 To UniformAreaSurcharges.GetUpperBound(0)
                Try
                    ' And, unlike AndAlso, evaluates both operands. A path with no points is not
                    ' drawn, and a missing GRP raises an exception that the inner Catch swallows.
                    If UniformAreaSurcharges(i).DetectPath.GRP.PointCount > 0 And UniformAreaSurcharges(i).DetectPath.IsSelected Then Call UniformAreaSurcharges(i).DetectPath.Draw(g, MyColor)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try

        'Draws point loads
        Try
            For i = 0 To PointLoads.GetUpperBound(0)
                Try
                    ' Works the same way as the surcharges above: an empty path is skipped, and a
                    ' failing item is caught without stopping the loop.
                    If PointLoads(i).DetectPath.GRP.PointCount > 0 And PointLoads(i).DetectPath.IsSelected Then Call PointLoads(i).DetectPath.Draw(g, MyColor)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try

        'DrawsVehicles
        Try
            For i = 0 To Vehicles.GetUpperBound(0)
                Try
                    If Vehicles(i).DetectPath.GRP.PointCount > 0 And Vehicles(i).DetectPath.IsSelected Then Call Vehicles(i).DetectPath.Draw(g, MyColor)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try


        'Draws MSE Walls
        Try
            ' MSE walls belong to the section, while buildings in the next block come from outside
            ' DS. Both use the per-item guard.
            For i = 0 To DS.MSEwalls.GetUpperBound(0)
                Try
                    If DS.MSEwalls(i).DetectPath.GRP.PointCount > 0 And DS.MSEwalls(i).DetectPath.IsSelected Then Call DS.MSEwalls(i).DetectPath.Draw(g, MyColor)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try

        Try
            For i = 0 To Buildings.GetUpperBound(0)
                Try
                    If Buildings(i).DetectPath.GRP.PointCount > 0 And Buildings(i).DetectPath.IsSelected Then Call Buildings(i).DetectPath.Draw(g, MyColor)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try

        'The following are set of lines that represent the slip surface used in the slope stability
        Try
            ' Slip-surface lines are highlighted only when this stage analyses slope stability and
            ' assumptions are being shown. Each entry has two detect paths, and both are checked.
            If DS.Stages(iST).AnalyzeSlopeStability And Show_Assumptions Then
                For i = 0 To DS.SlopeSR.GetUpperBound(0)
                    If DS.SlopeSR(i).DetectPath.IsSelected Then Call DS.SlopeSR(i).DetectPath.Draw(g, MyColor)
                    If DS.SlopeSR(i).DetectPathR.IsSelected Then Call DS.SlopeSR(i).DetectPathR.Draw(g, MyColor)
                Next
            End If
        Catch ex As Exception
        End Try

        'This part draws the slices and the forces acting on the slices for the slope stability
        Try
            ' Slices are drawn only when the slope-stability result and the stage result are both
            ' calculated, one of the two slice result views is on, and slice results are shown.
            ' Slices come from the stage's slope surface.
            If DS.Stages(iST).SlopeStabIsCalculated And DS.Stages(iST).IsCalculated Then
                If DrawMyResults(18) Or DrawMyResults(19) Then 'slice Weight Or Shear Strength
                    If Show_SliceResults Then
                        For i = 0 To DS.Stages(iST).SlopeSur.Slices.GetUpperBound(0)
                            If DS.Stages(iST).SlopeSur.Slices(i).DetectPath.IsSelected Then Call DS.Stages(iST).SlopeSur.Slices(i).DetectPath.Draw(g, MyColor)
                        Next
                    End If
                End If

            End If
        Catch ex As Exception
        End Try

        ' Releases the pen's GDI+ resources. The groups that call DetectPath.Draw do not use this
        ' pen.
        myPen.Dispose()
    End Function
End Module
