' Draws one wall element's results for a chosen stage MyN and exchanges that element's data with
' the MOD_PARATIE text generators. The drawing methods do nothing unless the graph's ReverseY is
' set. They place elevation EL at screen y = Yo + (Ymax - EL) * ScaleY and the wall's X at Xo + (X
' - Xmin) * ScaleX. The shear envelope, axial and "Diagram" methods hand arrays to
' MODgraphs.Draw_NewSinglePointGraph, while the three ratio methods paint coloured bands
' themselves through interpolatedColor. PassParatieResults writes elevations only when iST is 0,
' so stage 0 must be passed before any later stage reads EL.
Partial Module MOD_WallElements

    Partial Class WallElement

        ''' <summary>
        ''' Draws the positive and then the negative global shear envelope of this element as two
        ''' calls onto the same Graphics and settings. Each element index i becomes two consecutive
        ''' points, the I-end value and then the J-end value, both at elevation EL(i), so the curve
        ''' can jump within one element. Every exception inside the drawing block is swallowed, so a
        ''' failure leaves a partly drawn or empty diagram with no message.
        ''' </summary>
        Public Sub Draw_ShearEnvelopeGlobal(ByRef g As Graphics, ByRef MyWW As WallElement, ByVal MyG As MODgraphs.GraphSetting,
                             ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyGS As MODgraphs.GraphSetting, ByRef MyFont As Font, ByRef ShowMaxMinB As Boolean, ByRef DS As DesignSection,
                             ByRef WSEC() As ModMain.Wall, ByRef MyN As Integer)

            Dim PenElement As New Pen(Color.DarkBlue)
            PenElement.Width = 2
            Dim j, k, L, i As Integer
            Dim BrushText As New SolidBrush(Color.Black)
            Dim BrushArea As New SolidBrush(Color.Black)

            Dim SF As Double = MyG.ScaleX
            Dim SL As Double = MyG.ScaleY
            Dim x1, y1, x2, y2 As Integer
            Dim M1 As Double
            Dim M2 As Double
            Dim myUM As String

            Dim SpacingElements As Integer = 1
            Dim fillArea As Boolean
            ' The section is looked up through the passed WSEC array rather than the module-level
            ' WallSections, using this stage's WallProperty entry; its S is passed to the graph
            ' routine as the width argument.
            Dim WW As Double = WSEC(MyWW.WallProperty(MyN)).S
            Dim Npt, NptXY As Integer
            Dim i1 As Integer

            ' The shared Shear_ENV setting is changed for the two draws and restored afterwards.
            ' The Catch block swallows every exception, so control always reaches the restore
            ' step.
            fillArea = ModMain.DrawResultsSettings(DIAGRAMtypes.Shear_ENV).UseLine
            ModMain.DrawResultsSettings(DIAGRAMtypes.Shear_ENV).UseLine = False

            Try
                ' Two slots per element plus one: if VI's upper bound is 10, NptXY is 21 and the
                ' arrays run from 0 to 21, which is 22 entries for elements 0 to 10.
                NptXY = MyWW.VI.GetUpperBound(0) * 2 + 1
                Dim Values(NptXY, 0) As Double
                Dim VALXY(NptXY) As Double
                ' The unit label is force over length, built from the project's current unit
                ' names.
                myUM = MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL

                Dim ShowSprings As Boolean = False
                ' The springs flag comes from the first stage of the design section, whatever
                ' stage MyN is.
                Dim UseSprings As Boolean = DS.Stages(0).UseSprings
                If UseSprings = True Then ShowSprings = True

                For i = 0 To MyWW.VJenvGlobalP.GetUpperBound(0)
                    ' Element i fills slots 2i and 2i+1, so i = 3 writes slots 6 and 7.
                    j = i * 2
                    Values(j, 0) = MyWW.VIenvGlobalP(i)
                    Values(j + 1, 0) = MyWW.VJenvGlobalP(i)
                    VALXY(j) = MyWW.EL(i)
                    VALXY(j + 1) = MyWW.EL(i)
                Next

                MODgraphs.Draw_NewSinglePointGraph(g, DIAGRAMtypes.Shear_ENV, Values, VALXY, WW, MyG, ModMain.DrawResultsSettings(DIAGRAMtypes.Shear_ENV), SCLDraw, MyWW.X, Xo, Yo,
                             ShowMaxMinB, myUM, ModMain.DrawResultsSettings(DIAGRAMtypes.Shear_ENV).CustomType, ModMain.DrawResultsSettings(DIAGRAMtypes.Shear_ENV).MyFillBrush, False, MyGS, 1, MyWW.VultL, MyWW.VultR, MyFont, ShowSprings)

                ' Only the values are replaced here. VALXY keeps the elevations written by the
                ' first loop, so the negative envelope is drawn on the same vertical positions.
                For i = 0 To MyWW.VJenvGlobalN.GetUpperBound(0)
                    j = i * 2
                    Values(j, 0) = MyWW.VIenvGlobalN(i)
                    Values(j + 1, 0) = MyWW.VJenvGlobalN(i)
                Next

                MODgraphs.Draw_NewSinglePointGraph(g, DIAGRAMtypes.Shear_ENV, Values, VALXY, WW, MyG, ModMain.DrawResultsSettings(DIAGRAMtypes.Shear_ENV), SCLDraw, MyWW.X, Xo, Yo,
                             ShowMaxMinB, myUM, ModMain.DrawResultsSettings(DIAGRAMtypes.Shear_ENV).CustomType, ModMain.DrawResultsSettings(DIAGRAMtypes.Shear_ENV).MyFillBrush, False, MyGS, 1, MyWW.VultL, MyWW.VultR, MyFont, ShowSprings)

            Catch ex As Exception
            End Try

            ModMain.DrawResultsSettings(DIAGRAMtypes.Shear_ENV).UseLine = fillArea
            PenElement.Dispose()
            BrushText.Dispose()
            BrushArea.Dispose()

        End Sub

        ''' <summary>
        ''' Draws the axial force P of stage MyN along the element as a single-value curve through
        ''' Draw_NewSinglePointGraph, scaled by the section's S. It only draws when ReverseY is
        ''' True.
        ''' </summary>
        Public Sub Draw_AxialForce(ByRef g As Graphics, ByVal MyN As Integer, ByRef MyWW As WallElement, ByVal MyG As MODgraphs.GraphSetting, ByVal SCLDraw As Double,
                            ByVal Xo As Double, ByVal Yo As Double, ByRef ShowStressC As Boolean, ByRef MyGS As MODgraphs.GraphSetting, ByRef MyFont As Font)

            Dim i, j, k, L, Npt As Integer
            Dim PenElement As New Pen(Color.Black)
            PenElement.Width = 2
            Dim WW As Double
            Dim hhT, hhB As Single
            Dim BrushText As New SolidBrush(Color.Black)
            Dim BrushArea As New SolidBrush(Color.Black)
            Dim SF As Double = MyG.ScaleX
            Dim SL As Double = MyG.ScaleY
            Dim x1, y1, x2, y2 As Integer
            Dim M1 As Double
            Dim M2 As Double
            Dim myUM As String
            Dim mxB, miB As Double
            Dim Xmin, Ymin As Integer
            Dim Pmax, Pmin As Double
            Dim SpacingElements As Integer = 1
            Dim MyBrush As New System.Drawing.SolidBrush(Color.Blue)
            Dim MyS As String

            ' The section is taken from the module-level WallSections, using this stage's
            ' WallProperty entry.
            WW = WallSections(MyWW.WallProperty(MyN)).S
            If MyG.ReverseY = True Then
                Dim myData(,) As Double

                ' The running maxima are seeded from the stored stage extremes PmaxST and PminST.
                ' The loop records the last index whose P exceeds them.
                If Show_MinMax = True Then
                    Pmax = MyWW.PmaxST(MyN)
                    Pmin = MyWW.PminST(MyN)
                    Ymin = 0
                    Xmin = 0
                    For i = 0 To MyWW.EL.GetUpperBound(0)
                        If (MyWW.P(i, MyN)) > Pmax Then Xmin = i
                        If (MyWW.P(i, MyN)) < Pmin Then Ymin = i
                    Next
                End If

                myUM = MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL
                ' The data array has one row per P row and a single column holding stage MyN.
                ' Dividing by 1.0 leaves each value unchanged.
                ReDim myData(MyWW.P.GetUpperBound(0), 0)
                For j = 0 To MyWW.P.GetUpperBound(0)
                    myData(j, 0) = MyWW.P(j, MyN) / 1.0#
                Next

                MODgraphs.Draw_NewSinglePointGraph(g, DIAGRAMtypes.Axial, myData, MyWW.EL, WW, MyG, ModMain.DrawResultsSettings(DIAGRAMtypes.Axial), SCLDraw, MyWW.X, Xo, Yo,
                                                   ModMain.Show_MinMax, myUM, ModMain.DrawResultsSettings(DIAGRAMtypes.Axial).CustomType, ModMain.DrawResultsSettings(DIAGRAMtypes.Strength_ratio).MyFillBrush, False, MyGS, 1, MyFont)


            End If


        End Sub

        ''' <summary>
        ''' Paints the moment utilisation of stage MyN as a strip of coloured rectangles, one per
        ''' element from index 1, spanning from the previous elevation down to EL(i). The strip is
        ''' the section's W wide in screen units and at least 1 pixel wide. It can optionally print
        ''' the largest J-end ratio beside the strip. Nothing is drawn unless ReverseY is True.
        ''' </summary>
        Public Sub Draw_MomentRatio(ByRef g As Graphics, ByVal MyN As Integer, ByRef MyWW As WallElement, ByVal MyG As MODgraphs.GraphSetting, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFont As Font)
            Dim i, j, k, L, Npt As Integer
            Dim PenElement As New Pen(Color.Black)
            PenElement.Width = 2
            Dim WW As Double
            Dim hhT, hhB As Integer
            Dim BrushText As New SolidBrush(Color.Black)
            Dim BrushArea As New SolidBrush(Color.Black)
            Dim SF As Double = MyG.ScaleX
            Dim SL As Double = MyG.ScaleY
            Dim x1, y1, x2, y2 As Integer
            Dim M1 As Double
            Dim M2 As Double
            Dim myUM As String
            Dim mxB, miB As Double
            Dim Xmin, Ymin As Integer
            Dim Pmax, Pmin As Double
            Dim SpacingElements As Integer = 1
            Dim MyBrush As New System.Drawing.SolidBrush(Color.Blue)
            Dim MyS As String


            ' Unlike the curve methods, the band width here uses the section's W, not S.
            WW = WallSections(MyWW.WallProperty(MyN)).W
            Dim ElevRif As Double = MyWW.Top
            Dim xr As Double = 0
            Dim yr As Integer = 0
            Dim colorValue As Double
            Dim PminDeep As Double
            Dim hc As Double = MyWW.Top

            If MyG.ReverseY = True Then
                Dim path As New Drawing2D.GraphicsPath
                ' x2 is the strip's left edge. y2, despite its name, is the strip's right edge in
                ' x and is used later as the label's x position minus 5.
                Xmin = Xo + (MyWW.X - MyG.Xmin) * SF
                x1 = Xmin
                x2 = x1
                y2 = x1 + WW * SF
                ' y1 starts at the screen y of EL(0). Each pass draws from y1 to the current
                ' element's elevation and then moves y1 down, so consecutive bands meet edge to
                ' edge.
                y1 = Yo + (MyG.Ymax - MyWW.EL(0)) * SL
                hhB = System.Math.Max(WW * SF, 1)
                For i = 1 To MyWW.EL.GetUpperBound(0)
                    yr = Yo + (MyG.Ymax - MyWW.EL(i)) * SL
                    ' Bands shorter than 3 pixels are drawn 3 pixels tall so that very short
                    ' elements stay visible.
                    hhT = System.Math.Max(System.Math.Abs(y1 - yr), 3)
                    Try
                        ' A moment of zero or less is divided by MultR and a positive moment by
                        ' MultL, and the result is taken as an absolute value. For example, MI =
                        ' -60 with MultR = 200 gives 0.3.
                        If MyWW.MI(i, MyN) <= 0 Then
                            M1 = System.Math.Abs(MyWW.MI(i, MyN) / MyWW.MultR(i, MyN))
                        Else
                            M1 = System.Math.Abs(MyWW.MI(i, MyN) / MyWW.MultL(i, MyN))
                        End If
                        If MyWW.MJ(i, MyN) <= 0 Then
                            M2 = System.Math.Abs(MyWW.MJ(i, MyN) / MyWW.MultR(i, MyN))
                        Else
                            M2 = System.Math.Abs(MyWW.MJ(i, MyN) / MyWW.MultL(i, MyN))
                        End If
                        ' The peak tracks the J-end ratio M2, not the I-end ratio M1 that sets the
                        ' colour. PminDeep starts at 0, and hc starts at Top, so if no ratio is
                        ' positive the label reads 0 at the top elevation.
                        If Show_MinMax = True Then
                            If M2 > PminDeep Then
                                hc = MyWW.EL(i)
                                PminDeep = M2
                            End If
                        End If
                        ' Rounding to one decimal quantises the colours, so ratios 0.26 and 0.34
                        ' both map to 0.3.
                        colorValue = Math.Round(M1, 1)

                        MyBrush.Color = interpolatedColor(colorValue)

                    Catch ex As Exception
                        ' Any exception raised while computing the ratio or the colour marks that
                        ' band red instead of stopping the loop.
                        MyBrush.Color = Color.Red
                    End Try

                    ' Fill the rectangle with the current color
                    g.FillRectangle(MyBrush, x2, y1, hhB, hhT + 1)
                    ' Advancing y1 here, outside the Try, keeps the band chain continuous even
                    ' after a red band.
                    y1 = yr
                Next
                If Show_MinMax = True Then
                    ' The label is raised 5 pixels above the peak's elevation and placed 5 pixels
                    ' right of the strip.
                    yr = Yo + (MyG.Ymax - hc) * SL - 5
                    g.DrawString(Math.Round(PminDeep, 3), MyFont, BrushText, (y2 + 5), yr)
                End If
                path.Dispose()

            End If
            PenElement.Dispose()
            BrushText.Dispose()
            BrushArea.Dispose()
            MyBrush.Dispose()


        End Sub

        ''' <summary>
        ''' Paints the combined check ratio StressCheck of stage MyN as coloured bands. The band
        ''' geometry is the same as in Draw_MomentRatio: one rectangle per element from index 1, at
        ''' least 3 pixels tall, with a failing element drawn red.
        ''' </summary>
        Public Sub Draw_CombinedRatio(ByRef g As Graphics, ByVal MyN As Integer, ByRef MyWW As WallElement, ByVal MyG As MODgraphs.GraphSetting, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFont As Font)
            Dim i, j, k, L, Npt As Integer
            Dim PenElement As New Pen(Color.Black)
            PenElement.Width = 2
            Dim WW As Double
            Dim hhT, hhB As Integer
            Dim BrushText As New SolidBrush(Color.Black)
            Dim BrushArea As New SolidBrush(Color.Black)
            Dim SF As Double = MyG.ScaleX
            Dim SL As Double = MyG.ScaleY
            Dim x1, y1, x2, y2 As Integer
            Dim M1 As Double
            Dim M2 As Double
            Dim myUM As String
            Dim mxB, miB As Double
            Dim Xmin, Ymin As Integer
            Dim Pmax, Pmin As Double
            Dim SpacingElements As Integer = 1
            Dim MyBrush As New System.Drawing.SolidBrush(Color.Blue)
            Dim MyS As String


            WW = WallSections(MyWW.WallProperty(MyN)).W
            Dim ElevRif As Double = MyWW.Top
            Dim xr As Double = 0
            Dim yr As Integer = 0
            Dim colorValue As Double
            Dim PminDeep As Double
            Dim hc As Double = MyWW.Top


            If MyG.ReverseY = True Then
                Dim path As New Drawing2D.GraphicsPath
                Xmin = Xo + (MyWW.X - MyG.Xmin) * SF
                x1 = Xmin
                x2 = x1
                y2 = x1 + WW * SF
                y1 = Yo + (MyG.Ymax - MyWW.EL(0)) * SL
                hhB = System.Math.Max(WW * SF, 1)
                For i = 1 To MyWW.EL.GetUpperBound(0)
                    yr = Yo + (MyG.Ymax - MyWW.EL(i)) * SL
                    hhT = System.Math.Max(System.Math.Abs(y1 - yr), 3)
                    Try
                        ' The colour index is StressCheck rounded to one decimal, so a value of
                        ' 1.04 is coloured as 1.0.
                        colorValue = System.Math.Round(MyWW.StressCheck(i, MyN), 1)

                        MyBrush.Color = interpolatedColor(colorValue)

                    Catch ex As Exception
                        MyBrush.Color = Color.Red
                    End Try

                    ' Fill the rectangle with the current color
                    g.FillRectangle(MyBrush, x2, y1, hhB, hhT + 1)
                    y1 = yr
                Next

                ' The peak search starts at index 0, so unlike the band loop it includes the first
                ' element. Only values above 0 count; if none are above 0, the label reads 0 at
                ' Top.
                If Show_MinMax = True Then
                    PminDeep = MyWW.Top
                    Pmin = 0
                    For i = 0 To MyWW.EL.GetUpperBound(0)
                        If MyWW.StressCheck(i, MyN) > Pmin Then
                            PminDeep = MyWW.EL(i)
                            Pmin = MyWW.StressCheck(i, MyN)
                        End If
                    Next
                    ' The label sits 5 pixels above the peak's elevation and 5 pixels right of the
                    ' strip's right edge.
                    yr = Yo + (MyG.Ymax - PminDeep) * SL - 5
                    g.DrawString(Math.Round(Pmin, 3), MyFont, BrushText, (y2 + 5), yr)
                End If
                path.Dispose()

            End If
            PenElement.Dispose()
            BrushText.Dispose()
            BrushArea.Dispose()
            MyBrush.Dispose()


        End Sub

        ''' <summary>
        ''' Paints the shear check ratio StressCheckV of stage MyN as coloured bands. The layout,
        ''' colour rounding and red fallback are the same as in Draw_CombinedRatio.
        ''' </summary>
        Public Sub Draw_ShearRatio(ByRef g As Graphics, ByVal MyN As Integer, ByRef MyWW As WallElement, ByVal MyG As MODgraphs.GraphSetting, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFont As Font)
            Dim i, j, k, L, Npt As Integer
            Dim PenElement As New Pen(Color.Black)
            PenElement.Width = 2
            Dim WW As Double
            Dim hhT, hhB As Integer
            Dim BrushText As New SolidBrush(Color.Black)
            Dim BrushArea As New SolidBrush(Color.Black)
            Dim SF As Double = MyG.ScaleX
            Dim SL As Double = MyG.ScaleY
            Dim x1, y1, x2, y2 As Integer
            Dim M1 As Double
            Dim M2 As Double
            Dim myUM As String
            Dim mxB, miB As Double
            Dim Xmin, Ymin As Integer
            Dim Pmax, Pmin As Double
            Dim SpacingElements As Integer = 1
            Dim MyBrush As New System.Drawing.SolidBrush(Color.Blue)
            Dim MyS As String


            WW = WallSections(MyWW.WallProperty(MyN)).W
            Dim ElevRif As Double = MyWW.Top
            Dim xr As Double = 0
            Dim yr As Integer = 0
            Dim colorValue As Double
            Dim PminDeep As Double
            Dim hc As Double = MyWW.Top


            If MyG.ReverseY = True Then
                Dim path As New Drawing2D.GraphicsPath
                Xmin = Xo + (MyWW.X - MyG.Xmin) * SF
                x1 = Xmin
                x2 = x1
                y2 = x1 + WW * SF
                y1 = Yo + (MyG.Ymax - MyWW.EL(0)) * SL
                hhB = System.Math.Max(WW * SF, 1)
                For i = 1 To MyWW.EL.GetUpperBound(0)
                    yr = Yo + (MyG.Ymax - MyWW.EL(i)) * SL
                    hhT = System.Math.Max(System.Math.Abs(y1 - yr), 3)
                    Try
                        ' The stored ratio is used as it is, with no per-sign capacity choice as
                        ' in the moment version.
                        M1 = MyWW.StressCheckV(i, MyN)
                        colorValue = System.Math.Round(M1, 1)

                        MyBrush.Color = interpolatedColor(colorValue)

                    Catch ex As Exception
                        MyBrush.Color = Color.Red
                    End Try

                    ' Fill the rectangle with the current color
                    g.FillRectangle(MyBrush, x2, y1, hhB, hhT + 1)
                    y1 = yr
                Next

                ' The peak search scans every index from 0 and keeps the largest positive
                ' StressCheckV with its elevation. With no positive value, the label reads 0 at
                ' Top.
                If Show_MinMax = True Then
                    PminDeep = MyWW.Top
                    Pmin = 0
                    For i = 0 To MyWW.EL.GetUpperBound(0)
                        If MyWW.StressCheckV(i, MyN) > Pmin Then
                            PminDeep = MyWW.EL(i)
                            Pmin = MyWW.StressCheckV(i, MyN)
                        End If
                    Next
                    yr = Yo + (MyG.Ymax - PminDeep) * SL - 5
                    g.DrawString(Math.Round(Pmin, 3), MyFont, BrushText, (y2 + 5), yr)
                End If
                path.Dispose()

            End If
            PenElement.Dispose()
            BrushText.Dispose()
            BrushArea.Dispose()
            MyBrush.Dispose()


        End Sub

        ''' <summary>
        ''' Draws StressCheck for stage MyN as a curve through Draw_NewSinglePointGraph instead of
        ''' bands. The width argument is fixed at 1.0, so the plotted values are the raw ratios, and
        ''' the spacing argument is 3.
        ''' </summary>
        Public Sub Draw_WallCombinedRatioDiagram(ByRef g As Graphics, ByVal MyN As Integer, ByRef MyWW As WallElement, ByVal MyG As MODgraphs.GraphSetting, ByVal SCLDraw As Double,
                            ByVal Xo As Double, ByVal Yo As Double, ByRef ShowStressC As Boolean, ByRef MyGS As MODgraphs.GraphSetting, ByRef MyFont As Font)

            Dim i, j, k, L, Npt As Integer
            Dim PenElement As New Pen(Color.Black)
            PenElement.Width = 2
            Dim WW As Double
            Dim hhT, hhB As Single
            Dim BrushText As New SolidBrush(Color.Black)
            Dim BrushArea As New SolidBrush(Color.Black)
            Dim SF As Double = MyG.ScaleX
            Dim SL As Double = MyG.ScaleY
            Dim x1, y1, x2, y2 As Integer
            Dim M1 As Double
            Dim M2 As Double
            Dim myUM As String
            Dim mxB, miB As Double
            Dim Xmin, Ymin As Integer
            Dim Pmax, Pmin As Double
            Dim SpacingElements As Integer = 1
            Dim MyBrush As New System.Drawing.SolidBrush(Color.Blue)
            Dim MyS As String
            Dim SpacingG As Integer = 3

            If MyG.ReverseY = True Then
                Dim myData(,) As Double

                ' Pmax and Pmin are never assigned in this method, so both compare against 0 here.
                If Show_MinMax = True Then
                    Ymin = 0
                    Xmin = 0
                    For i = 0 To MyWW.EL.GetUpperBound(0)
                        If (MyWW.StressCheck(i, MyN)) > Pmax Then Xmin = i
                        If (MyWW.StressCheck(i, MyN)) < Pmin Then Ymin = i
                    Next
                End If

                ' Ratios have no unit, so a single space is passed as the unit label.
                myUM = " "
                ' The array is sized from StressCheck's first dimension but filled by a loop
                ' bounded by P's upper bound.
                ReDim myData(MyWW.StressCheck.GetUpperBound(0), 0)
                For j = 0 To MyWW.P.GetUpperBound(0)
                    myData(j, 0) = MyWW.StressCheck(j, MyN)
                Next

                MODgraphs.Draw_NewSinglePointGraph(g, DIAGRAMtypes.Strength_ratio, myData, MyWW.EL, 1.0, MyG, ModMain.DrawResultsSettings(DIAGRAMtypes.Strength_ratio), SCLDraw, MyWW.X,
                                                   Xo, Yo, Show_MinMax, myUM, ModMain.DrawResultsSettings(DIAGRAMtypes.Axial).CustomType, ModMain.DrawResultsSettings(DIAGRAMtypes.Strength_ratio).MyFillBrush, False, MyGS,
                                                   SpacingG, MyFont)

            End If
            PenElement.Dispose() : BrushText.Dispose() : BrushArea.Dispose() : MyBrush.Dispose()


        End Sub

        ''' <summary>
        ''' Draws StressCheckV for stage MyN as a curve of type VultRatio_Diagram. The width
        ''' argument is 1.0 and the spacing argument is 3; the custom type comes from the Axial
        ''' settings entry.
        ''' </summary>
        Public Sub Draw_WallShearRatioDiagram(ByRef g As Graphics, ByVal MyN As Integer, ByRef MyWW As WallElement, ByVal MyG As MODgraphs.GraphSetting, ByVal SCLDraw As Double,
                            ByVal Xo As Double, ByVal Yo As Double, ByRef ShowStressC As Boolean, ByRef MyGS As MODgraphs.GraphSetting, ByRef MyFont As Font)

            Dim i, j, k, L, Npt As Integer
            Dim PenElement As New Pen(Color.Black)
            PenElement.Width = 2
            Dim WW As Double
            Dim hhT, hhB As Single
            Dim BrushText As New SolidBrush(Color.Black)
            Dim BrushArea As New SolidBrush(Color.Black)
            Dim SF As Double = MyG.ScaleX
            Dim SL As Double = MyG.ScaleY
            Dim x1, y1, x2, y2 As Integer
            Dim M1 As Double
            Dim M2 As Double
            Dim myUM As String
            Dim mxB, miB As Double
            Dim Xmin, Ymin As Integer
            Dim Pmax, Pmin As Double
            Dim SpacingElements As Integer = 1
            Dim MyBrush As New System.Drawing.SolidBrush(Color.Blue)
            Dim MyS As String
            Dim SpacingG As Integer = 3

            If MyG.ReverseY = True Then
                Dim myData(,) As Double

                If Show_MinMax = True Then
                    Ymin = 0
                    Xmin = 0
                    For i = 0 To MyWW.StressCheckV.GetUpperBound(0)
                        If (MyWW.StressCheckV(i, MyN)) > Pmax Then Xmin = i
                        If (MyWW.StressCheckV(i, MyN)) < Pmin Then Ymin = i
                    Next
                End If

                myUM = " "
                ' One row per StressCheckV row, with column 0 holding stage MyN.
                ReDim myData(MyWW.StressCheckV.GetUpperBound(0), 0)
                For j = 0 To MyWW.StressCheckV.GetUpperBound(0)
                    myData(j, 0) = MyWW.StressCheckV(j, MyN)
                Next

                MODgraphs.Draw_NewSinglePointGraph(g, DIAGRAMtypes.VultRatio_Diagram, myData, MyWW.EL, 1.0, MyG, ModMain.DrawResultsSettings(DIAGRAMtypes.VultRatio_Diagram), SCLDraw, MyWW.X,
                                                   Xo, Yo, Show_MinMax, myUM, ModMain.DrawResultsSettings(DIAGRAMtypes.Axial).CustomType, ModMain.DrawResultsSettings(DIAGRAMtypes.Strength_ratio).MyFillBrush, False, MyGS,
                                                   SpacingG, MyFont)

            End If
            PenElement.Dispose() : BrushText.Dispose() : BrushArea.Dispose() : MyBrush.Dispose()


        End Sub

        ''' <summary>
        ''' Draws StressCheckM for stage MyN as a curve of type MultRatio_Diagram. It uses the same
        ''' width 1.0, spacing 3 and blank unit label as the other two ratio curves.
        ''' </summary>
        Public Sub Draw_WallMomentRatioDiagram(ByRef g As Graphics, ByVal MyN As Integer, ByRef MyWW As WallElement, ByVal MyG As MODgraphs.GraphSetting, ByVal SCLDraw As Double,
                            ByVal Xo As Double, ByVal Yo As Double, ByRef ShowStressC As Boolean, ByRef MyGS As MODgraphs.GraphSetting, ByRef MyFont As Font)

            Dim i, j, k, L, Npt As Integer
            Dim PenElement As New Pen(Color.Black)
            PenElement.Width = 2
            Dim WW As Double
            Dim hhT, hhB As Single
            Dim BrushText As New SolidBrush(Color.Black)
            Dim BrushArea As New SolidBrush(Color.Black)
            Dim SF As Double = MyG.ScaleX
            Dim SL As Double = MyG.ScaleY
            Dim x1, y1, x2, y2 As Integer
            Dim M1 As Double
            Dim M2 As Double
            Dim myUM As String
            Dim mxB, miB As Double
            Dim Xmin, Ymin As Integer
            Dim Pmax, Pmin As Double
            Dim SpacingElements As Integer = 1
            Dim MyBrush As New System.Drawing.SolidBrush(Color.Blue)
            Dim MyS As String
            Dim SpacingG As Integer = 3

            If MyG.ReverseY = True Then
                Dim myData(,) As Double

                If Show_MinMax = True Then
                    Ymin = 0
                    Xmin = 0
                    For i = 0 To MyWW.EL.GetUpperBound(0)
                        If (MyWW.StressCheckM(i, MyN)) > Pmax Then Xmin = i
                        If (MyWW.StressCheckM(i, MyN)) < Pmin Then Ymin = i
                    Next
                End If

                myUM = " "
                ' The array is sized from StressCheckM, and the fill loop runs over EL's upper
                ' bound.
                ReDim myData(MyWW.StressCheckM.GetUpperBound(0), 0)
                For j = 0 To MyWW.EL.GetUpperBound(0)
                    myData(j, 0) = MyWW.StressCheckM(j, MyN)
                Next

                MODgraphs.Draw_NewSinglePointGraph(g, DIAGRAMtypes.MultRatio_Diagram, myData, MyWW.EL, 1.0, MyG, ModMain.DrawResultsSettings(DIAGRAMtypes.MultRatio_Diagram), SCLDraw, MyWW.X,
                                                   Xo, Yo, Show_MinMax, myUM, ModMain.DrawResultsSettings(DIAGRAMtypes.Axial).CustomType, ModMain.DrawResultsSettings(DIAGRAMtypes.Strength_ratio).MyFillBrush, False, MyGS,
                                                   SpacingG, MyFont)

            End If
            PenElement.Dispose() : BrushText.Dispose() : BrushArea.Dispose() : MyBrush.Dispose()


        End Sub

        ''' <summary>
        ''' Builds the beam command for this element at stage iST and returns the text produced by
        ''' MOD_PARATIE.PAR_GEN_BEAM. The thickness comes from PAR_GEN_WALL_TH for the section
        ''' picked by WallProperty(iST), and the caller receives it back through THcalculated. The
        ''' end conditions are passed as two-character codes, each written translation first and
        ''' then rotation.
        ''' </summary>
        Public Function GenerateParatieBeam(ByRef MyBeamName As String, ByRef Wnames() As String, ByRef MyWSEC() As ModMain.Wall, ByRef Estandard As Double, ByRef matST As String, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef tempScalcWall As String, ByRef tempSpace1 As String, ByRef iST As Integer, ByRef THcalculated As Double) As String
            Dim wPos As Integer = WallProperty(iST)
            Dim myTH As Double = MOD_PARATIE.PAR_GEN_WALL_TH(MyWSEC(wPos), Estandard, MyI.UnitSystem, MyI, tempScalcWall, tempSpace1)
            THcalculated = myTH

            Dim T1, t2, t3, t4 As String
            t2 = "0"
            t3 = "0"
            t4 = "0"
            T1 = "0"
            ' A "1" marks a restraint flag that is False and a "0" one that is True. For example,
            ' FIX_TR_top True with FIX_ROT_top False gives a top code of "01".
            If FIX_ROT_bot = False Then t4 = "1"
            If FIX_ROT_top = False Then t3 = "1"
            If FIX_TR_bot = False Then t2 = "1"
            If FIX_TR_top = False Then T1 = "1"

            Dim TempFIXEDtop As String = T1 & t3
            Dim TempFixedBot As String = t2 & t4

            Dim tempScommand As String
            ' The name is picked from Wnames by this element's WallIndex, not by stage. Bottom,
            ' Top and IsSlave are passed on as they are.
            tempScommand = MOD_PARATIE.PAR_GEN_BEAM(MyBeamName, Wnames(WallIndex), Bottom, Top, matST, myTH, TempFixedBot, TempFIXEDtop, IsSlave)
            Return tempScommand

        End Function

        ''' <summary>
        ''' Returns one ADD or REMOVE line for this element at stage MyN, prefixed by tempSpace and
        ''' ending in CRLF. At stage 0 it returns ADD only when the element is active. At a later
        ''' stage it returns a line only when the active state differs from the previous stage. For
        ''' IsActive values False, True, True, False it returns nothing, ADD, nothing, REMOVE. When
        ''' no line applies, the result is Nothing, because tempScommand is never assigned.
        ''' </summary>
        Public Function AddParatieBeam(ByRef MyName As String, ByRef MyN As Integer, ByRef tempSpace As String) As String
            Dim tempScommand As String
            Dim tempAdd As String
            If MyN = 0 Then
                If IsActive(MyN) = True Then
                    tempAdd = tempSpace & "ADD " & MyName & vbCrLf
                End If
            Else
                ' Comparing with the previous stage means repeated stages in the same state
                ' produce no command.
                If IsActive(MyN) <> IsActive(MyN - 1) Then
                    If IsActive(MyN) = True Then tempAdd = tempSpace & "ADD " & MyName & vbCrLf Else tempAdd = tempSpace & "REMOVE " & MyName & vbCrLf
                End If
            End If

            ' An unassigned String is Nothing, which VB compares as equal to "", so this copy only
            ' happens when a line was built.
            If tempAdd <> "" Then
                tempScommand = tempAdd
            End If

            AddParatieBeam = tempScommand

        End Function

        Public Sub PassParatieResults(ByRef iST As Integer, ByRef MyEL() As Double, ByRef M1() As Double, ByRef V1() As Double)
            Dim iW As Integer
            Dim i, k, L As Integer
            Dim WW As Double = WallSections(WallProperty(iST)).S
            If iST = 0 Then
                EL(0) = MyEL(0)
            End If
            ' Element 0 takes its I-end moment as zero and takes M1(0) as its J end. Both of its
            ' shear ends take V1(0).
            MI(0, iST) = 0
            MJ(0, iST) = -M1(0) * WW
            VI(0, iST) = -V1(0) * WW
            VJ(0, iST) = -V1(0) * WW
            k = 1
            ' With MyEL's upper bound at 6, the loop runs i = 1 and 3. It reads pairs (1, 2) and
            ' (3, 4) into elements 1 and 2 and leaves k at 3.
            For i = 1 To MyEL.GetUpperBound(0) - 2 Step 2
                If iST = 0 Then
                    EL(k) = MyEL(i)
                End If
                MI(k, iST) = -M1(i) * WW
                MJ(k, iST) = -M1(i + 1) * WW
                VI(k, iST) = -V1(i) * WW
                VJ(k, iST) = -V1(i + 1) * WW
                k = k + 1
            Next
            L = MyEL.GetUpperBound(0)
            ' The last element is EL's final index, not the loop's k. The two match only when EL
            ' has L / 2 + 1 entries, which is 4 entries when L is 6.
            k = EL.GetUpperBound(0)
            If iST = 0 Then
                EL(k) = MyEL(L)
            End If
            ' The last point's moment is used for both ends of the final element, and its shear
            ' for both shear ends.
            MI(k, iST) = -M1(L) * WW
            MJ(k, iST) = MI(k, iST)
            VI(k, iST) = -V1(L) * WW
            VJ(k, iST) = -V1(L) * WW
        End Sub

    End Class

End Module
