' Prints the calculated results of one construction stage of a design section onto a print page,
' drawing each result kind that the global DrawMyResults flags select. Draw_MyResultsP first draws
' the axes, passing them the arrays MyGS and Mind, and then reads MyGS as per-graph scale settings
' and Mind as graph-kind indices. Each result kind is drawn for the left wall MyWall(0) and, when
' a right wall is in use, for MyWall(1). The three stress routines below share one pattern: they
' pick page scales, map wall node elevations to page Y, and draw left-side values as a polyline to
' the left of the wall line and right-side values to the right. They draw only when the graph's Y
' axis is reversed, and they take units from MODprojectInfo.GeneralInfo rather than from the
' design section.
Option Explicit On

Imports System.Math

Partial Module ModMain

#Region "Graph drawing subs"

#Region "Printing"


    ''' <summary>
    ''' MyN is the stage index into DS.Stages and the wall result arrays. MyXo and MyYo are the page
    ''' origin, and MyHeight and MyWidth give the drawing area in page units. Show_Env and Fill_Env
    ''' only affect the moment graph.
    ''' </summary>
    Public Sub Draw_MyResultsP(ByVal MyN As Integer, ByRef target As System.Drawing.Printing.PrintPageEventArgs, _
                              ByVal MyXo As Double, ByVal MyYo As Double, ByVal MyHeight As Integer, ByVal MyWidth As Integer, _
                              ByVal Show_Env As Boolean, ByVal Fill_Env As Boolean, ByRef DS As MOD_DesignSections.DesignSection, ByRef MyFont As Font)

        'this sub would draw results of analysis on printing sheet

        Dim MyG As MODgraphs.GraphSetting = DS.GlobalXY
        Dim g As System.Drawing.Graphics = target.Graphics
        Dim Mind() As Integer
        Dim Minn As Integer
        Dim MyGS() As MODgraphs.GraphSetting

        ' If the stage or the project is not calculated, every result graph is skipped. The stage
        ' title and seismic acceleration after label 345 are still attempted.
        If Not DS.Stages(MyN).IsCalculated Or IsCalculated = False Then
        Else
            'instance graph setting


            If DS.MyInfo.UnitSystem = UNIT_SYSTEM.US Then
                ' US units get grid lines every 20 with minor lines every 10, and other units
                ' every 5 and 2.5. These are set on MyG before the axes are drawn with it.
                MyG.MajorGridX = 20
                MyG.MinorGridX = 10
                MyG.MajorGridY = 20
                MyG.MinorGridY = 10
            Else
                MyG.MajorGridX = 5
                MyG.MinorGridX = 2.5
                MyG.MajorGridY = 5
                MyG.MinorGridY = 2.5
            End If


            ' Axis drawing is wrapped in a Try so that an exception there does not stop the result
            ' curves from being attempted.
            Try
                Dim UseRW As Boolean = False
                ' A right wall counts only when the section has more than one wall and
                ' UseRightWall is set. The same two-part test guards every right-wall drawing
                ' below.
                If DS.MyWall.GetUpperBound(0) > 0 And DS.UseRightWall Then UseRW = True
                ' The ordinary axis routine is used only when neither the first nor the last wall
                ' is a RETAININGWALLSHORING.
                If DS.MyWall(0).WallType <> WALLTYPES.RETAININGWALLSHORING And DS.MyWall(DS.MyWall.GetUpperBound(0)).WallType <> WALLTYPES.RETAININGWALLSHORING Then

                    Draw_MyXaxisP(target, MyN, DS.MyWall, MyGS, MyG, Mind, MyXo, MyYo, MyHeight, MyWidth, UseRW, 0, DS.MyInfo, DS)
                Else 'this is raked timber retaining wall case 
                    'here set scale and draw shoring wall here
                    If MyG.UseAutoScale Then '@setup correct scale depending on drawing area 
                        ' The shoring-wall axis routine receives no page size, so autoscale is
                        ' resolved here with 40 units of width and 50 of height held back. For
                        ' example, a width of 640 over an X range of 30 gives ScaleX = 600/30 =
                        ' 20.
                        Dim SCX As Double = (MyWidth - 40) / Math.Abs(MyG.Xmax - MyG.Xmin)
                        Dim SCY As Double = (MyHeight - 50) / Math.Abs(MyG.Ymax - MyG.Ymin)
                        MyG.ScaleX = SCX
                        MyG.ScaleY = SCY

                    End If


                    Draw_MyXaxis_RT_Wall(g, MyN, DS.MyWall, MyGS, MyG, Mind, MyXo, MyYo, UseRW, 0, DS.MyInfo, DS, MyFont, MyFont)

                End If

            Catch ex As Exception

            End Try


            ' Stress graphs take their horizontal stress scale from MyGS(0) and their vertical
            ' scale from MyG, so MyGS(0).ScaleY is matched to MyG before drawing.
            If DrawMyResults(0) Then 'Lateral Stresses
                MyGS(0).ScaleY = MyG.ScaleY

                Draw_LateralStressesP(target, MyN, DS.MyWall(0), MyG, MyGS(0).ScaleX, MyXo, MyYo, MyHeight, MyWidth)
                If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then
                    MyGS(0).ScaleY = MyG.ScaleY
                    ' A right shoring wall is drawn by the RT routine with its own RT_Wal(1) data
                    ' instead of the plain lateral stress routine.
                    If DS.MyWall(1).WallType <> WALLTYPES.RETAININGWALLSHORING Then
                        Draw_LateralStressesP(target, MyN, DS.MyWall(1), MyG, MyGS(0).ScaleX, MyXo, MyYo, MyHeight, MyWidth)
                    ElseIf DS.MyWall(1).WallType = WALLTYPES.RETAININGWALLSHORING Then
                        'draw right shoring wall
                        Draw_LateralStresses_RT_Wall(g, MyN, DS.MyWall(1), DS.RT_Wal(1), MyG, MyGS(0).ScaleX, MyXo, MyYo)

                    End If


                End If
            End If
            If DrawMyResults(1) Then
                MyGS(0).ScaleY = MyG.ScaleY
                ' Total vertical stresses have no shoring-wall variant, so both walls use the
                ' plain routine.
                Draw_TotalVerticalStressesP(target, MyN, DS.MyWall(0), MyG, MyGS(0).ScaleX, MyXo, MyYo, MyHeight, MyWidth)
                If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then

                    MyGS(0).ScaleY = MyG.ScaleY
                    Draw_TotalVerticalStressesP(target, MyN, DS.MyWall(1), MyG, MyGS(0).ScaleX, MyXo, MyYo, MyHeight, MyWidth)
                End If

            End If
            If DrawMyResults(2) Then

                MyGS(0).ScaleY = MyG.ScaleY
                ' A shoring left wall gets its vertical stresses from the RT routine using
                ' RT_Wal(0). Any other wall type gets effective stresses.
                If DS.MyWall(0).WallType <> WALLTYPES.RETAININGWALLSHORING Then
                    Draw_EffectiveVerticalStressesP(target, MyN, DS.MyWall(0), MyG, MyGS(0).ScaleX, MyXo, MyYo, MyHeight, MyWidth)
                ElseIf DS.MyWall(0).WallType = WALLTYPES.RETAININGWALLSHORING Then
                    Draw_VerticalStresses_RT_Wall(g, MyN, DS.MyWall(0), DS.RT_Wal(0), MyG, MyGS(0).ScaleX, MyXo, MyYo)

                End If

                If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then
                    MyGS(0).ScaleY = MyG.ScaleY

                    If DS.MyWall(1).WallType <> WALLTYPES.RETAININGWALLSHORING Then
                        Draw_EffectiveVerticalStressesP(target, MyN, DS.MyWall(1), MyG, MyGS(0).ScaleX, MyXo, MyYo, MyHeight, MyWidth)
                    ElseIf DS.MyWall(1).WallType = WALLTYPES.RETAININGWALLSHORING Then
                        Draw_VerticalStresses_RT_Wall(g, MyN, DS.MyWall(1), DS.RT_Wal(1), MyG, MyGS(0).ScaleX, MyXo, MyYo)

                    End If

                End If
            End If
            If DrawMyResults(3) Then
            End If


            If DrawMyResults(4) Then
            End If

            If DrawMyResults(5) Then
            End If
            If DrawMyResults(6) Then
                MyGS(0).ScaleY = MyG.ScaleY
                If DS.MyWall(0).WallType <> WALLTYPES.RETAININGWALLSHORING Then
                    ' Water pressures follow the same split: the plain routine for ordinary walls
                    ' and the RT routine with RT_Wal for shoring walls.
                    Draw_WaterStressesP(target, MyN, DS.MyWall(0), MyG, MyGS(0).ScaleX, MyXo, MyYo, MyHeight, MyWidth)
                Else
                    Draw_WaterStresses_RT_Wall(g, MyN, DS.MyWall(0), DS.RT_Wal(0), MyG, MyGS(0).ScaleX, MyXo, MyYo)

                End If

                If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then
                    MyGS(0).ScaleY = MyG.ScaleY
                    If DS.MyWall(1).WallType <> WALLTYPES.RETAININGWALLSHORING Then
                        Draw_WaterStressesP(target, MyN, DS.MyWall(1), MyG, MyGS(0).ScaleX, MyXo, MyYo, MyHeight, MyWidth)
                    Else
                        Draw_WaterStresses_RT_Wall(g, MyN, DS.MyWall(1), DS.RT_Wal(1), MyG, MyGS(0).ScaleX, MyXo, MyYo)

                    End If

                End If
            End If
            If DrawMyResults(7) Then
                ' For the left wall, surcharge stresses use whatever ScaleY MyGS(0) already holds.
                ' It is set to MyG.ScaleY only before the right wall.
                Draw_SurchargeStressesP(target, MyN, DS.MyWall(0), MyG, MyGS(0).ScaleX, MyXo, MyYo, MyHeight, MyWidth)
                If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then
                    MyGS(0).ScaleY = MyG.ScaleY
                    Draw_SurchargeStressesP(target, MyN, DS.MyWall(1), MyG, MyGS(0).ScaleX, MyXo, MyYo, MyHeight, MyWidth)
                End If
            End If
            If DrawMyResults(23) Then
                ' Seismic stresses take the left-wall ScaleY directly from DS.GlobalXY, while the
                ' right wall uses MyG.ScaleY.
                MyGS(0).ScaleY = DS.GlobalXY.ScaleY
                Draw_SeismicStressesP(target, MyN, DS.MyWall(0), MyG, MyGS(0).ScaleX, MyXo, MyYo, MyHeight, MyWidth)
                If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then
                    MyGS(0).ScaleY = MyG.ScaleY
                    Draw_SeismicStressesP(target, MyN, DS.MyWall(1), MyG, MyGS(0).ScaleX, MyXo, MyYo, MyHeight, MyWidth)
                    'draw right wall
                End If
            End If
            If DrawMyResults(8) Then
                Dim j, i As Integer
                ' The loop stops at the first Mind slot holding 1, and j becomes that slot's index
                ' into MyGS for the moment graph. For example, Mind = {0, 1, 2, 3} gives j = 1.
                Minn = Mind.GetUpperBound(0)

                For j = 0 To Minn
                    If Mind(j) = 1 Then Exit For
                Next
                MyGS(j).UseAutoScale = True
                MyGS(j).ScaleY = MyG.ScaleY
                Dim g1 As System.Drawing.Graphics = target.Graphics 'Declare G1 as graphics at begining
                Draw_MomentP(target, MyN, DS.MyWall(0), MyG, MyGS(j).ScaleX, MyXo, MyYo, MyHeight, MyWidth)

                If Show_Env Then 'if show moment envelope checked
                    Draw_MomentEnvelope(g1, MyN, DS.MyWall(0), MyG, MyGS(j).ScaleX, MyXo, MyYo, Fill_Env, MyGS(j), MyFont)

                End If


                ' The moment curve is drawn again after the envelope so that it lies on top of a
                ' filled envelope, because later GDI+ drawing covers earlier drawing.
                Draw_MomentP(target, MyN, DS.MyWall(0), MyG, MyGS(j).ScaleX, MyXo, MyYo, MyHeight, MyWidth)

                If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then 'if true then
                    ' For the right wall, autoscale is switched off on the moment graph settings
                    ' before its envelope and curve are drawn with the same scale.
                    MyGS(j).UseAutoScale = False

                    If Show_Env Then Draw_MomentEnvelope(g, MyN, DS.MyWall(1), MyG, MyGS(j).ScaleX, MyXo, MyYo, Fill_Env, MyGS(j), MyFont)
                    Draw_MomentP(target, MyN, DS.MyWall(1), MyG, MyGS(j).ScaleX, MyXo, MyYo, MyHeight, MyWidth)
                End If
            End If
            If DrawMyResults(9) Then

                Dim j, i As Integer
                Minn = Mind.GetUpperBound(0)
                ' The shear graph uses the first Mind slot holding 2 and takes its scale from the
                ' matching MyGS entry.
                For j = 0 To Minn
                    If Mind(j) = 2 Then Exit For
                Next
                MyGS(j).ScaleY = MyG.ScaleY
                Draw_ShearP(target, MyN, DS.MyWall(0), MyG, MyGS(j).ScaleX, MyXo, MyYo, MyHeight, MyWidth)
                If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then
                    MyGS(0).ScaleY = MyG.ScaleY
                    Draw_ShearP(target, MyN, DS.MyWall(1), MyG, MyGS(j).ScaleX, MyXo, MyYo, MyHeight, MyWidth)
                End If
            End If

            If DrawMyResults(10) Then
                Dim j, i As Integer
                Minn = Mind.GetUpperBound(0)
                ' The deflection graph uses the first Mind slot holding 3. Settlements share that
                ' scale and come from Stages for the left wall and StagesR for the right.
                For j = 0 To Minn
                    If Mind(j) = 3 Then Exit For
                Next
                Draw_DeflectionsP(target, MyN, DS.MyWall(0), MyG, MyGS(j).ScaleX, MyXo, MyYo, MyHeight, MyWidth)
                Draw_Settlements(g, MyN, DS.Stages(MyN), MyG, MyGS(j).ScaleX, MyXo, MyYo)
                If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then
                    MyGS(0).ScaleY = MyG.ScaleY
                    Draw_DeflectionsP(target, MyN, DS.MyWall(1), MyG, MyGS(j).ScaleX, MyXo, MyYo, MyHeight, MyWidth)
                    Draw_Settlements(g, MyN, DS.StagesR(MyN), MyG, MyGS(j).ScaleX, MyXo, MyYo)
                End If
            End If


            ' Slope drawings are attempted only once slope stability has been computed for this
            ' stage. Each one is wrapped so that a failure cannot abort the support drawing that
            ' follows.
            If DS.Stages(MyN).SlopeStabIsCalculated Then ' make additional check here whether slope stability was performed

                If DrawMyResults(19) Then

                    Try

                        ' The factor-of-safety shading over the trial points is drawn first, and
                        ' the grid is then laid over it.
                        Call Draw_SlopePointsFSShadesP(target, DS.MyWall(0), DS.Stages(MyN).SLP, MyG, DS.MyInfo, MyXo, MyYo, MyWidth, MyHeight, DS)
                        Call Draw_SlopeFSGridP(target, DS.Stages(MyN).SLP, MyG, DS.ProjectInfo, MyXo, MyYo, MyWidth, MyHeight)
                    Catch ex As Exception

                    End Try

                End If

                If DrawMyResults(18) Then
                    Try
                        ' Only the critical slope result SLPcrit is drawn here.
                        Call Draw_SlopePointFSP(target, DS.Stages(MyN).SLPcrit, MyG, DS.ProjectInfo, MyXo, MyYo, MyWidth, MyHeight)
                    Catch ex As Exception

                    End Try

                End If
            End If

            Try
                ' CN1 is the last support index, so the loop covers every support, including
                ' inactive ones, which it skips.
                Dim CN1 As Integer = DS.Supports.GetUpperBound(0)
                If DrawMyResults(13) Then
                    Dim Mys1, MyS As Double
                    MyS = 0

                    ' The largest absolute Fx/S over the supports active in this stage sets Mys1,
                    ' so that the largest value times Mys1 equals 40. For example, a maximum of 8
                    ' gives Mys1 = 40/8 = 5.
                    For k1 As Integer = 0 To CN1
                        If DS.Supports(k1).IsActive(MyN) Then
                            MyS = Math.Max(MyS, Math.Abs(DS.Supports(k1).Fx(MyN) / DS.Supports(k1).S))
                        End If

                    Next
                    ' If there are no active supports, or all forces are zero, MyS stays 0. The
                    ' jump to 345 avoids dividing by zero and skips the support drawing.
                    If MyS = 0 Then GoTo 345
                    Mys1 = 40.0# / MyS
                    'here draw supports for reatining wall
                    Draw_SupportR(g, DS.MyWall, MyN, DS.Supports, MyG, Mys1, MyXo, MyYo, DS, MyFont, False, 0, True, 100, False, 0)

                End If
            Catch ex As Exception

            End Try
        End If
345:
        Try
            ' The stage title is placed 40 units left of and 40 units above the graph origin.
            If DrawMyResults(22) = True Then 'draw stage title
                Draw_StageTimeP(target, DS.Stages(MyN), MyXo - 40, MyYo - 40)

            End If

        Catch ex As Exception

        End Try
        Try


            ' Seismic acceleration is shown only for stages with EQ_Use set. It is positioned with
            ' DS.GlobalXY rather than the local MyG.
            If DS.Stages(MyN).EQ_Use = True Then
                Draw_SeismicAccelP(target, MyN, DS.Stages(MyN), DS.GlobalXY, MyXo, MyYo, MyWidth)
            End If

        Catch ex As Exception

        End Try


    End Sub
    
    ''' <summary>
    ''' Draws the total vertical stress profiles of one wall for stage MyN in black, with SvTL to
    ''' the left of the wall line and SvTR to the right. Stress magnitude is scaled by SCLDraw and
    ''' elevation by the graph's Y scale.
    ''' </summary>
    Public Sub Draw_TotalVerticalStressesP(ByRef target As System.Drawing.Printing.PrintPageEventArgs, ByVal MyN As Integer, _
                            ByRef MyWW As Wall, _
                            ByVal MyG As MODgraphs.GraphSetting, ByVal SCLDraw As Double, _
                            ByVal Xo As Double, ByVal Yo As Double, ByVal MyHeight As Integer, ByVal MyWidth As Integer)
        'Draw total vertical stresses on left and right side of the wall. 
        Dim g As System.Drawing.Graphics = target.Graphics
        Dim G2 As New System.Drawing.Pen(Drawing.Color.Black)
        G2.Width = 2
        Dim MyX, MyY, X, Y, X1, Y1, Y2 As Integer
        Dim i, j As Integer
        Dim MyFont As New Font("Arial", 8, FontStyle.Regular)
        Dim MyBrush As New SolidBrush(Drawing.Color.Black)
        Dim XofDraw As Integer
        Dim MB2 As New SolidBrush(Drawing.Color.Black)

        Dim MyUnit As String
        Dim MyNmin As Integer
        Dim Xps As Integer
        Dim MyScaleX, MyScaleY As Double

        MyScaleX = MyG.ScaleX
        MyScaleY = MyG.ScaleY

        ' With autoscale on, the stored scales are replaced by ones that fit Xmin..Xmax and
        ' Ymin..Ymax into the page area, less 40 and 50 units of margin.
        If MyG.UseAutoScale Then 'presaved scale @setup correct scale depending on drawing area 
            MyScaleX = (MyWidth - 40) / Math.Abs(MyG.Xmax - MyG.Xmin)
            MyScaleY = (MyHeight - 50) / Math.Abs(MyG.Ymax - MyG.Ymin)
        End If

        ' Nothing is drawn unless the Y axis is reversed, although the pen, font and brushes are
        ' still disposed below.
        If MyG.ReverseY Then
            Dim ND As Integer
            ' US units are labelled ksf and rounded to 3 decimals. Other systems use the
            ' GeneralInfo unit string and are rounded to 1 decimal.
            If MODprojectInfo.GeneralInfo.UnitSystem = UNIT_SYSTEM.US Then
                MyUnit = "ksf"
                ND = 3
            Else
                MyUnit = MODprojectInfo.GeneralInfo.UnitS
                ND = 1
            End If
            ' here if y axis is reversed, L is top and Top is bottom 
            Y1 = Yo + ((MyG.Ymax - MyWW.Top) * MyScaleY)
            ' X1 is the wall line on the page. Elevations map as Yo + (Ymax - EL) * ScaleY, so
            ' Ymax lies at Yo. For example, Ymax = 10, EL = 4, ScaleY = 20 and Yo = 50 give Y =
            ' 170.
            X1 = Xo + ((MyWW.X - MyG.Xmin) * MyScaleX)
            Y2 = Yo + ((MyG.Ymax - MyWW.L) * MyScaleY)

            MyNmin = MyWW.W * MyScaleX
            Xps = MyWW.L * MyScaleY

            MyNmin = Max(5, MyNmin)
            Try
                ' The polyline starts at the wall top on the wall line and visits every node from
                ' 0 to Nd, each shifted left by SvTL * SCLDraw. For example, SvTL = 2.5 with
                ' SCLDraw = 10 lands 25 units left of the wall. The Integer variables round each
                ' point to a whole page unit.
                X = X1
                Y = Y1
                For i = 0 To MyWW.Nd
                    MyY = Yo + ((MyG.Ymax - MyWW.EL(i)) * MyScaleY)
                    MyX = X1 - (MyWW.SvTL(i, MyN) * SCLDraw)
                    g.DrawLine(G2, X, Y, MyX, MyY)
                    X = MyX
                    Y = MyY
                Next

                ' With Show_MinMax set, only the value at the last node Nd is labelled, and only
                ' when it is positive. The label sits 55 units left of that point and 7 units up.
                ' For example, 12.3456 prints as 12.346 ksf in US units.
                If Show_MinMax Then
                    If MyWW.SvTL(MyWW.Nd, MyN) > 0 Then
                        g.DrawString(Math.Round(MyWW.SvTL(MyWW.Nd, MyN), ND) & " " & MyUnit, MyFont, MyBrush, MyX - 55, MyY - 7)
                    End If 'draw min value on graph
                End If
            Catch ex As Exception

            End Try


            ' The right side has its own Try so that a failure in the left profile does not
            ' suppress it. It mirrors the left, with the label placed 10 units to the right.
            Try
                X = X1
                Y = Y1
                For i = 0 To MyWW.Nd
                    MyY = Yo + ((MyG.Ymax - MyWW.EL(i)) * MyScaleY)
                    MyX = X1 + (MyWW.SvTR(i, MyN) * SCLDraw)
                    g.DrawLine(G2, X, Y, MyX, MyY)
                    X = MyX
                    Y = MyY
                Next
                If Show_MinMax Then
                    If MyWW.SvTR(MyWW.Nd, MyN) > 0 Then
                        g.DrawString(Math.Round(MyWW.SvTR(MyWW.Nd, MyN), ND) & " " & MyUnit, MyFont, MyBrush, MyX + 10, MyY - 7)
                    End If 'draw min value on graph
                End If

            Catch ex As Exception

            End Try
        End If
        ' The pen, font and brushes are created in this sub and are disposed here. g belongs to
        ' the print event and is left open.
        G2.Dispose()
        MyFont.Dispose()
        MyBrush.Dispose()
        MB2.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the effective vertical stresses SvL and SvR of one wall for stage MyN in blue.
    ''' Scaling, placement and labelling follow the total stress routine above.
    ''' </summary>
    Public Sub Draw_EffectiveVerticalStressesP(ByRef target As System.Drawing.Printing.PrintPageEventArgs, ByVal MyN As Integer, _
                            ByRef MyWW As Wall, _
                            ByVal MyG As MODgraphs.GraphSetting, ByVal SCLDraw As Double, _
                            ByVal Xo As Double, ByVal Yo As Double, ByVal MyHeight As Integer, ByVal MyWidth As Integer)
        'Draw effective vertical stresses on left and right side of the wall. 
        Dim g As System.Drawing.Graphics = target.Graphics
        Dim G2 As New System.Drawing.Pen(Drawing.Color.Blue)
        G2.Width = 2
        Dim MyX, MyY, X, Y, X1, Y1, Y2 As Integer
        Dim i, j As Integer
        Dim MyFont As New Font("Arial", 8, FontStyle.Regular)
        Dim MyBrush As New SolidBrush(Drawing.Color.Black)
        Dim XofDraw As Integer
        Dim MB2 As New SolidBrush(Drawing.Color.Black)

        Dim MyUnit As String
        Dim MyNmin As Integer
        Dim Xps As Integer
        Dim MyScaleX, MyScaleY As Double

        MyScaleX = MyG.ScaleX
        MyScaleY = MyG.ScaleY

        ' The autoscale rule is the same as for total stresses, so both graphs line up on the same
        ' page area.
        If MyG.UseAutoScale Then 'presaved scale @setup correct scale depending on drawing area 
            MyScaleX = (MyWidth - 40) / Math.Abs(MyG.Xmax - MyG.Xmin)
            MyScaleY = (MyHeight - 50) / Math.Abs(MyG.Ymax - MyG.Ymin)
        End If

        ' As with total stresses, only a reversed Y axis produces any drawing.
        If MyG.ReverseY Then
            Dim ND As Integer
            If MODprojectInfo.GeneralInfo.UnitSystem = UNIT_SYSTEM.US Then
                MyUnit = "ksf"
                ND = 3
            Else
                MyUnit = MODprojectInfo.GeneralInfo.UnitS
                ND = 1
            End If
            ' here if y axis is reversed, L is top and Top is bottom 
            Y1 = Yo + ((MyG.Ymax - MyWW.Top) * MyScaleY)
            X1 = Xo + ((MyWW.X - MyG.Xmin) * MyScaleX)
            Y2 = Yo + ((MyG.Ymax - MyWW.L) * MyScaleY)

            MyNmin = MyWW.W * MyScaleX
            Xps = MyWW.L * MyScaleY

            MyNmin = Max(5, MyNmin)
            Try
                X = X1
                Y = Y1
                ' The left polyline runs from the wall top through every node, shifted left by SvL
                ' * SCLDraw.
                For i = 0 To MyWW.Nd
                    MyY = Yo + ((MyG.Ymax - MyWW.EL(i)) * MyScaleY)
                    MyX = X1 - (MyWW.SvL(i, MyN) * SCLDraw)
                    g.DrawLine(G2, X, Y, MyX, MyY)
                    X = MyX
                    Y = MyY
                Next

                ' Only a positive effective stress at the bottom node Nd gets a label.
                If Show_MinMax Then
                    If MyWW.SvL(MyWW.Nd, MyN) > 0 Then
                        g.DrawString(Math.Round(MyWW.SvL(MyWW.Nd, MyN), ND) & " " & MyUnit, MyFont, MyBrush, MyX - 55, MyY - 7)
                    End If 'draw min value on graph
                End If
            Catch ex As Exception

            End Try


            ' The right profile is isolated in its own Try and shifted right by SvR * SCLDraw.
            Try
                X = X1
                Y = Y1
                For i = 0 To MyWW.Nd
                    MyY = Yo + ((MyG.Ymax - MyWW.EL(i)) * MyScaleY)
                    MyX = X1 + (MyWW.SvR(i, MyN) * SCLDraw)
                    g.DrawLine(G2, X, Y, MyX, MyY)
                    X = MyX
                    Y = MyY
                Next
                If Show_MinMax Then
                    If MyWW.SvR(MyWW.Nd, MyN) > 0 Then
                        g.DrawString(Math.Round(MyWW.SvR(MyWW.Nd, MyN), ND) & " " & MyUnit, MyFont, MyBrush, MyX + 10, MyY - 7)
                    End If 'draw min value on graph
                End If

            Catch ex As Exception

            End Try
        End If
        ' Only the objects created in this sub are disposed, not the page's Graphics.
        G2.Dispose()
        MyFont.Dispose()
        MyBrush.Dispose()
        MB2.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the water pressures WpresL and WpresR of one wall for stage MyN in light blue, using
    ''' the same geometry as the stress routines.
    ''' </summary>
    Public Sub Draw_WaterStressesP(ByRef target As System.Drawing.Printing.PrintPageEventArgs, ByVal MyN As Integer, _
                            ByRef MyWW As Wall, _
                            ByVal MyG As MODgraphs.GraphSetting, ByVal SCLDraw As Double, _
                            ByVal Xo As Double, ByVal Yo As Double, ByVal MyHeight As Integer, ByVal MyWidth As Integer)
        'Draw water pressures on left and right side of the wall. 
        Dim g As System.Drawing.Graphics = target.Graphics
        Dim G2 As New System.Drawing.Pen(Drawing.Color.LightBlue)
        G2.Width = 2
        Dim MyX, MyY, X, Y, X1, Y1, Y2 As Integer
        Dim i, j As Integer
        Dim MyFont As New Font("Arial", 8, FontStyle.Regular)
        Dim MyBrush As New SolidBrush(Drawing.Color.Black)
        Dim XofDraw As Integer
        Dim MB2 As New SolidBrush(Drawing.Color.Black)

        Dim MyUnit As String
        Dim MyNmin As Integer
        Dim Xps As Integer
        Dim MyScaleX, MyScaleY As Double

        MyScaleX = MyG.ScaleX
        MyScaleY = MyG.ScaleY

        ' Autoscale again fits the graph range into the page area, less 40 by 50 units.
        If MyG.UseAutoScale Then 'presaved scale @setup correct scale depending on drawing area 
            MyScaleX = (MyWidth - 40) / Math.Abs(MyG.Xmax - MyG.Xmin)
            MyScaleY = (MyHeight - 50) / Math.Abs(MyG.Ymax - MyG.Ymin)
        End If

        ' Water pressures are drawn only on a reversed Y axis.
        If MyG.ReverseY Then
            Dim ND As Integer
            If MODprojectInfo.GeneralInfo.UnitSystem = UNIT_SYSTEM.US Then
                MyUnit = "ksf"
                ND = 3
            Else
                MyUnit = MODprojectInfo.GeneralInfo.UnitS
                ND = 1
            End If
            ' here if y axis is reversed, L is top and Top is bottom 
            Y1 = Yo + ((MyG.Ymax - MyWW.Top) * MyScaleY)
            X1 = Xo + ((MyWW.X - MyG.Xmin) * MyScaleX)
            Y2 = Yo + ((MyG.Ymax - MyWW.L) * MyScaleY)

            MyNmin = MyWW.W * MyScaleX
            Xps = MyWW.L * MyScaleY

            MyNmin = Max(5, MyNmin)
            Try
                X = X1
                Y = Y1
                ' Each node's water pressure offsets the point left of the wall line by WpresL *
                ' SCLDraw. Zero pressure keeps the line on the wall.
                For i = 0 To MyWW.Nd
                    MyY = Yo + ((MyG.Ymax - MyWW.EL(i)) * MyScaleY)
                    MyX = X1 - (MyWW.WpresL(i, MyN) * SCLDraw)
                    g.DrawLine(G2, X, Y, MyX, MyY)
                    X = MyX
                    Y = MyY
                Next

                ' A label appears only when the bottom-node pressure is positive, so a dry left
                ' side gets none.
                If Show_MinMax Then
                    If MyWW.WpresL(MyWW.Nd, MyN) > 0 Then
                        g.DrawString(Math.Round(MyWW.WpresL(MyWW.Nd, MyN), ND) & " " & MyUnit, MyFont, MyBrush, MyX - 55, MyY - 7)
                    End If 'draw min value on graph
                End If
            Catch ex As Exception

            End Try


            Try
                X = X1
                Y = Y1
                ' The right side mirrors the left, with WpresR shifting points to the right of the
                ' wall line.
                For i = 0 To MyWW.Nd
                    MyY = Yo + ((MyG.Ymax - MyWW.EL(i)) * MyScaleY)
                    MyX = X1 + (MyWW.WpresR(i, MyN) * SCLDraw)
                    g.DrawLine(G2, X, Y, MyX, MyY)
                    X = MyX
                    Y = MyY
                Next
                If Show_MinMax Then
                    If MyWW.WpresR(MyWW.Nd, MyN) > 0 Then
                        g.DrawString(Math.Round(MyWW.WpresR(MyWW.Nd, MyN), ND) & " " & MyUnit, MyFont, MyBrush, MyX + 10, MyY - 7)
                    End If 'draw min value on graph
                End If

            Catch ex As Exception

            End Try
        End If
        ' The pen, font and brushes made here are disposed before returning.
        G2.Dispose()
        MyFont.Dispose()
        MyBrush.Dispose()
        MB2.Dispose()
    End Sub

#End Region '................................This region includes printing sub for graphs

#End Region


End Module
