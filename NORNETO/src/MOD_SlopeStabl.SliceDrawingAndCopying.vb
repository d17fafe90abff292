' Draws a sliding surface's slices with their forces or base stresses, outlines the slip surface
' and the soil-nail mass line, colours a set of surface lines by a value, and copies results
' between SlidingSurface instances and into a design section. Drawing maps world coordinates to
' pixels as Xo + (x - Xmin)*ScaleX and Yo + (Ymax - z)*ScaleY, so screen Y grows downward as
' elevation drops. Copy and CopySlices resize the target's arrays to the source's size. The two
' CopySoil... methods write one surface's per-reinforcement results into column MyN of each
' reinforcement in a DesignSection.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Partial Module MOD_SlopeStabl

    Partial Public Class SlidingSurface

        ''' <summary>
        ''' Copy transfers these moment, angle, option and factor fields together with the rest of
        ''' the surface results.
        ''' </summary>
        Public MexternalVerticalEndsDR As Double
        ''' <summary>
        ''' Kept parallel to NailForces: Copy sizes it with NailForces' upper bound and copies it
        ''' index by index.
        ''' </summary>
        Public NailForcesMOB() As Double
        Public OptionIncludeMomentsOnLoads As Boolean
        Public OptionCalculateExternalMoments As Boolean
        Public Act_Angle As Double
        Public Pas_Angle As Double
        Public SoilNailMobFactor As Double

        'Le superficie di softwares Geotechnical FEM & Slope   Stability   ANALYSIS  rispondono ai criteri dello STRESS STATE PLASTICITY
        'teoria di PLASTICITA' nella quale ritroviamo critero di resistenza del MOHR COULOMB classico!!

        Sub Draw_SlipSlices(ByRef g As Graphics, ByRef S As SlidingSurface, ByRef MyG As GraphSetting, _
                           ByVal Xo As Double, ByVal Yo As Double, ByRef DrawArrowsB As Boolean, ByRef ShowNormalB As Boolean, _
                           ByRef ShowWaterB As Boolean, ByRef ShowShearB As Boolean, ByRef ShowOnlySelectedB As Boolean, _
                           ByRef ShowValB As Boolean)



            Dim i, nSli As Integer


            Dim myPen As New Pen(Color.Black), myPen2 As New Pen(Color.Black)

            Dim Xs1 As Integer, Xs2 As Integer, Zs1 As Integer, Zs2 As Integer, Zsmed As Integer
            Dim DrawPoint1 As Integer, DrawPoint2 As Integer, TeX2 As Integer, TeY2 As Integer
            Dim TeX1 As Integer, TeY1 As Integer, TeXb As Integer, TeYb As Integer

            Dim TeX3 As Integer, TeY3 As Integer



            myPen.Width = 2
            ' nSli is the last index, not the count, so every loop below runs 0 To nSli inclusive.
            nSli = S.Slices.GetUpperBound(0)

            Dim myFont As New Font("Arial", 7, FontStyle.Regular)
            Dim myBrush As New SolidBrush(Color.Black), myBrush2 As New SolidBrush(Color.Black)

            Dim ScaleX As Double = MyG.ScaleX, ScaleY As Double = MyG.ScaleY

            ' MyW becomes the pixels-per-force factor used for every leader length; it is
            ' recomputed below from the slices so the largest arrows fit.
            Dim MyW As Double = 0.25, MyH As Double
            Dim MyLen As Integer, MyStr As String
            Dim Sx As Integer, Sy As Integer
            Dim myAngle As Double, myAngle2 As Double, MyVal As Double
            Dim nval As Double
            Dim nSlice As Integer
            Dim MyAlfa As Single, MyR As Single

            Dim ShowStarterWaterVal As Boolean, ShowENDWaterVal As Boolean
            Dim SizeVal As SizeF

            ' The shear arrow direction for all slices follows the side flag of slice 0 only.
            Dim DrawSide As Integer = S.Slices(0).DR_Side

            ' Start the force-to-length factor at 100 and shrink it so a shear arrow is at most
            ' 0.75 of its slice's base length L and a vertical arrow at most half the right-side
            ' height ZT2 - Zs2. Example: L = 4 and tB = 20 give 0.15; height 6 and Wn = 60 give
            ' 0.05, so 0.05 wins.
            Dim MylThumnail As Double = 100
            If DrawArrowsB = True Then 'Draw Slices with arrows
                For nSlice = 0 To nSli

                    If S.Slices(nSlice).tB <> 0 Then
                        MylThumnail = Math.Min(MylThumnail, Math.Abs(0.75 * S.Slices(nSlice).L / S.Slices(nSlice).tB))
                    End If
                    If S.Slices(nSlice).Wn > 0 Then
                        ' Rounding to 3 decimals skips slices whose right side has no height,
                        ' which would otherwise drive the factor to zero.
                        If Math.Round(S.Slices(nSlice).ZT2, 3) <> Math.Round(S.Slices(nSlice).Zs2, 3) Then
                            MylThumnail = Math.Min(MylThumnail, Math.Abs(0.5 * (S.Slices(nSlice).ZT2 - S.Slices(nSlice).Zs2) / S.Slices(nSlice).Wn))
                        End If
                    End If
                Next
                MyW = MylThumnail * ScaleY
            Else
                ' Stress mode applies the same limits to the base shear tBase2 and base normal
                ' Nsigma1 instead of the slice forces.
                For nSlice = 0 To nSli
                    If S.Slices(nSlice).tBase2 <> 0 Then
                        MylThumnail = Math.Min(MylThumnail, Math.Abs(0.75 * S.Slices(nSlice).L / S.Slices(nSlice).tBase2))
                    End If
                    If S.Slices(nSlice).Nsigma1 > 0 Then
                        If Math.Round(S.Slices(nSlice).ZT2, 3) <> Math.Round(S.Slices(nSlice).Zs2, 3) Then
                            MylThumnail = Math.Min(MylThumnail, Math.Abs(0.5 * (S.Slices(nSlice).ZT2 - S.Slices(nSlice).Zs2) / S.Slices(nSlice).Nsigma1))
                        End If
                    End If
                Next
                ' The floor of 0.01 keeps base stress arrows from collapsing to zero length; arrow
                ' mode has no such floor. The result is scaled by ScaleY into pixels per unit.
                If MylThumnail < 0.01 Then MylThumnail = 0.01
                MyW = MylThumnail * ScaleY
            End If

            If DrawArrowsB = True Then 'Draw Slices with arrows
                For nSlice = 0 To nSli

                    ' With ShowOnlySelectedB, only slices whose DetectPath is selected are drawn.
                    If ShowOnlySelectedB = True Then
                        If S.Slices(nSlice).DetectPath.IsSelected = False Then Continue For
                    End If


                    ' DrawPoint2 and DrawPoint1 are the screen rows of the top and base of the
                    ' slice's left side, TeY2 and TeY1 the same for the right side, and Zsmed the
                    ' row of the base midpoint.
                    DrawPoint2 = Yo + (MyG.Ymax - S.Slices(nSlice).ZT1) * ScaleY
                    DrawPoint1 = Yo + (MyG.Ymax - S.Slices(nSlice).Zs1) * ScaleY

                    TeY2 = Yo + (MyG.Ymax - S.Slices(nSlice).ZT2) * ScaleY
                    TeY1 = Yo + (MyG.Ymax - S.Slices(nSlice).Zs2) * ScaleY

                    Zsmed = Yo + (MyG.Ymax - (0.5 * (S.Slices(nSlice).Zs1 + S.Slices(nSlice).Zs2))) * ScaleY

                    'Qui disegnamo le SLICES
                    Xs1 = Xo + (S.Slices(nSlice).Xs1 - MyG.Xmin) * ScaleX
                    Xs2 = Xo + (S.Slices(nSlice).Xs2 - MyG.Xmin) * ScaleX


                    'disegna SLICE:
                    g.DrawLine(myPen, Xs1, DrawPoint1, Xs1, DrawPoint2)

                    TeYb = (DrawPoint1 + DrawPoint2) / 2
                    TeXb = 0.5 * (Xs1 + Xs2)
                    ' Zs1 is reused as the screen row of the mean of the four corner elevations,
                    ' where the weight arrow starts.
                    Zs1 = Yo + (MyG.Ymax - 0.25 * (S.Slices(nSlice).ZT1 + S.Slices(nSlice).Zs1 + S.Slices(nSlice).Zs2 + S.Slices(nSlice).ZT2)) * ScaleY     'QUOTA ZS1 DEL terreno

                    ' Each arrow sits in its own Try, so an overflow in CInt or a failed draw
                    ' drops only that arrow. The weight leader points at PI/2 (screen down) with
                    ' length MyW*Wn.
                    Try
                        MyLen = CInt(MyW * S.Slices(nSlice).Wn)
                        MyStr = Math.Round(S.Slices(nSlice).Wn, 1)
                        DrawLeader(g, TeXb, Zs1, MyLen, Math.PI / 2, 5, 0, MyStr, System.Drawing.Pens.Red, MyFontSmall)
                    Catch ex As Exception
                    End Try
                    If ShowNormalB = True Then
                        Try
                            MyLen = CInt(MyW * S.Slices(nSlice).N)
                            MyStr = Math.Round(S.Slices(nSlice).N, 1)
                            ' The normal is drawn perpendicular to the base angle an, starting
                            ' from the base midpoint.
                            myAngle = S.Slices(nSlice).an - Math.PI / 2
                            DrawLeader(g, TeXb, Zsmed, MyLen, myAngle, 5, 0, MyStr, System.Drawing.Pens.Red, MyFontSmall)
                            Sx = MyLen
                        Catch ex As Exception
                        End Try
                    End If

                    If ShowWaterB = True Then
                        Try
                            ' MyLen is an Integer, so a pore force UbF small enough to round to
                            ' zero pixels draws nothing.
                            MyLen = MyW * S.Slices(nSlice).UbF
                            If MyLen <> 0 Then
                                MyStr = Math.Round(S.Slices(nSlice).UbF, 1)
                                ' This must stay after the normal block. It reuses Sx set there,
                                ' so the water leader takes the normal's direction and is offset
                                ' by the normal's length.
                                myAngle = S.Slices(nSlice).an - Math.PI / 2
                                ' The 2 pixel shift keeps the blue water leader beside the red
                                ' normal.
                                DrawLeader(g, TeXb + 2, Zsmed, MyLen, myAngle, 5, Sx, MyStr, System.Drawing.Pens.Blue, MyFontSmall)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    If ShowShearB = True Then
                        Try
                            MyLen = MyW * S.Slices(nSlice).tB
                            If MyLen <> 0 Then
                                myAngle = S.Slices(nSlice).an
                                ' A DrawSide of -1 turns the shear arrow by PI, so it points the
                                ' other way along the base.
                                If DrawSide = -1 Then myAngle = myAngle + Math.PI
                                MyStr = Math.Round(S.Slices(nSlice).tB, 1)
                                ' The start is offset by half the arrow length along its
                                ' direction, plus 5 pixels down. Example: MyLen 40 at angle 0
                                ' gives nval 20 and MyVal 5.
                                nval = MyLen * 0.5 * Math.Cos(myAngle)
                                MyVal = MyLen * 0.5 * Math.Sin(myAngle) + 5
                                DrawLeader(g, TeXb + nval, Zsmed + MyVal, MyLen, myAngle, 5, 0, MyStr, System.Drawing.Pens.Black, MyFontSmall)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    ' Interslice forces depend on the module-level Show_SlopeInterslice switch,
                    ' not on a parameter. The left force is drawn at the slice's left side at
                    ' elevation ZeiL, at angle atan(TL/EiL), with length MyW times the resultant.
                    If Show_SlopeInterslice = True Then


                        If S.Slices(nSlice).EiL > 0 Or S.Slices(nSlice).TL <> 0 Then

                            TeY3 = Yo + (MyG.Ymax - S.Slices(nSlice).ZeiL) * ScaleY
                            ' Example: EiL 30 and TL 40 give a resultant of 50 and an angle of
                            ' about 0.93 rad. With EiL 0 and TL nonzero, the division gives an
                            ' infinity and Atan returns plus or minus PI/2.
                            myAngle = Math.Atan(S.Slices(nSlice).TL / S.Slices(nSlice).EiL)
                            myAngle2 = S.Slices(nSlice).EiL ^ 2 + S.Slices(nSlice).TL ^ 2
                            myAngle2 = Math.Sqrt(myAngle2)
                            ' A blank label leaves the leaders unlabelled unless only selected
                            ' slices are shown.
                            MyStr = " "

                            If ShowOnlySelectedB = True Then
                                MyStr = Math.Round(myAngle2, 1)
                            End If

                            MyLen = CInt(myAngle2 * MyW)
                            DrawLeader(g, Xs1, TeY3, MyLen, myAngle, 3, 0, MyStr, System.Drawing.Pens.Black, MyFontSmall)
                        End If

                        If S.Slices(nSlice).EiR > 0 Or S.Slices(nSlice).TR <> 0 Then

                            ' On the right side, Zs2 is reused as the screen row of ZeiR. Adding
                            ' PI points the arrow opposite to a left-side force with the same
                            ' components.
                            Zs2 = Yo + (MyG.Ymax - S.Slices(nSlice).ZeiR) * ScaleY
                            myAngle = Math.Atan(S.Slices(nSlice).TR / S.Slices(nSlice).EiR) + Math.PI

                            myAngle2 = S.Slices(nSlice).EiR ^ 2 + S.Slices(nSlice).TR ^ 2
                            myAngle2 = Math.Sqrt(myAngle2)

                            MyStr = " "
                            If ShowOnlySelectedB = True Then
                                MyStr = Math.Round(myAngle2, 1)
                            End If
                            MyLen = CInt(myAngle2 * MyW)
                            DrawLeader(g, Xs2, Zs2, MyLen, myAngle, 3, 0, MyStr, System.Drawing.Pens.Violet, MyFontSmall)
                        End If

                    End If
                Next


            Else 'drawing Stresses ON BASE
                ' Stress mode draws the slice sides the same way, then hands the base stresses to
                ' each slice's DrawBaseStresses.
                For nSlice = 0 To nSli

                    If ShowOnlySelectedB = True Then
                        If S.Slices(nSlice).DetectPath.IsSelected = False Then Continue For
                    End If

                    DrawPoint2 = Yo + (MyG.Ymax - S.Slices(nSlice).ZT1) * ScaleY
                    DrawPoint1 = Yo + (MyG.Ymax - S.Slices(nSlice).Zs1) * ScaleY

                    TeY2 = Yo + (MyG.Ymax - S.Slices(nSlice).ZT2) * ScaleY
                    TeY1 = Yo + (MyG.Ymax - S.Slices(nSlice).Zs2) * ScaleY

                    Zsmed = Yo + (MyG.Ymax - (0.5 * (S.Slices(nSlice).Zs1 + S.Slices(nSlice).Zs2))) * ScaleY

                    'Qui disegnamo le SLICES
                    Xs1 = Xo + (S.Slices(nSlice).Xs1 - MyG.Xmin) * ScaleX
                    Xs2 = Xo + (S.Slices(nSlice).Xs2 - MyG.Xmin) * ScaleX

                    'disegna SLICE:
                    g.DrawLine(myPen, Xs1, DrawPoint1, Xs1, DrawPoint2)
                    TeYb = (DrawPoint1 + DrawPoint2) / 2
                    If ShowOnlySelectedB = True Then
                        TeXb = 0.5 * (Xs1 + Xs2)
                        Zs1 = Yo + (MyG.Ymax - 0.25 * (S.Slices(nSlice).ZT1 + S.Slices(nSlice).Zs1 + S.Slices(nSlice).Zs2 + S.Slices(nSlice).ZT2)) * ScaleY     'QUOTA ZS1 DEL terreno

                        ' A selected slice gets a yellow disc sized to its measured number (the
                        ' larger of width and height plus 2 px), with the number centred in it at
                        ' the centroid height.
                        SizeVal = g.MeasureString(nSlice.ToString(), myFont, 15)
                        MyAlfa = Math.Max(SizeVal.Width, SizeVal.Height) + 2
                        MyR = MyAlfa / 2
                        g.FillEllipse(Brushes.Yellow, TeXb - MyR, Zs1 - MyR, MyAlfa, MyAlfa)
                        g.DrawEllipse(myPen2, TeXb - MyR, Zs1 - MyR, MyAlfa, MyAlfa)

                        'centro testo
                        g.DrawString(CStr(nSlice), myFont, myBrush2, CSng(TeXb - SizeVal.Width * 0.5), CSng(Zs1 - SizeVal.Height * 0.5))

                        ' Selected slices show water values at both ends of their base.
                        If ShowWaterB = True Then
                            ShowStarterWaterVal = True
                            ShowENDWaterVal = True
                        End If


                    Else
                        ' Otherwise water values are shown only at the start of the first slice
                        ' and the end of the last. With a single slice, nSlice equals both 0 and
                        ' nSli, so only the end value is shown. When ShowWaterB is False, both
                        ' flags keep their previous values.
                        If ShowWaterB = True Then
                            ShowStarterWaterVal = False
                            ShowENDWaterVal = False
                            If nSlice = 0 Then ShowStarterWaterVal = True
                            If nSlice = nSli Then
                                ShowStarterWaterVal = False
                                ShowENDWaterVal = True
                            End If
                        End If

                    End If

                    With S.Slices(nSlice)
                        ' MyW passes the same pixels-per-force factor computed above, so base
                        ' stresses share the scale of this drawing.
                        .DrawBaseStresses(g, Xo, Yo, MyG, ShowNormalB, ShowShearB, ShowWaterB, MyW, ShowValB, 25, MyFontSmall, myBrush2, ShowStarterWaterVal, ShowENDWaterVal)
                    End With


                Next

            End If

            ' The pens, font and brushes created here are disposed here; the shared Pens.* objects
            ' and MyFontSmall are not.
            myPen.Dispose()
            myPen2.Dispose()
            myFont.Dispose()
            myBrush.Dispose()
            myBrush2.Dispose()

        End Sub
        ''' <summary>
        ''' Draws the red slip outline only when MyG.ReverseY is True. The outline runs down the
        ''' left side of slice 0 from ZT1 to Zs1, along each slice's base end point (Xs2, Zs2), then
        ''' up the right side of the last slice to ZT2. The soil-nail mass line is drawn dashed
        ''' green in either case.
        ''' </summary>
        Sub Draw_SlipSurface(ByRef g As Graphics, ByRef s As SlidingSurface, ByRef MyG As GraphSetting, _
                           ByVal Xo As Double, ByVal Yo As Double)

            Dim i As Integer, nSli As Integer

            Dim myPen As New Pen(Color.Red)
            myPen.Width = 2
            nSli = s.Slices.GetUpperBound(0)

            Dim myFont As New Font("Arial", 8, FontStyle.Regular)
            Dim myBrush As New SolidBrush(Color.Black), myBrush2 As New SolidBrush(Color.Black)


            Dim ScaleX As Double = MyG.ScaleX, ScaleY As Double = MyG.ScaleY

            Dim Xs1 As Integer, Xs2 As Integer, Zs1 As Integer, Zs2 As Integer

            Dim DrawPoint1 As Integer, DrawPoint2 As Integer, TeX2 As Integer, TeY2 As Integer
            Dim TeX1 As Integer, TeY1 As Integer, TeXb As Integer, TeYb As Integer
            Dim Zsmed As Integer

            If MyG.ReverseY = True Then
                DrawPoint2 = Yo + (MyG.Ymax - s.Slices(0).ZT1) * ScaleY
                TeX2 = Xo + (s.Slices(0).Xs1 - MyG.Xmin) * ScaleX
                DrawPoint1 = Yo + (MyG.Ymax - s.Slices(0).Zs1) * ScaleY
                TeX1 = Xo + (s.Slices(0).Xs1 - MyG.Xmin) * ScaleX

                ' TeX1 and TeX2 are equal here, so this is the vertical left edge.
                g.DrawLine(myPen, TeX1, DrawPoint1, TeX2, DrawPoint2)

                For i = 0 To nSli

                    DrawPoint2 = Yo + (MyG.Ymax - s.Slices(i).Zs2) * ScaleY
                    TeX2 = Xo + (s.Slices(i).Xs2 - MyG.Xmin) * ScaleX

                    ' Each end point becomes the next start, so the base is drawn as one connected
                    ' polyline in slice order.
                    g.DrawLine(myPen, TeX1, DrawPoint1, TeX2, DrawPoint2)
                    TeX1 = TeX2
                    DrawPoint1 = DrawPoint2
                Next
                DrawPoint1 = Yo + (MyG.Ymax - s.Slices(nSli).ZT2) * ScaleY
                ' DrawPoint2 still holds the last base end, so this draws the right side up to
                ' ZT2.
                g.DrawLine(myPen, TeX1, DrawPoint1, TeX1, DrawPoint2)
            End If

            'disegnamo il SoilNailMassLine:
            Try
                ' Any failure, such as a missing SoilNailMassLine, is swallowed, and the outline
                ' drawn above stays in place.
                Using mmPen As New Pen(Color.Green)
                mmPen.DashStyle = Drawing2D.DashStyle.Dash

                s.SoilNailMassLine.Draw(g, Xo, Yo, MyG, mmPen)
                End Using

            Catch ex As Exception

            End Try

            myPen.Dispose()
            myFont.Dispose()
            myBrush.Dispose()
            myBrush2.Dispose()

        End Sub

        ''' <summary>
        ''' Colours each surface line with a positive Property1(0) on a scale between rounded bounds
        ''' of those values; lines with zero or negative values are skipped. Any runtime error jumps
        ''' to SkipDraw, which only disposes the pen.
        ''' </summary>
        Sub Draw_SlipSurfaceIntermediateLines(ByRef g As Graphics, ByRef S() As ModBorings.SurfaceLine, ByRef MyG As GraphSetting, _
                          ByVal Xo As Double, ByVal Yo As Double)

            Dim nToDraw As Integer
            Dim myPen2 As Pen
            Dim MaxL As Double
            Dim MinL As Double
            Dim MyL As Double

            Dim StepP As Double
            Dim Pcolor As Double
            On Error GoTo SkipDraw

            If S Is Nothing Then Exit Sub

            nToDraw = S.GetUpperBound(0)

            ' MinL starts at 100 and MaxL at 0, so values at or above 100 never lower MinL. With
            ' no positive values, MinL stays 100 and MaxL becomes 101.
            MinL = 100
            For nToDraw = 0 To S.GetUpperBound(0)
                If S(nToDraw).Property1(0) > 0 Then
                    MinL = Math.Min(S(nToDraw).Property1(0), MinL)
                    MaxL = Math.Max(S(nToDraw).Property1(0), MaxL)
                End If
            Next
            ' Both branches give a range of 1 when the bounds are reversed or all values are
            ' equal, which avoids a zero step.
            If MaxL < MinL Then
                MaxL = MinL + 1
            ElseIf MaxL = MinL Then
                MaxL = MinL + 1
            End If
            StepP = 0.1

            ' The step is 0.1, or a sixth of the range if that is smaller. The bounds are floored
            ' to the step and widened by one step on each side; then MinL is capped at 1 and MaxL
            ' raised to at least 1.5. Example: values 1.2 and 2.0 give a step of 0.1, MinL about
            ' 1.1 then 1, and MaxL about 2.1.
            StepP = Math.Min(StepP, (MaxL - MinL) / 6)
            MinL = Int(MinL / StepP) * StepP - (StepP)
            MaxL = Int(MaxL / StepP) * StepP + (StepP)

            MinL = Math.Min(MinL, 1)
            MaxL = Math.Max(MaxL, 1.5)

            If MaxL = MinL Then
                MaxL = MinL + 1
            End If

            myPen2 = New Pen(Color.Red, 1)
            myPen2.DashStyle = Drawing2D.DashStyle.Dash

            For nToDraw = 0 To S.GetUpperBound(0)
                If S(nToDraw).Property1(0) > 0 Then
                    ' Pcolor runs from 1 at MinL to 0 at MaxL, so the highest values take the
                    ' colour interpolatedColor gives near 0. With the example bounds, 1.2 maps to
                    ' about 0.82 and 2.0 to about 0.09.
                    Pcolor = 1 - ((S(nToDraw).Property1(0) - MinL) / (MaxL - MinL))
                    myPen2.Color = interpolatedColor(Pcolor)
                    S(nToDraw).Draw(g, Xo, Yo, MyG, myPen2)
                End If
            Next
SkipDraw:
            ' This point is reached on success or on error; myPen2 is Nothing if the error came
            ' before it was created.
            If myPen2 IsNot Nothing Then myPen2.Dispose()
            nToDraw = nToDraw

        End Sub

        ''' <summary>
        ''' Copies S1's scalar results and options into S2, then rebuilds S2's nail and
        ''' soil-reinforcement arrays at S1's size, element by element, so S2 gets freshly sized
        ''' arrays. When S1 has no nail or reinforcement arrays, GetUpperBound throws, nDims becomes
        ''' -1, and the matching S2 arrays are set to Nothing.
        ''' </summary>
        Sub Copy(ByRef S1 As SlidingSurface, ByRef S2 As SlidingSurface)

            S2.YlimMIN = S1.YlimMIN
            S2.YlimMax = S1.YlimMax

            S2.FSrot = S1.FSrot
            S2.FSrotExists = S1.FSrotExists
            S2.FSx = S1.FSx


            S2.Mexternal = S1.Mexternal
            S2.MexternalLOADS = S1.MexternalLOADS
            S2.MexternalEQK = S1.MexternalEQK
            S2.MexternalWalls = S1.MexternalWalls
            S2.FXresistWalls = S1.FXresistWalls
            S2.MexternalSupports = S1.MexternalSupports
            S2.MexternalVerticalEndsDR = S1.MexternalVerticalEndsDR
            S2.MexternalVerticalEndsRES = S1.MexternalVerticalEndsRES

            S2.SUM_DE = S1.SUM_DE

            S2.R = S1.R
            S2.Act_Angle = S1.Act_Angle
            S2.Pas_Angle = S1.Pas_Angle
            S2.BLK1 = S1.BLK1
            S2.BLK2 = S1.BLK2

            S2.Zcrack = S1.Zcrack
            S2.TypeDescribe = S1.TypeDescribe


            S2.OptionIncludeWaterOnSides = S1.OptionIncludeWaterOnSides
            S2.OptionIncludeMomentsOnLoads = S1.OptionIncludeMomentsOnLoads
            S2.OptionCalculateExternalMoments = S1.OptionCalculateExternalMoments

            S2.SoilNailMobFactor = S1.SoilNailMobFactor

            Dim i As Integer, nDims As Integer

            Try
                nDims = S1.NailForces.GetUpperBound(0)
            Catch ex As Exception
                nDims = -1
            End Try

            If nDims >= 0 Then
                ReDim S2.NailForcesMOB(nDims)
                ReDim S2.NailForces(nDims)
                ReDim S2.NailIint(nDims)
                ReDim S2.NailXint(nDims)
                ReDim S2.NailZint(nDims)
                ReDim S2.NailT(nDims)
                ' NailTC holds rows 0 to 4 for each nail, and they are copied row by row below.
                ReDim S2.NailTC(4, nDims)

                For i = 0 To nDims
                    S2.NailForces(i) = S1.NailForces(i)
                    ' S1's other nail arrays must reach index nDims; otherwise this loop throws
                    ' out of Copy.
                    S2.NailForcesMOB(i) = S1.NailForcesMOB(i)

                    S2.NailIint(i) = S1.NailIint(i)
                    S2.NailXint(i) = S1.NailXint(i)
                    S2.NailZint(i) = S1.NailZint(i)
                    S2.NailT(i) = S1.NailT(i)

                    S2.NailTC(0, i) = S1.NailTC(0, i)
                    S2.NailTC(1, i) = S1.NailTC(1, i)
                    S2.NailTC(2, i) = S1.NailTC(2, i)
                    S2.NailTC(3, i) = S1.NailTC(3, i)
                    S2.NailTC(4, i) = S1.NailTC(4, i)

                Next
            Else
                Try
                    S2.NailForcesMOB = Nothing
                    S2.NailForces = Nothing
                    S2.NailIint = Nothing
                    S2.NailXint = Nothing
                    S2.NailZint = Nothing
                    S2.NailT = Nothing
                    S2.NailTC = Nothing

                Catch ex As Exception

                End Try
            End If

            Try
                ' Soil reinforcement arrays follow the same pattern, sized by SoilRForces.
                nDims = S1.SoilRForces.GetUpperBound(0)
            Catch ex As Exception
                nDims = -1
            End Try

            If nDims >= 0 Then
                ReDim S2.SoilRForces(nDims)
                ReDim S2.SoilRIint(nDims)
                ReDim S2.SoilRXint(nDims)
                ReDim S2.SoilRZint(nDims)

                For i = 0 To nDims
                    S2.SoilRForces(i) = S1.SoilRForces(i)
                    S2.SoilRIint(i) = S1.SoilRIint(i)
                    S2.SoilRXint(i) = S1.SoilRXint(i)
                    S2.SoilRZint(i) = S1.SoilRZint(i)
                Next
            Else
                Try
                    S2.SoilRForces = Nothing
                    S2.SoilRIint = Nothing
                    S2.SoilRXint = Nothing
                    S2.SoilRZint = Nothing
                Catch ex As Exception

                End Try
            End If

            Try
                ' A missing source line clears S2's points, and an error here, for example when
                ' S2's line is also Nothing, is swallowed. Otherwise S2 gets a new SurfaceLine,
                ' which S1's line fills through Copy.
                If S1.SoilNailMassLine Is Nothing Then
                    S2.SoilNailMassLine.PT = Nothing
                Else
                    S2.SoilNailMassLine = New ModBorings.SurfaceLine
                    S1.SoilNailMassLine.Copy(S1.SoilNailMassLine, S2.SoilNailMassLine)
                End If

            Catch ex As Exception

            End Try


        End Sub

        ''' <summary>
        ''' Rebuilds S2.Slices at S1's size with new SlopeSlice objects, each filled by CopyTo. If
        ''' S1.Slices is Nothing, nDims stays -1 and S2.Slices is cleared. A failure after sizing
        ''' leaves S2 holding only the slices copied so far.
        ''' </summary>
        Sub CopySlices(ByRef S1 As SlidingSurface, ByRef S2 As SlidingSurface)

            Dim i As Integer, nDims As Integer = -1

            Try
                nDims = S1.Slices.GetUpperBound(0)
                ReDim S2.Slices(nDims)
                For i = 0 To nDims
                    S2.Slices(i) = New SlopeSlice(i)
                    S1.Slices(i).CopyTo(S2.Slices(i))
                Next
            Catch ex As Exception
                If nDims < 0 Then
                    Try
                        S2.Slices = Nothing
                    Catch
                    End Try
                End If
            End Try

        End Sub
        ''' <summary>
        ''' Writes this surface's reinforcement results into column MyN of each reinforcement in DS,
        ''' pairing them by the same index as S.SoilRForces. The loop is bounded by DS's count. Any
        ''' error, such as S holding fewer entries or no arrays, ends the copy silently, leaving the
        ''' earlier reinforcements already written.
        ''' </summary>
        Sub CopySoilReinfForceToSoilReinfs(ByRef MyN As Integer, ByRef S As SlidingSurface, ByRef DS As DesignSection)

            Try


                Dim i As Integer, nDims As Integer

                nDims = DS.SoilReinforcements.GetUpperBound(0)
                For i = 0 To nDims
                    DS.SoilReinforcements(i).Fx(MyN) = S.SoilRForces(i)
                    DS.SoilReinforcements(i).XintShear(MyN) = S.SoilRXint(i)
                    DS.SoilReinforcements(i).ZintShear(MyN) = S.SoilRZint(i)
                    DS.SoilReinforcements(i).IintShear(MyN) = S.SoilRIint(i)
                Next
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Does the same for soil nails, and also writes Tshear and the five Tc rows taken from
        ''' NailTC.
        ''' </summary>
        Sub CopySoilNailForceToSoilNails(ByRef MyN As Integer, ByRef S As SlidingSurface, ByRef DS As DesignSection)
            Try


                Dim i As Integer, nDims As Integer

                nDims = DS.SoilNails.GetUpperBound(0)
                For i = 0 To nDims
                    DS.SoilNails(i).Fx(MyN) = S.NailForces(i)
                    DS.SoilNails(i).XintShear(MyN) = S.NailXint(i)
                    DS.SoilNails(i).ZintShear(MyN) = S.NailZint(i)
                    DS.SoilNails(i).IintShear(MyN) = S.NailIint(i)
                    DS.SoilNails(i).Tshear(MyN) = S.NailT(i)

                    DS.SoilNails(i).Tc(0, MyN) = S.NailTC(0, i)
                    DS.SoilNails(i).Tc(1, MyN) = S.NailTC(1, i)
                    DS.SoilNails(i).Tc(2, MyN) = S.NailTC(2, i)
                    DS.SoilNails(i).Tc(3, MyN) = S.NailTC(3, i)
                    DS.SoilNails(i).Tc(4, MyN) = S.NailTC(4, i)


                Next
            Catch ex As Exception

            End Try
        End Sub
    End Class

End Module
