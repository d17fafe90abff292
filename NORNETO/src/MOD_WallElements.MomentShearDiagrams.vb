' Draws wall-element results on a GDI+ Graphics surface: moment and shear diagrams with their
' capacity lines, and moment and shear envelopes. Model values are mapped to pixels through the
' GraphSetting. An elevation becomes y = Yo + (Ymax − value) × ScaleY. The wall position becomes x
' = Xo + (X − Xmin) × ScaleX unless MyGS.CustomLocateZeroX pins it to a custom location. Force
' values are divided by the section's S and multiplied by SCLDraw to give horizontal offsets. The
' curves are handed to Draw_NewDoublePointGraph and Draw_NewSinglePointGraph with the shared
' DrawResultsSettings entries 8 (moment) and 9 (shear), while capacity polylines and min/max
' labels are drawn here directly.
Imports NORNETO.ModMain
Imports NORNETO.MODgraphs


Partial Module MOD_WallElements

    Partial Public Class WallElement


        ' ENVELOPES

#Region "DRAWINGS"
        ''' <summary>
        ''' Draws the moment diagram for column MyN of the MI/MJ arrays, with optional stress
        ''' colouring, capacity lines and min/max labels. It does anything only when MyG.ReverseY is
        ''' set; otherwise it goes straight to releasing its pens and brushes.
        ''' </summary>
        Sub Draw_Moment(ByRef g As Graphics, ByVal MyN As Integer, ByVal MyG As GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double,
                         ByRef ShowStressC As Boolean, ByRef MyGS As GraphSetting, ByRef MyFont As Font)
            'uses current OUTPUT UNIT

            Dim Ip, Ind As Integer
            Dim PEN1 As New Pen(Color.Black)
            Dim SBlack As New SolidBrush(Color.Black)
            Dim SRed As New SolidBrush(Color.Black)
            PEN1.Width = 2
            Dim xC, yC As Integer
            Dim xA, yA, xB, yB As Integer
            Dim span As Integer
            Dim SizeLabel As Size
            Dim Max, Min As Double
            Dim iMax, iMin As Integer
            Dim stressf, minstress As Integer

            Dim ScaleX As Double = MyG.ScaleX
            Dim ScaleY As Double = MyG.ScaleY
            Dim strMeasureM As String
            Dim SBlue As SolidBrush = New SolidBrush(Color.Blue)

            ' W and S come from the wall section referenced by WallProperty(MyN). W sets the pixel
            ' width of the stress-colour strips, and S divides moments and capacities so that
            ' labels read in UnitM/UnitL.
            Dim W As Double = ModMain.WallSections(Me.WallProperty(MyN)).W
            Dim S As Double = ModMain.WallSections(Me.WallProperty(MyN)).S
            Dim Hei0, Hei As Integer
            Dim strLabel As String
            Dim Wdistance As Single
            Dim LL As Integer = 1

            Dim Hstressf As Double
            Dim Hminstress As Double


            Dim TMIT As Boolean = MyG.ReverseY

            ' All drawing happens only in reversed-Y mode; when TMIT is False, execution falls
            ' through to the cleanup after label 1998.
            If TMIT Then

                'Draw moment of rectangle deltaX with respect to elevation
                'rectangle height is inclined on the elevation diagram
                'is okay only for small deltaY X-elevations 

                If Show_MinMax Then
                    ' Scans MI and MJ together, so Max ends as the largest end moment above zero
                    ' and Min as the most negative one. Both start at zero, so an all-positive
                    ' column leaves Min = 0 and iMin = 0.
                    Max = 0
                    Min = 0
                    iMax = 0
                    iMin = 0


                    'search maximum and minimum for multiplicators and capacity

                    'for capacity envelope el values are INTERPOLATED
                    ' capacity varies between wall nodes

                    For Ind = 0 To UBound(Me.MI, 1)
                        If Me.MI(Ind, MyN) > Max Then
                            Max = Me.MI(Ind, MyN)
                            iMax = Ind
                        End If

                        If Me.MI(Ind, MyN) < Min Then
                            Min = Me.MI(Ind, MyN)
                            iMin = Ind
                        End If

                        If Me.MJ(Ind, MyN) > Max Then
                            Max = Me.MJ(Ind, MyN)
                            iMax = Ind
                        End If

                        If Me.MJ(Ind, MyN) < Min Then
                            Min = Me.MJ(Ind, MyN)
                            iMin = Ind
                        End If
                    Next
                End If
                Dim x, x0 As Integer


                If ShowStressC Then

                    ' Stress colouring fills each node interval from EL(Ind−1) to EL(Ind) as a
                    ' strip at the wall's x position. Each strip is W × ScaleX wide (at least 1
                    ' px) and at least 3 px tall. yC carries the previous node's pixel y so the
                    ' strips join without gaps.
                    yC = CInt(Yo + (MyG.Ymax - Me.EL(0)) * ScaleY)
                    xA = CInt(Xo + (Me.X - MyG.Xmin) * ScaleX)
                    xB = xA
                    x = xB
                    x0 = CInt(x + W * ScaleX)
                    span = CInt(Math.Max(W * ScaleX, 1))
                    For Ind = 1 To UBound(Me.MI, 1)
                        yA = CInt(Yo + (MyG.Ymax - Me.EL(Ind)) * ScaleY)
                        Hei0 = Math.Max(Math.Abs(yC - yA), 3)

                        Try
                            ' The ratio uses the right capacity MultR for zero or negative moments
                            ' and the left capacity MultL for positive ones. For example, MI = −30
                            ' with MultR = 60 gives 0.5 for interpolatedColor. If anything in this
                            ' block throws, the strip is painted red.
                            If Me.MI(Ind, MyN) <= 0 Then

                                Hstressf = Math.Abs(Me.MI(Ind, MyN) / Me.MultR(Ind, MyN))

                            Else

                                Hstressf = Math.Abs(Me.MI(Ind, MyN) / Me.MultL(Ind, MyN))

                            End If
                            SBlue.Color = interpolatedColor(Hstressf)
                        Catch ex As Exception
                            SBlue.Color = Color.Red
                        End Try
                        g.FillRectangle(SBlue, x, Math.Min(yA, yC), span, Hei0)
                        yC = yA


                    Next

                End If


                strMeasureM = GeneralInfo.UnitM & "/" & GeneralInfo.UnitL


                ' Diagram

                Dim XMI(,) As Double
                Dim XMJ(,) As Double
                ReDim XMI(Me.MI.GetUpperBound(0), 0)
                ReDim XMJ(Me.MI.GetUpperBound(0), 0)
                ' Moments are negated before plotting, so MI = 40 is passed as −40. Only column 0
                ' of XMI/XMJ is filled, which matches the graph index 0 passed in the call.
                For i = 0 To Me.MI.GetUpperBound(0)
                    XMI(i, 0) = -Me.MI(i, MyN)
                    XMJ(i, 0) = -Me.MJ(i, MyN)
                Next
                Draw_NewDoublePointGraph(g, 0, XMI, XMJ, Me.EL, S, MyG, DrawResultsSettings(8), SCLDraw, Me.X, Xo, Yo, Show_MinMax, strMeasureM, DrawResultsSettings(8).CustomType, DrawResultsSettings(8).MyFillBrush, False, MyGS, LL, MyFont)

                '	draw capacity


                yB = CInt(Yo + (MyG.Ymax - Me.Top) * ScaleY)
                xA = CInt(Xo + (Me.X - MyG.Xmin) * ScaleX)
                yC = CInt(Yo + (MyG.Ymax - Me.L) * ScaleY)


                span = CInt(W * ScaleX)
                Hei = CInt(Me.L * ScaleY)
                span = Math.Max(5, span)

                ' When capacity display is off, the GoTo jumps to cleanup, skipping both the
                ' capacity lines and the min/max labels.
                If Show_CapacityM = False Then GoTo 1998
                'search maxima and minima for legend
                If Show_MinMax Then
                    ' For the legend, Max becomes the smallest right capacity MultR and Min the
                    ' smallest left capacity MultL. The 1e9 start value means any real capacity
                    ' below it replaces it, and this scan overwrites the moment extremes found
                    ' above.
                    Max = 1000000000
                    Min = 1000000000
                    iMax = 0
                    iMin = 0
                    For Ind = 0 To UBound(Me.MI, 1)
                        If Me.MultR(Ind, MyN) < Max Then
                            Max = Me.MultR(Ind, MyN)
                            iMax = Ind
                        End If
                        'for capacity envelope el values are INTERPOLATED
                        If Me.MultL(Ind, MyN) < Min Then
                            Min = Me.MultL(Ind, MyN)
                            iMin = Ind
                        End If
                    Next
                End If

                PEN1.Color = Color.Red
                xA = CInt(Xo + (Me.X - MyG.Xmin) * ScaleX)
                ' With CustomLocateZeroX set, the axis is pinned to MyGS.CustomLocation.X instead
                ' of the wall's plotted X.
                If MyGS.CustomLocateZeroX Then xA = MyGS.CustomLocation.X
                x = xA
                yB = CInt(Yo + (MyG.Ymax - Me.Top) * ScaleY)
                xB = CInt(xA - Me.MultL(0, MyN) / S * SCLDraw)
                x0 = CInt(xA + Me.MultR(0, MyN) / S * SCLDraw)
                Try
                    For Ind = 0 To UBound(Me.MI, 1)
                        yC = CInt(Yo + (MyG.Ymax - Me.EL(Ind)) * ScaleY)
                        xA = CInt(x - Me.MultL(Ind, MyN) / S * SCLDraw)
                        xC = CInt(x + Me.MultR(Ind, MyN) / S * SCLDraw)
                        g.DrawLine(PEN1, xB, yB, xA, yC)
                        g.DrawLine(PEN1, x0, yB, xC, yC)
                        yB = yC
                        xB = xA
                        x0 = xC
                    Next
                Catch ex As Exception

                End Try

                If Show_MinMax Then
                    'draw MInima and Maxima"


                    x = CInt(Xo + (Me.X - MyG.Xmin) * ScaleX)
                    If MyGS.CustomLocateZeroX Then x = MyGS.CustomLocation.X


                    strMeasureM = GeneralInfo.UnitM & "/" & GeneralInfo.UnitL

                    SBlack.Color = Color.Red
                    ' Labels appear only for capacity minima above zero. The right label starts 10
                    ' px past the right line, and a node-0 label is lifted 5 px so it clears the
                    ' wall top.
                    If Max > 0 Then
                        yC = CInt(Yo + (MyG.Ymax - Me.EL(iMax)) * ScaleY)
                        If iMax = 0 Then yC = CInt(yC + -5)
                        xA = CInt(x - (-Max / S) * SCLDraw)
                        g.DrawString(CStr(Math.Round(Max / S, 1)) + " " & strMeasureM, MyFont, SBlack, xA + 10, yC - 7)

                    End If
                    If Min > 0 Then
                        yC = CInt(Yo + (MyG.Ymax - Me.EL(iMin)) * ScaleY)
                        If iMin = 0 Then yC = CInt(yC + -5)
                        strLabel = CStr(Math.Round(Min / S, 1)) + " " & strMeasureM
                        ' The left label is measured, wrapped at 100 px, so that its right edge
                        ' ends 5 px left of the left capacity line.
                        SizeLabel = g.MeasureString(strLabel, MyFont, 100).ToSize
                        Wdistance = SizeLabel.Width
                        xA = CInt(x - (Min / S) * SCLDraw - Wdistance - 5.0#)
                        g.DrawString(strLabel, MyFont, SBlack, xA, yC - 7)
                    End If
                End If
            End If


1998:
            ' Reached both by normal flow and by the GoTo, so the drawing objects are released on
            ' every path that does not throw.
            PEN1.Dispose()
            SBlack.Dispose()
            SRed.Dispose()
            SBlue.Dispose()
        End Sub

        ''' <summary>
        ''' Draws MyWW's moment envelope as two closed regions, one from MenvN and one from MenvP.
        ''' It also draws labels for the extremes MmaxN and MmaxP at nodes iMaxN and iMaxP. Any
        ''' exception stops the drawing quietly, and the objects are still disposed afterwards.
        ''' </summary>
        Function Draw_MomentEnvelope(ByRef g As Graphics, ByVal MyN As Integer, ByRef MyWW As WallElement,
                                ByVal MyG As GraphSetting,
                                ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double,
                                ByVal doFILL As Boolean, ByRef MyGS As GraphSetting,
                                ByRef MyFont As Font, ByRef WSEC() As Wall)

            'uses current OUTPUT UNIT

            Dim Ind As Integer
            Dim PEN1 As New Pen(Color.DarkGreen)
            Dim PEN3 As New Pen(Color.Black)
            Dim SBLutespP As New SolidBrush(Color.LightGreen)
            ' This fill brush is light green with alpha 120, so overlapping N and P regions stay
            ' visible through each other.
            Dim SBLutespN As New SolidBrush(Color.FromArgb(120, 120, 255, 120))
            Dim SRed As New SolidBrush(Color.Black)
            PEN1.Width = 2
            Dim xA, yA, xB, yB As Integer
            Dim x, x0, y0, yC As Integer
            Dim span As Integer
            Dim SizeLabel As SizeF
            Dim stressf, minstress As Integer

            Dim ScaleX As Double = MyG.ScaleX
            Dim ScaleY As Double = MyG.ScaleY
            Dim W, S As Double
            Dim strLabel As String

            Dim Hei As Integer


            Dim PathN, PathP As New Drawing2D.GraphicsPath

            Try
                ' iC is the upper node index of MI; MenvN, MenvP and EL are read at indices 0 to
                ' iC.
                Dim iC As Integer = MyWW.MI.GetUpperBound(0)
                S = WSEC(MyWW.WallProperty(MyN)).S
                W = WSEC(MyWW.WallProperty(MyN)).W
                yB = CInt(Yo + (MyG.Ymax - MyWW.Top) * ScaleY)
                If MyGS.CustomLocateZeroX = False Then
                    xA = CInt(Xo + (MyWW.X - MyG.Xmin) * ScaleX)

                Else
                    xA = MyGS.CustomLocation.X
                End If
                yC = CInt(Yo + (MyG.Ymax - MyWW.L) * ScaleY)
                span = CInt(W * ScaleX)
                Hei = CInt(MyWW.L * ScaleY)
                span = Math.Max(5, span)

                xB = xA
                ' x0 holds a pixel y here. The path begins on the axis at the wall top, and each
                ' step joins the previous point to the envelope point at EL(Ind).
                x0 = yB


                For Ind = 0 To iC
                    y0 = CInt(Yo + (MyG.Ymax - MyWW.EL(Ind)) * ScaleY)
                    ' The offset is xA − Menv/S × SCLDraw, so a positive envelope value lies left
                    ' of the axis. For example, 50 with S = 1 and SCLDraw = 2 sits 100 px left.
                    x = CInt(xA - MyWW.MenvN(Ind) / S * SCLDraw)
                    PathN.AddLine(xB, x0, x, y0)
                    xB = x
                    x0 = y0

                Next
                ' Returning to the axis at the last elevation and closing the figure bounds the
                ' region by the curve and the axis, giving FillPath a closed area.
                PathN.AddLine(xB, x0, xA, x0)


                PathN.CloseFigure()

                yB = CInt(Yo + (MyG.Ymax - MyWW.Top) * ScaleY)
                yC = CInt(Yo + (MyG.Ymax - MyWW.L) * ScaleY)
                span = CInt(W * ScaleX)
                Hei = CInt(MyWW.L * ScaleY)
                span = Math.Max(5, span)

                xB = xA
                ' The positive path restarts from the same axis point at the wall top as the
                ' negative one.
                x0 = yB


                For Ind = 0 To iC
                    y0 = CInt(Yo + (MyG.Ymax - MyWW.EL(Ind)) * ScaleY)
                    x = CInt(xA - MyWW.MenvP(Ind) / S * SCLDraw)
                    PathP.AddLine(xB, x0, x, y0)
                    xB = x
                    x0 = y0

                Next
                PathP.AddLine(xB, x0, xA, x0)


                PathP.CloseFigure()


                ' doFILL selects translucent fills for both regions; otherwise both are outlined
                ' with the 2 px dark-green pen.
                If doFILL Then

                    g.FillPath(SBLutespN, PathN)
                    g.FillPath(SBLutespN, PathP)
                Else
                    g.DrawPath(PEN1, PathN)
                    g.DrawPath(PEN1, PathP)
                End If
                ' Extreme values are divided by S and rounded to 2 decimals. The N label is
                ' right-aligned by subtracting its measured width, while the P label sits 5 px
                ' right of its point.
                strLabel = CStr(Math.Round(MyWW.MmaxN / S, 2))
                strLabel = strLabel & GeneralInfo.UnitM & "/" & GeneralInfo.UnitL
                Try
                    SizeLabel = g.MeasureString(strLabel, MyFont)
                Catch ex As Exception
                    ' If measuring fails, the error text is shown in a message box and SizeLabel
                    ' keeps its default zero width.
                    MsgBox(ex.ToString)
                End Try
                yC = CInt(Yo + (MyG.Ymax - MyWW.EL(MyWW.iMaxN)) * ScaleY)
                xB = CInt(xA + (MyWW.MmaxN / S) * SCLDraw - SizeLabel.Width)
                g.DrawString(strLabel, MyFont, SRed, xB, yC)
                strLabel = CStr(Math.Round(MyWW.MmaxP / S, 2))
                strLabel = strLabel & GeneralInfo.UnitM & "/" & GeneralInfo.UnitL
                yC = CInt(Yo + (MyG.Ymax - MyWW.EL(MyWW.iMaxP)) * ScaleY)
                xB = CInt(xA + (MyWW.MmaxP / S) * SCLDraw + 5.0#)
                g.DrawString(strLabel, MyFont, SRed, xB, yC)


            Catch ex As Exception

            End Try
            PathN.Dispose()
            PathP.Dispose()
            PEN1.Dispose()
            PEN3.Dispose()
            SBLutespP.Dispose()
            SBLutespN.Dispose()
            SRed.Dispose()


        End Function

        ''' <summary>
        ''' Draws the global envelopes, MenvPglobal then MenvNglobal, as two single-point graphs
        ''' with moment settings 8 and line mode forced off.
        ''' </summary>
        Function Draw_MomentEnvelopeGlobal(ByRef g As Graphics, ByVal MyN As Integer, ByRef MyWW As WallElement,
                                ByVal MyG As GraphSetting,
                               ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double,
                               ByVal doFILL As Boolean, ByRef MyGS As GraphSetting, ByRef MyFont As Font, ByRef WSEC() As Wall)

            'uses current OUTPUT UNIT
            Dim WF As Integer
            Dim ind As Integer
            Dim DelPlot As Boolean

            WF = 1
            Try
                Dim S As Double = WSEC(MyWW.WallProperty(MyN)).S
                ' DrawResultsSettings(8) is shared state, so UseLine is saved in DelPlot and
                ' restored after the Try block even when drawing throws.
                DelPlot = DrawResultsSettings(8).UseLine
                DrawResultsSettings(8).UseLine = False
                Dim strMeasureM As String = GeneralInfo.UnitM & "/" & GeneralInfo.UnitL
                Dim XEx(MyWW.MenvPglobal.GetUpperBound(0), 0) As Double
                ' Values are negated as in Draw_Moment. The same XEx buffer is refilled with the
                ' negative envelope after the first graph is drawn.
                For i = 0 To MyWW.MI.GetUpperBound(0)
                    XEx(i, 0) = -MyWW.MenvPglobal(i)
                Next
                Draw_NewSinglePointGraph(g, 0, XEx, MyWW.EL, S, MyG, DrawResultsSettings(8), SCLDraw, MyWW.X, Xo, Yo, True, strMeasureM, 1, DrawResultsSettings(8).MyFillBrush, False, MyGS, WF, MyFont)


                For i = 0 To MyWW.MenvNglobal.GetUpperBound(0)
                    XEx(i, 0) = -MyWW.MenvNglobal(i)
                Next

                Draw_NewSinglePointGraph(g, 0, XEx, MyWW.EL, S, MyG, DrawResultsSettings(8), SCLDraw, MyWW.X, Xo, Yo, True, strMeasureM, 1, DrawResultsSettings(8).MyFillBrush, False, MyGS, WF, MyFont)




            Catch ex As Exception
            End Try
            DrawResultsSettings(8).UseLine = DelPlot
        End Function

        ''' <summary>
        ''' Draws the shear diagram for column MyN from VI and VJ with settings 9, then optionally
        ''' the shear capacity lines VultL/VultR and their minimum labels, all scaled per unit
        ''' length.
        ''' </summary>
        Sub Draw_Shear(ByRef g As Graphics, ByVal MyN As Integer, ByVal MyG As GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyGS As GraphSetting, ByRef MyFont As Font, ByRef MyST As Stage)
            Dim Ind, Ind1, I0 As Integer
            Dim PEN1 As New Pen(Color.DarkBlue)
            Dim SBlack As New SolidBrush(Color.Black)
            Dim SRed As New SolidBrush(Color.Black)

            PEN1.Width = 2
            Dim xC, yC As Integer
            Dim xA, yA, xB, yB As Integer
            Dim x1 As Integer
            Dim span As Integer
            Dim Max, Min As Double
            Dim iMax, iMin As Integer
            Dim stressf, minstress As Integer

            Dim ScaleX As Double = MyG.ScaleX
            Dim ScaleY As Double = MyG.ScaleY
            Dim sect As Single
            Dim W As Double
            Dim strMeasure As String

            Const WF As Integer = 1
            Dim MZ As Boolean = False
            Dim UnitV As String
            Dim iC As Integer
            ' W holds the section's S value here and is the divisor for every shear value below.
            W = WallSections(Me.WallProperty(MyN)).S

            iC = VI.GetUpperBound(0)

            UnitV = GeneralInfo.UnitF & "/" & GeneralInfo.UnitL
            If MyST.UseSprings Then
                MZ = True
            End If
            ' Unlike the moments, shear values are passed without negation, and MyN is passed as
            ' the graph column.
            Draw_NewDoublePointGraph(g, MyN, VI, VJ, Me.EL, W, MyG, DrawResultsSettings(9), SCLDraw, Me.X, Xo, Yo, Show_MinMax, UnitV, DrawResultsSettings(9).CustomType, DrawResultsSettings(9).MyFillBrush, False, MyGS, WF, MyFont)

            If Show_CapacityV = False Then
            Else
                'capacity is interpolated when not equal from node to node
                'draw capacity
                If Show_MinMax Then
                    ' Same scan as for moment capacity: Max tracks the smallest VultR and Min the
                    ' smallest VultL, both starting from 1e9.
                    Max = 1000000000
                    Min = 1000000000
                    iMax = 0
                    iMin = 0
                    For Ind = 0 To iC
                        If Me.VultR(Ind, MyN) < Max Then
                            Max = Me.VultR(Ind, MyN)
                            iMax = Ind
                        End If
                        'for capacity envelope el values are INTERPOLATED
                        If Me.VultL(Ind, MyN) < Min Then
                            Min = Me.VultL(Ind, MyN)
                            iMin = Ind
                        End If
                    Next
                End If
                PEN1.Color = Color.DarkRed

                xC = CInt(Xo + (Me.X - MyG.Xmin) * ScaleX + 0.0#)

                If MyGS.CustomLocateZeroX Then xC = MyGS.CustomLocation.X
                xA = xC
                yB = CInt(Yo + (MyG.Ymax - Me.Top) * ScaleY)
                ' yC carries the previous right-hand x position, mirroring xB on the left. Each
                ' node adds a left segment to xA − VultL/W × SCLDraw and a right one to xA +
                ' VultR/W × SCLDraw.
                xB = CInt(xC - Me.VultL(0, MyN) / W * SCLDraw)
                yC = CInt(xC + Me.VultR(0, MyN) / W * SCLDraw)
                Try
                    For Ind = 0 To iC

                        yA = CInt(Yo + (MyG.Ymax - Me.EL(Ind)) * ScaleY)
                        xC = CInt(xA - Me.VultL(Ind, MyN) / W * SCLDraw)
                        x1 = CInt(xA + Me.VultR(Ind, MyN) / W * SCLDraw)
                        g.DrawLine(PEN1, xB, yB, xC, yA)
                        g.DrawLine(PEN1, yC, yB, x1, yA)
                        yB = yA
                        xB = xC
                        yC = x1
                    Next
                Catch ex As Exception

                End Try

                If Show_MinMax Then
                    'draw MInima and Maxima"
                    xB = CInt(Xo + (Me.X - MyG.Xmin) * ScaleX)
                    If MyGS.CustomLocateZeroX Then xB = MyGS.CustomLocation.X
                    strMeasure = GeneralInfo.UnitF & "/" & GeneralInfo.UnitL
                    SRed.Color = Color.Red
                    ' Node-0 labels move 7 px down. The right label starts 5 px past the right
                    ' line, and the left label is measured so it ends 5 px before the left line.
                    If Max > 0 Then
                        yA = CInt(Yo + (MyG.Ymax - Me.EL(iMax)) * ScaleY)
                        If iMax = 0 Then yA = CInt(yA + 7 * 1)
                        xC = CInt(xB - (-Max / W) * SCLDraw)
                        g.DrawString(CStr(Math.Round(Max / W, 1)) + " " & strMeasure, MyFont, SRed, xC + 5, yA - 7)
                    End If
                    If Min > 0 Then
                        yA = CInt(Yo + (MyG.Ymax - Me.EL(iMin)) * ScaleY)
                        If iMin = 0 Then yA = CInt(yA + 7 * 1)
                        Dim str1 As String = CStr(Math.Round(Min / W, 1)) + " " & strMeasure
                        Dim SizeLabel1 As Size = g.MeasureString(str1, MyFont, 100).ToSize
                        sect = SizeLabel1.Width
                        xC = CInt(xB - (Min / W) * SCLDraw - sect - 5)
                        g.DrawString(str1, MyFont, SRed, xC, yA - 7)
                    End If
                End If

            End If

        End Sub

        ''' <summary>
        ''' Draws MyWW's positive and negative shear envelopes as stepped single-point graphs,
        ''' passing the capacity arrays VultL/VultR along. XStage is True when the stage uses
        ''' springs.
        ''' </summary>
        Sub Draw_ShearEnvelope(ByRef g As Graphics,
                               ByRef MyWW As WallElement,
                               ByVal MyG As GraphSetting,
                              ByVal SCLDraw As Double,
                              ByVal Xo As Double,
                              ByVal Yo As Double,
                              ByRef MyGS As GraphSetting,
                              ByRef MyFont As Font,
                              ByRef ShowMaxMinB As Boolean, ByRef MyST As Stage, ByRef WSEC() As Wall, ByRef MyN As Integer)
            Dim WF As Integer
            Dim MZ As Boolean
            WF = 1
            ' OUTPUT UNIT

            Dim Ind, IndB, ic As Integer
            Dim PEN2 As New Pen(Color.DarkBlue)
            PEN2.Width = 2
            Dim SBlack As New SolidBrush(Color.Black)
            Dim SRed As New SolidBrush(Color.Black)
            Dim S As Double
            Dim DelPlot As Boolean


            Dim ScaleX As Double = MyG.ScaleX
            Dim ScaleY As Double = MyG.ScaleY
            Dim UnitV As String

            Try
                S = WSEC(MyWW.WallProperty(MyN)).S
                ' Same save-and-restore of the shared UseLine flag as in
                ' Draw_MomentEnvelopeGlobal, here for settings 9.
                DelPlot = DrawResultsSettings(9).UseLine
                DrawResultsSettings(9).UseLine = False
                ' Each node yields two points, so ic = 2 × bound + 1. With nodes 0 to 2, ic = 5
                ' and Ex/E hold indices 0 to 5.
                ic = (MyWW.VI.GetUpperBound(0) * 2) + 1
                Dim Ex(ic, 0) As Double
                Dim E(ic) As Double

                UnitV = GeneralInfo.UnitF & "/" & GeneralInfo.UnitL
                For Ind = 0 To MyWW.VJenvP.GetUpperBound(0)
                    ' The I-end and J-end values share one elevation, which draws a horizontal
                    ' jump wherever they differ. For example, VIenvP = 10 and VJenvP = 14 at EL =
                    ' 3 give the points (10, 3) and (14, 3).
                    IndB = Ind * 2
                    Ex(IndB, 0) = MyWW.VIenvP(Ind)
                    Ex(IndB + 1, 0) = MyWW.VJenvP(Ind)
                    E(IndB) = MyWW.EL(Ind)
                    E(IndB + 1) = MyWW.EL(Ind)
                Next


                Dim XStage As Boolean = False
                If MyST.UseSprings Then
                    XStage = True
                End If
                Draw_NewSinglePointGraph(g, 0, Ex, E, S, MyG, DrawResultsSettings(9), SCLDraw, MyWW.X, Xo, Yo, ShowMaxMinB, UnitV, 1, DrawResultsSettings(9).MyFillBrush, False, MyGS, WF, MyWW.VultL, MyWW.VultR, MyFont, XStage)
                'original shear
                For Ind = 0 To MyWW.VJenvP.GetUpperBound(0)
                    IndB = Ind * 2
                    Ex(IndB, 0) = MyWW.VIenvN(Ind)
                    Ex(IndB + 1, 0) = MyWW.VJenvN(Ind)

                Next

                Draw_NewSinglePointGraph(g, 0, Ex, E, S, MyG, DrawResultsSettings(9), SCLDraw, MyWW.X, Xo, Yo, ShowMaxMinB, UnitV, 1, DrawResultsSettings(9).MyFillBrush, False, MyGS, WF, MyWW.VultL, MyWW.VultR, MyFont, XStage)
                'mirror shear


            Catch ex As Exception

            End Try
            ' Restores the saved UseLine flag outside the Try block, so the shared setting returns
            ' to its earlier value after a failed drawing as well.
            DrawResultsSettings(9).UseLine = DelPlot


        End Sub


#End Region

    End Class

End Module
