' Draws and prints soil boring data and builds layer boundary polylines for a section. One routine
' renders a boring as a column of colored layer boxes with centered soil parameters. It sizes the
' column width and each box's text block in a first pass, then draws in a second. DetermineSurface
' and DetermineLayerLines copy the borings, sort them by X and build Surface point lists along the
' ground or along one layer top; the layer version also inserts a flat segment at the wall.
' DetermineLayers calls DetermineLayerLines for every layer and adds a bottom line, and a print
' routine lays out each boring as a small elevation and soil-type table, returning the page height
' it used.
Option Strict Off
Option Explicit On

Partial Module ModBorings

    ''' <summary>
    ''' Renders one boring as a vertical column of soil layers for stage MyN, but only when
    ''' MyG.ReverseY is set; otherwise it just releases its pen and brushes. A first pass builds
    ''' each layer's strings and measures them to fix the column width MygraphicDX and each layer's
    ''' text height MyNLines. A second pass fills the boxes, labels layer tops and centers the text
    ''' in each box. With PlaceAtRightIfApplicableB the column is shifted left so its right edge
    ''' sits at Xo, and elevation labels move to its left side.
    ''' </summary>
    Sub DrawBoringSectionTableFormat(ByRef g As System.Drawing.Graphics, ByVal MyB As Boring, ByVal MyG As GraphSetting, ByVal Xo As Double, ByVal Yo As Double, ByVal MyN As Integer, ByRef DS As DesignSection, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFont As System.Drawing.Font, ByRef MyFontC As System.Drawing.Font, ByRef PlaceAtRightIfApplicableB As Boolean)
        Dim myPen As New System.Drawing.Pen(System.Drawing.Color.Black)
        myPen.Width = 1
        Dim myBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim myBrushC As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim ScaleX, ScaleY As Double
        Dim DZ As Integer
        Dim GraphicX, GraphicY, Zt As Integer
        Dim Nl As Integer
        Dim i, o As Integer
        Dim DD As Integer
        Dim MygraphicDX As Integer = 10
        Dim MyText As String
        Dim MyZ, MyZ2 As Double
        Dim MyZstrFr(), MyZstr(), MyZstr2(), MyZstrE(), MyZstrUnd() As String
        Dim MyHeight, MyHeightC As Integer
        ' Ndigits is the number of decimals used in the cohesion text: 3 for the Italian unit
        ' system (kN/m2), 1 otherwise. The first rounding of c uses one digit fewer.
        Dim Ndigits As Integer = 1

        If MODprojectInfo.GeneralInfo.UnitSystem = UnitSystemEnum.Italian Then
            Ndigits = 3  'kN/m2
        End If

        ScaleX = MyG.ScaleX : ScaleY = MyG.ScaleY
        Nl = (MyB.Nlayers)

        ' Row heights are the font size plus 4 px of spacing, converted to Integer; font sizes 10
        ' and 8 give 14 and 12.
        MyHeight = MyFont.Size + 4
        MyHeightC = MyFontC.Size + 4

        ' Sized Nl so the arrays can be indexed 1..Nl like the boring's layers; slot 0 stays
        ' unused.
        ReDim MyZstrFr(Nl), MyZstr(Nl), MyZstr2(Nl), MyZstrE(Nl), MyZstrUnd(Nl)

        Dim MyZvalues() As Double
        Dim PhiValues() As Double
        Dim MyNLines() As Integer
        ReDim MyZvalues(Nl), PhiValues(Nl), MyNLines(Nl)

        If MyG.ReverseY Then
            GraphicY = (Yo - (MyG.Ymax - MyB.EL(1)) * ScaleY)
            ' DD is the pixel Y of the graph's bottom edge, where the last layer's box ends.
            DD = (System.Math.Abs(MyG.Ymax - MyG.Ymin) * ScaleY + Yo)
            GraphicX = Xo

            ' First pass: builds and measures the strings without drawing anything.
            For i = 1 To Nl
                MyZ = System.Math.Round(MODsoils.Soils(MyB.Layers(i)).c, Ndigits - 1)
                MyZ2 = System.Math.Round(MODsoils.Soils(MyB.Layers(i)).FR, 2)
                MyText = "c= "
                MyZstrUnd(i) = ""
                ' Only clays depend on the stage's UndrainedAnalysis: 0 shows c' and the friction
                ' angle, 1 shows Su with a zero angle, and 2 decides per soil. Clay values
                ' overwrite the pre-rounded ones unrounded, though the string rounding below still
                ' applies. Non-clay soils keep "c= " with the rounded c and FR.
                If MODsoils.Soils(MyB.Layers(i)).IsClay Then
                    Select Case DS.Stages(MyN).UndrainedAnalysis
                        Case 0 'DRAINED
                            MyText = "c'= "
                            MyZ = MODsoils.Soils(MyB.Layers(i)).c
                            MyZ2 = MODsoils.Soils(MyB.Layers(i)).FR
                            MyZstrUnd(i) = " (DR.)"
                        Case 1 'UNDRAINED
                            MyText = "Su= "
                            MyZ = MODsoils.Soils(MyB.Layers(i)).Su
                            MyZ2 = 0
                            MyZstrUnd(i) = " (UND.)"
                        Case 2 'VARIABLE
                            MyText = "c'= "
                            ' In a variable stage a drained clay keeps c' and the friction angle
                            ' rounded above, while an undrained one shows Su and a zero angle.
                            If MODsoils.Soils(MyB.Layers(i)).IsUndrained Then
                                MyText = "Su= "
                                MyZ = MODsoils.Soils(MyB.Layers(i)).Su
                                MyZ2 = 0
                                MyZstrUnd(i) = " (UND.)"
                            Else
                                MyZstrUnd(i) = " (DR.)"
                            End If
                    End Select
                End If
                MyZstr(i) = "gt= " & Math.Round(MODsoils.Soils(MyB.Layers(i)).gt, 3) & " " & DS.ProjectInfo.UnitDS
                ' The cohesion line is built only for a positive value, so a zero c or Su leaves
                ' MyZstr2(i) unset; it is then neither measured nor drawn.
                If MyZ > 0 Then MyZstr2(i) = MyText & Math.Round(MyZ, Ndigits) & " " & DS.ProjectInfo.UnitC

                ' LangNumber 1 selects the "grad" label; every other language uses "deg".
                If LangNumber <> 1 Then
                    MyZstrFr(i) = "Fr= " & Math.Round(MyZ2, 3) & " deg"
                Else
                    MyZstrFr(i) = "Fr= " & Math.Round(MyZ2, 3) & " grad"
                End If

                ' The width becomes the widest of the layer name, the unit weight, a positive
                ' cohesion and, with Show_Soil_CF, the friction string. Each measured width
                ' converts to Integer.
                MygraphicDX = Math.Max(MygraphicDX, g.MeasureString(MyB.LayerName(i), MyFont).Width)
                MygraphicDX = Math.Max(MygraphicDX, g.MeasureString(MyZstr(i), MyFontC).Width)

                MyZvalues(i) = MyZ
                PhiValues(i) = MyZ2

                ' MyNLines(i) adds up the pixel height of the text block that the second pass
                ' centers. With row heights 14 and 12, positive c and friction, Show_Soil_CF on
                ' and no springs, it is 12 + 12 + 14 + 2*12 = 62.
                If MyZ > 0 Then
                    MygraphicDX = Math.Max(MygraphicDX, g.MeasureString(MyZstr2(i), MyFontC).Width)
                    If Show_Soil_CF = True Then MyNLines(i) += MyHeightC
                End If

                If MyZ2 > 0 Then
                    MyNLines(i) += MyHeightC
                    If Show_Soil_CF = True Then MygraphicDX = Math.Max(MygraphicDX, g.MeasureString(MyZstrFr(i), MyFontC).Width)
                End If

                MyNLines(i) += MyHeight
                If Show_Soil_CF = True Then
                    MyNLines(i) += 2 * MyHeightC
                End If

                ' The modulus text depends on the soil Model. Models 0 and 3 show E and Eur, 1
                ' adds the exponent e, and 2 shows kvc and kur in force per length cubed; other
                ' models leave the text empty. The CR LF splits it over two drawn rows.
                If Show_Soil_CF And DS.Stages(0).UseSprings Then
                    MyNLines(i) += MyHeightC
                    Select Case MODsoils.Soils(MyB.Layers(i)).Model
                        Case 0, 3
                            MyZstrE(i) = "E= " & Math.Round(MODsoils.Soils(MyB.Layers(i)).E, 0) & " " & DS.ProjectInfo.UnitS & ChrW(13) & ChrW(10) & "Eur= " & Math.Round(MODsoils.Soils(MyB.Layers(i)).Eur, 0) & " " & DS.ProjectInfo.UnitS
                        Case 1
                            MyZstrE(i) = "E= " & Math.Round(MODsoils.Soils(MyB.Layers(i)).E, 0) & " " & DS.ProjectInfo.UnitS & ChrW(13) & ChrW(10) & "Eur=" & Math.Round(MODsoils.Soils(MyB.Layers(i)).Eur, 0) & " e= " & Math.Round(MODsoils.Soils(MyB.Layers(i)).m, 3)
                        Case 2
                            MyZstrE(i) = "kvc= " & Math.Round(MODsoils.Soils(MyB.Layers(i)).f, 0) & " " & DS.ProjectInfo.UnitF & "/" & DS.ProjectInfo.UnitL & "3" & ChrW(13) & ChrW(10) & "kur= " & Math.Round(MODsoils.Soils(MyB.Layers(i)).kur, 0) & " " & DS.ProjectInfo.UnitF & "/" & DS.ProjectInfo.UnitL & "3"
                    End Select
                    ' With ControlESP, an undrained clay swaps that text for Eu (SimpleClayType 0)
                    ' or Kwu (SimpleClayType 1). Undrained means stage type 1, or type 2 with
                    ' IsUndrained set.
                    If DS.ControlESP Then
                        If DS.Stages(MyN).UndrainedAnalysis >= 1 And MODsoils.Soils(MyB.Layers(i)).IsClay Then
                            If MODsoils.Soils(MyB.Layers(i)).SimpleClayType = 0 Then
                                If DS.Stages(MyN).UndrainedAnalysis = 1 Then
                                    MyZstrE(i) = "Eu= " & Math.Round(MODsoils.Soils(MyB.Layers(i)).Eu, 0) & " " & DS.ProjectInfo.UnitS
                                ElseIf (DS.Stages(MyN).UndrainedAnalysis = 2 And MODsoils.Soils(MyB.Layers(i)).IsUndrained) Then
                                    MyZstrE(i) = "Eu= " & Math.Round(MODsoils.Soils(MyB.Layers(i)).Eu, 0) & " " & DS.ProjectInfo.UnitS
                                End If
                            ElseIf MODsoils.Soils(MyB.Layers(i)).SimpleClayType = 1 Then
                                If DS.Stages(MyN).UndrainedAnalysis = 1 Then
                                    MyZstrE(i) = "Kwu= " & Math.Round(MODsoils.Soils(MyB.Layers(i)).Kwu, 0) & " " & DS.ProjectInfo.UnitF & "/" & DS.ProjectInfo.UnitL & "3"
                                ElseIf (DS.Stages(MyN).UndrainedAnalysis = 2 And MODsoils.Soils(MyB.Layers(i)).IsUndrained) Then
                                    MyZstrE(i) = "Kwu= " & Math.Round(MODsoils.Soils(MyB.Layers(i)).Kwu, 0) & " " & DS.ProjectInfo.UnitF & "/" & DS.ProjectInfo.UnitL & "3"
                                End If
                            End If
                        End If
                    End If
                End If

            Next i
            ' The 20 px padding gives 10 px on each side, since all text is centered.
            MygraphicDX = MygraphicDX + 20

            If PlaceAtRightIfApplicableB Then GraphicX = GraphicX - MygraphicDX
            For i = 1 To Nl
                ' Second pass: the box top o is the layer's top elevation, measured down from Ymax
                ' in pixels.
                GraphicY = (Yo + (MyG.Ymax - MyB.EL(i)) * ScaleY)
                o = GraphicY

                myBrush.Color = MODsoils.Soils(MyB.Layers(i)).Color
                If ShowTransparentB Then
                    myBrush.Color = System.Drawing.Color.FromArgb(TranLevel, myBrush.Color.R, myBrush.Color.G, myBrush.Color.B) 'TRANSPARENT
                End If

                ' DZ is the box height down to the next layer's top and is never negative. A layer
                ' straddling Ymin is cut there, and the last layer runs to DD. Example: ScaleY 10,
                ' tops at 5 and 2, Ymin 3 gives (5-3)*10 = 20 instead of 30.
                If i < (Nl) Then
                    DZ = Math.Max(0, (MyB.EL(i) - MyB.EL(i + 1)) * ScaleY)
                    If MyB.EL(i) > MyG.Ymin And MyB.EL(i + 1) < MyG.Ymin Then DZ = Math.Max(0, (MyB.EL(i) - MyG.Ymin) * ScaleY)
                Else
                    DZ = System.Math.Max(0, (DD - o))
                End If


                ' Layers whose top lies below Ymin are skipped entirely, including their text.
                If MyB.EL(i) >= MyG.Ymin Then
                    g.FillRectangle(myBrush, GraphicX, o, MygraphicDX, DZ)  'LAYER
                    g.DrawRectangle(myPen, GraphicX, o, MygraphicDX, DZ)


                    ' The first layer's top is not labeled. Other tops get their elevation just
                    ' above the boundary, right of the column, or left of it when the column is
                    ' placed at right.
                    If i > 1 Then
                        If Show_Soil_CF = True Then
                            MyText = Math.Round(MyB.EL(i), 2) & " " & MODprojectInfo.GeneralInfo.UnitL
                            If PlaceAtRightIfApplicableB = False Then
                                g.DrawString(MyText, MyFontC, myBrushC, GraphicX + MygraphicDX + 2, o - (MyFontC.Size))
                            Else
                                g.DrawString(MyText, MyFontC, myBrushC, GraphicX - g.MeasureString(MyText, MyFontC).Width - 2, o - (MyFontC.Size))
                            End If
                        End If
                    End If

                    ' Centers the text block vertically: with DZ 100 and MyNLines 62 it starts 19
                    ' px below the top. A block taller than its box starts at the top and runs
                    ' past the bottom.
                    GraphicY = o + (DZ - MyNLines(i)) * 0.5
                    GraphicY = Math.Max(GraphicY, o)

                    MyText = MyB.LayerName(i) & MyZstrUnd(i)
                    g.DrawString(MyText, MyFont, myBrushC, GraphicX + MygraphicDX / 2 - 0.5 * g.MeasureString(MyText, MyFont).Width, GraphicY)
                    GraphicY = GraphicY + MyHeight
                    If Show_Soil_CF = True Then
                        If MyZstr(i) <> "" Then
                            g.DrawString(MyZstr(i), MyFontC, myBrushC, GraphicX + MygraphicDX / 2 - 0.5 * g.MeasureString(MyZstr(i), MyFontC).Width, GraphicY)
                            GraphicY = GraphicY + MyHeightC
                        End If
                        If MyZvalues(i) > 0 Then
                            g.DrawString(MyZstr2(i), MyFontC, myBrushC, GraphicX + MygraphicDX / 2 - 0.5 * g.MeasureString(MyZstr2(i), MyFontC).Width, GraphicY)
                            GraphicY = GraphicY + MyHeightC
                        End If
                        If PhiValues(i) > 0 Then
                            g.DrawString(MyZstrFr(i), MyFontC, myBrushC, GraphicX + MygraphicDX / 2 - 0.5 * g.MeasureString(MyZstrFr(i), MyFontC).Width, GraphicY)
                            GraphicY = GraphicY + MyHeightC
                        End If

                        ' The modulus text is offset 10 px left and advances two rows, one for
                        ' each of its lines.
                        If DS.Stages(0).UseSprings Then
                            g.DrawString(MyZstrE(i), MyFontC, myBrushC, GraphicX - 10 + MygraphicDX / 2 - 0.5 * g.MeasureString(MyZstrE(i), MyFontC).Width, GraphicY)
                            GraphicY = GraphicY + 2 * MyHeightC
                        End If

                        ' The soil-change text for this stage is drawn at a fixed 100 px offset
                        ' near the box top. Any exception while building it is swallowed, so the
                        ' rest of the column still draws.
                        Try
                            MyText = RETURN_SoilChangeString(DS.Soil_Changes, MyB.Layers(i), MyN, MODprojectInfo.GeneralInfo.UnitSystem, MODsoils.Soils, i, MyB)
                            If MyText <> "" Then
                                g.DrawString(MyText, MyFontC, myBrushC, GraphicX + 100, o + 2)
                            End If
                        Catch ex As Exception
                        End Try

                    End If
                End If
            Next i

            'draw borehole name
            If OptionDrawPaperStyle = False Then
                MyText = MyB.Name
                ' The borehole name sits 15 px above the graph bottom, roughly centered by
                ' allowing 2.8 px per character; paper-style output omits it.
                Zt = (Yo + (MyG.Ymax - MyG.Ymin) * ScaleY)
                g.DrawString(MyText, MyFont, myBrushC, GraphicX + MygraphicDX / 2 - MyText.Length * 2.8, Zt - 15)
            End If

        End If
        ' The pen and brushes are created in this routine, so they are disposed here on both the
        ' drawn and the skipped path.
        myPen.Dispose()
        myBrush.Dispose()
        myBrushC.Dispose()
    End Sub

    ''' <summary>
    ''' Delegates entirely to Boring.Equals on the first argument, so MyB1 must not be Nothing.
    ''' </summary>
    Function CompareBorings(ByVal MyB1 As Boring, ByVal MyB2 As Boring) As Boolean
        CompareBorings = MyB1.Equals(MyB2)

    End Function

    ''' <summary>
    ''' Builds the ground polyline from each boring's top elevation EL(1) when IsAuto is set; with
    ''' IsAuto off, only the flag is stored and the existing points stay. Index 0 of MyB is ignored.
    ''' Sorting works on a copy, so the caller's array keeps its order.
    ''' </summary>
    Sub DetermineSurface(ByRef MyS As Surface, ByVal IsAuto As Boolean, ByVal MyW As Wall, ByVal MyG As GraphSetting, ByRef MyI As ProjectInformation, ByVal MyB() As Boring)
        Dim Nb As Integer = MyB.GetUpperBound(0)
        Dim i, j, k As Integer
        Dim MyBB(Nb) As Boring, MyE As Boring
        For i = 1 To Nb
            MyBB(i) = MyB(i)
        Next

        ' Exchange sort by ascending X over indexes 1..Nb, quadratic in the number of borings.
        If Nb > 1 Then
            For i = 1 To (Nb - 1)
                For j = (i + 1) To Nb
                    If MyBB(i).X > MyBB(j).X Then
                        MyE = MyBB(i) : MyBB(i) = MyBB(j) : MyBB(j) = MyE
                    End If
                Next j
            Next i
        End If

        MyS.IsAuto = IsAuto
        Try
            k = 0 'previous number of points
            If MyS.IsAuto = True Then
                Dim MyC3 As Integer
                Dim N As Integer = 1 + Nb + (1 + 1) 'wall points
                ReDim MyS.Px(k), MyS.Pz(k)
                ' The first point is at the left section limit, using the leftmost boring's top.
                ' Each boring strictly inside (Left, Right) then adds a point, and no point is
                ' added at the right limit. Without a boring at index 1, reading MyBB(1) throws,
                ' and the empty Catch leaves Px(0) set and Pz(0) at zero.
                k = 0 : MyS.Px(k) = MyI.Left : MyS.Pz(k) = MyBB(1).EL(1)
                For i = 1 To Nb
                    If MyBB(i).X > MyI.Left And MyBB(i).X < MyI.Right Then
                        k = k + 1 : ReDim Preserve MyS.Px(k), MyS.Pz(k)
                        MyS.Px(k) = MyBB(i).X
                        MyS.Pz(k) = MyBB(i).EL(1)
                        MyC3 = i
                    End If
                Next

            End If


        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Builds the same kind of polyline as DetermineSurface, but along the top of layer Nlayer. It
    ''' closes the line with a point at MyI.Right, then splits it at the wall so the line runs level
    ''' across the wall's width.
    ''' </summary>
    Sub DetermineLayerLines(ByRef MyS As Surface, ByVal IsAuto As Boolean, ByVal Nlayer As Integer, ByVal MyW As Wall, ByVal MyG As GraphSetting, ByRef MyI As ProjectInformation, ByVal MyB() As Boring)
        Dim Nb As Integer = MyB.GetUpperBound(0)
        Dim i, j, k As Integer
        Dim MyBB(Nb) As Boring, MyE As Boring
        For i = 1 To Nb
            MyBB(i) = MyB(i)
        Next

        If Nb > 1 Then
            For i = 1 To (Nb - 1)
                For j = (i + 1) To Nb
                    If MyBB(i).X > MyBB(j).X Then
                        MyE = MyBB(i) : MyBB(i) = MyBB(j) : MyBB(j) = MyE
                    End If
                Next j
            Next i
        End If

        'insert wall
        MyS.IsAuto = IsAuto
        Try
            k = 0 'previous number of points
            If MyS.IsAuto = True Then
                Dim MyC3 As Integer
                Dim N As Integer = 1 + Nb + (1 + 1) 'wall points
                ReDim MyS.Px(k), MyS.Pz(k)
                k = 0 : MyS.Px(k) = MyI.Left : MyS.Pz(k) = MyBB(1).EL(Nlayer)
                For i = 1 To Nb
                    If MyBB(i).X > MyI.Left And MyBB(i).X < MyI.Right Then
                        k = k + 1 : ReDim Preserve MyS.Px(k), MyS.Pz(k)
                        MyS.Px(k) = MyBB(i).X
                        MyS.Pz(k) = MyBB(i).EL(Nlayer)
                        MyC3 = i
                    End If
                Next

                ' The right end takes the elevation of the last boring that passed the range test;
                ' after the sort, that is the inside boring with the largest X.
                k = k + 1 : ReDim Preserve MyS.Px(k), MyS.Pz(k)
                MyS.Px(k) = MyI.Right
                MyS.Pz(k) = MyBB(MyC3).EL(Nlayer)

                ' Finds the segment whose half-open range [Px(i), Px(i+1)) contains the wall's X,
                ' shifts the later points up two slots and inserts W.X and W.X+W.W. Both new
                ' points get the elevation interpolated at W.X. Example: Px 0,10,30 and Pz 5,5,3
                ' with a wall at 15 of width 1 give Px 0,10,15,16,30 and Pz 5,5,4.5,4.5,3 (slope
                ' -0.1). Only the first matching segment is used, and a wall at or beyond the last
                ' point adds nothing.
                Dim A As Double
                N = (k + 2)
                For i = 0 To (k - 1)
                    If MyW.X >= MyS.Px(i) And MyW.X < MyS.Px(i + 1) Then
                        ReDim Preserve MyS.Px(N), MyS.Pz(N)
                        For j = N To (i + 3) Step -1
                            MyS.Px(j) = MyS.Px(j - 2)
                            MyS.Pz(j) = MyS.Pz(j - 2)
                        Next j
                        MyS.Px(i + 1) = MyW.X
                        MyS.Px(i + 2) = MyW.X + MyW.W

                        A = (MyS.Pz(i + 3) - MyS.Pz(i)) / (MyS.Px(i + 3) - MyS.Px(i))
                        MyS.Pz(i + 1) = MyS.Pz(i) + A * (MyS.Px(i + 1) - MyS.Px(i))
                        MyS.Pz(i + 2) = MyS.Pz(i + 1)
                        Exit For
                    End If
                Next i
            End If


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Fills MyS(1..Nlayers) with each layer's top line, taking the layer count from MyB(1), then
    ''' fills MyS(Nlayers+1) as a bottom line. ReDim Preserve keeps the surfaces already present,
    ''' and MyS(0) is not touched.
    ''' </summary>
    Sub DetermineLayers(ByRef MyS() As Surface, ByVal IsAuto As Boolean, ByVal MyW As Wall, ByVal MyG As GraphSetting, ByRef MyI As ProjectInformation, ByVal MyB() As Boring)
        Dim i, Nlayers As Integer

        Nlayers = MyB(1).Nlayers
        ReDim Preserve MyS(Nlayers + 1)
        'bottom
        ReDim Preserve MyS(Nlayers + 1)
        For i = 1 To Nlayers
            DetermineLayerLines(MyS(i), True, i, MyW, MyG, MyI, MyB)
        Next i
        ' The bottom line reuses the last layer's computation, so it gets the same X points, wall
        ' pair included. Every elevation is then set to MyI.Bottom.
        DetermineLayerLines(MyS(Nlayers + 1), True, Nlayers, MyW, MyG, MyI, MyB)
        For i = 0 To MyS(Nlayers + 1).Px.GetUpperBound(0)
            MyS(Nlayers + 1).Pz(i) = MyI.Bottom
        Next

    End Sub


    ''' <summary>
    ''' Prints each boring from index 1 as a two-column table of layer-top elevations and soil names
    ''' under the boring name. Tables go side by side, and a new row starts when the next table
    ''' would pass x=700. Returns the vertical space used below MyYo: the final row offset plus the
    ''' block height plus 30.
    ''' </summary>
    Function PrintBoringTable(ByVal MyB() As Boring, ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs) As Integer
        Dim myPen As System.Drawing.Pen
        Dim MyBlockHeight As Single

        Dim Nb As Integer = MyB.GetUpperBound(0)
        Dim NmyL, ib, il, ilg As Integer

        Dim Zt As Single
        Dim Xt2 As Integer
        Dim X, Y As Single

        Dim MyFontSize As Integer = 14

        Dim Zo As Double = MyYo : Dim Xo As Double = MyXo

        Dim MyFontTitle As New System.Drawing.Font("Arial", MyFontSize, System.Drawing.FontStyle.Bold)
        myPen = New System.Drawing.Pen(System.Drawing.Color.Black)
        Dim myBrush_Black As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim Xb, Zb As Single
        Dim XB2 As Int32

        Dim MyT(2, 2) As String
        Dim MyTall(7) As Integer

        Zt = Zo
        XB2 = Xo
        For ib = 1 To Nb
            NmyL = MyB(ib).Nlayers
            ReDim MyT(2, NmyL + 1)
            MyT(1, 0) = "Elev." : MyT(2, 0) = "Soil Type"

            ' Column widths are the header length at 5 px per character plus 15: "Elev." gives 40
            ' and "Soil Type" gives 60. MyTall(0) is never assigned, so it stays 0 and adds no
            ' offset.
            MyTall(1) = MyT(1, 0).Length * 5 + 15
            MyTall(2) = MyT(2, 0).Length * 5 + 15

            ' Unit row: English shows feet and any higher enum value shows metres.
            Select Case DesignSections(0).MyInfo.UnitSystem
                Case UnitSystemEnum.English
                    MyT(1, 1) = " ft "
                    MyT(2, 1) = "  "
                Case Is > UnitSystemEnum.English
                    MyT(1, 1) = " m "
                    MyT(2, 1) = "  "
            End Select

            ' Row il+1 holds layer il; rows 0 and 1 are the header and unit rows. Elevations
            ' become text by implicit conversion.
            For il = 1 To MyB(ib).Nlayers
                MyT(1, il + 1) = MyB(ib).EL(il)
                MyT(2, il + 1) = MyB(ib).LayerName(il)
            Next il

            ' A table needs 100 px (40 + 60). When it would pass 700, x returns to Xo and y drops
            ' by the previous row's block height plus 45. With Xo 50, tables start at 50, 170,
            ' 290, 410 and 530, so five fit in a row.
            If (((XB2 + MyTall(1) + MyTall(2)) > 700)) Then
                XB2 = Xo
                Zo = Zo + MyBlockHeight + 45
                MyBlockHeight = 40 + (NmyL - 1) * 25
            End If

            ' Each font is disposed before its replacement is created, so only one is alive at a
            ' time; the last one is disposed after the loop.
            MyFontTitle.Dispose()
            MyFontTitle = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Bold)
            Xt2 = (XB2 + MyTall(0))
            ev.Graphics.DrawString(MyB(ib).Name, MyFontTitle, myBrush_Black, Xt2, Zo)

            ' Each column gets a 40 px header box with the label at Zo+30 and the unit at Zo+45.
            ' Then comes one 20 px box per layer, starting at Zo+60, with text centered by
            ' estimating 2.5 or 3 px per character.
            For il = 1 To 2
                Xb = MyTall(il) : Zb = 40
                ' XB2 advances by the previous column's width, 0 before the first column and 40
                ' before the second.
                XB2 = XB2 + MyTall(il - 1)
                X = XB2 : Zt = (Zo + 20)
                ev.Graphics.DrawRectangle(myPen, X, Zt, Xb, Zb)

                MyFontTitle.Dispose()
                MyFontTitle = New System.Drawing.Font("Times New Roman", 8, System.Drawing.FontStyle.Italic)
                Xt2 = (X + Xb / 2 - MyT(il, 0).Length * 2.5)
                ev.Graphics.DrawString(MyT(il, 0), MyFontTitle, myBrush_Black, Xt2, Zo + 30)
                MyFontTitle.Dispose()
                MyFontTitle = New System.Drawing.Font("Times New Roman", 8, System.Drawing.FontStyle.Regular)
                Xt2 = (X + Xb / 2 - MyT(il, 1).Length * 2.5)
                ev.Graphics.DrawString(MyT(il, 1), MyFontTitle, myBrush_Black, Xt2, Zo + 45)

                For ilg = 2 To MyB(ib).Nlayers + 1
                    Y = Zt + Zb + 20 * (ilg - 2)
                    ev.Graphics.DrawRectangle(myPen, X, Y, Xb, 20)

                    Xt2 = CInt(X + Xb / 2 - MyT(il, ilg).Length * 3)
                    ev.Graphics.DrawString(MyT(il, ilg), MyFontTitle, myBrush_Black, Xt2, Y + 5)
                Next
            Next il

            ' Adding the soil column width and a 20 px gap puts the next table 120 px to the
            ' right. The row's block height is the largest 40+(layers-1)*30 seen so far.
            XB2 = XB2 + MyTall(2) + 20
            MyBlockHeight = Math.Max(MyBlockHeight, 40 + (NmyL - 1) * 30)
        Next ib
        MyFontTitle.Dispose()
        myPen.Dispose()
        myBrush_Black.Dispose()
        ' For a single row holding a 4-layer boring, Zo is unchanged and MyBlockHeight is 130, so
        ' the function returns 160.
        Return Zo - MyYo + MyBlockHeight + 30
    End Function


End Module
