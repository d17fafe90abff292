' Holds the module-wide borings list (plus a Clusters list) and routines that reset, initialise,
' renumber and draw borings. Boring arrays and each boring's per-layer arrays (EL, Layers,
' LayerName, Ko, OCR) are 1-based, with index 0 left unused, and the layer arrays are sized to
' Nlayers. Layers refer to soils by index into Soils, so after the soil list is reordered or
' shrunk, UpdateBoringsforNewSoils remaps or drops layers so those indices point at the right
' soils again. DrawBoringSection then reads soil colour, strength and stiffness through the same
' indices. The default layer of every freshly set-up boring uses Soils(1), so at least one soil
' must exist beforehand.
Partial Module ModBorings
    ''' <summary>
    ''' Count of borings in use; ResetBorings keeps it equal to the upper bound of Borings, since
    ''' slot 0 is not used.
    ''' </summary>
    Public Nborings As Integer
    Public Borings() As Boring

    Public Clusters() As Cluster

    ''' <summary>
    ''' Shrinks the project to a single default boring with one layer of soil 1 whose top is at
    ''' elevation 100. Nborings is 1 here, so it also serves as the layer upper bound in the ReDim
    ''' lines, and Preserve keeps any data at index 1 until the assignments below overwrite it.
    ''' </summary>
    Public Sub ResetBorings()
        Nborings = 1
        ReDim Preserve Borings(Nborings)
        ReDim Preserve Borings(1).Layers(Nborings)
        ReDim Preserve Borings(1).EL(Nborings)
        ReDim Preserve Borings(1).Ko(Nborings)
        ReDim Preserve Borings(1).OCR(Nborings)
        ReDim Preserve Borings(1).LayerName(Nborings)

        Borings(1).Name = "Boring 1"
        Borings(1).X = -50
        Borings(1).Y = 0
        Borings(1).Z = 100
        Borings(1).EL(1) = 100
        Borings(1).Layers(1) = 1
        Borings(1).OCR(1) = 1
        Borings(1).Ko(1) = 0.5
        Borings(1).LayerName(1) = Soils(1).Name
        Borings(1).Nlayers = 1
    End Sub

    ''' <summary>
    ''' Resets the given boring to one layer of soil 1 (top at elevation 100, Ko 0.5, OCR 1) at X
    ''' -50, Y 0, Z 100 and names it from MyN, e.g. MyN 3 gives "Boring 3".
    ''' </summary>
    Public Sub SetNewBoring(MyBor As Boring, MyN As Integer)

        ReDim MyBor.EL(1)
        ReDim MyBor.Layers(1)
        ReDim MyBor.LayerName(1)
        ReDim MyBor.Ko(1)
        ReDim MyBor.OCR(1)

        MyBor.Name = "Boring " & MyN
        MyBor.X = -50
        MyBor.Y = 0
        MyBor.Z = 100
        MyBor.EL(1) = 100
        MyBor.Ko(1) = 0.5
        MyBor.OCR(1) = 1
        MyBor.Layers(1) = 1
        MyBor.Nlayers = 1
        MyBor.LayerName(1) = Soils(1).Name
    End Sub

    ''' <summary>
    ''' Same single-layer defaults as the overload above, but the boring's Name is left unchanged,
    ''' and ByRef hands the new arrays back to the caller's variable.
    ''' </summary>
    Public Sub SetNewBoring(ByRef MyBor As Boring)

        ReDim MyBor.EL(1)
        ReDim MyBor.Layers(1)
        ReDim MyBor.LayerName(1)
        ReDim MyBor.Ko(1)
        ReDim MyBor.OCR(1)

        MyBor.X = -50
        MyBor.Y = 0
        MyBor.Z = 100
        MyBor.EL(1) = 100
        MyBor.Ko(1) = 0.5
        MyBor.OCR(1) = 1
        MyBor.Layers(1) = 1
        MyBor.Nlayers = 1
        MyBor.LayerName(1) = Soils(1).Name
    End Sub
    ''' <summary>
    ''' OriginalSoilNumbers(j) holds the old number of the soil now at index j, so with
    ''' OriginalSoilNumbers(1) = 3 a layer of old type 3 becomes type 1. A layer whose old type has
    ''' no new index becomes soil 1 if it is the boring's only layer and is otherwise deleted;
    ''' afterwards every Ko is recomputed from the new soils.
    ''' </summary>
    Public Sub UpdateBoringsforNewSoils(OriginalSoilNumbers() As Integer)
        Dim TempStr As String = ""

        For NB = 1 To Nborings
2:
            ' Label 2 re-enters this loop after the top layer is deleted, so the For bound is read
            ' again from the reduced Nlayers and checking restarts at L = 1.
            For L = 1 To Borings(NB).Nlayers
                If L > Borings(NB).Nlayers Then Exit For
                Dim TyPE As Integer = Borings(NB).Layers(L)
                ' Linear search over the new soil indices in which the first match wins; GoTo 1
                ' skips the removal code for a matched layer.
                For j = 1 To Nsoils

                    If TyPE = OriginalSoilNumbers(j) Then
                        Borings(NB).Layers(L) = j
                        Borings(NB).LayerName(L) = Soils(j).Name
                        TempStr = TempStr & "Boring " & NB & " Layer " & L & ", Type= " & TyPE & "  matched to Orig. Soil Number " & OriginalSoilNumbers(j) & vbCrLf
                        GoTo 1
                    End If
                Next
                ' No match was found; a boring with only one layer cannot lose it, so that layer
                ' falls back to soil 1.
                If Borings(NB).Nlayers = 1 Then
                    Borings(NB).Layers(L) = 1
                    Borings(NB).LayerName(L) = Soils(1).Name

                    Borings(NB).Ko(L) = Soils(1).KoNC * Borings(NB).OCR(1) ^ Soils(1).nOCR
                    TempStr = TempStr & "Boring " & NB & " Layer " & L & ", Type= " & TyPE & "  replaced with soil type 1, 1 Layer only in boring." & vbCrLf
                ElseIf Borings(NB).Nlayers > 1 Then

                    If L > 1 Then


                        ' Shifts each layer below L up one slot in all five parallel arrays, then
                        ' trims them to the new Nlayers. For example, with 4 layers and L = 2,
                        ' slots 3 and 4 move to 2 and 3 and the arrays end at 3.
                        For j = L To Borings(NB).Nlayers - 1
                            Borings(NB).EL(j) = Borings(NB).EL(j + 1)
                            Borings(NB).Ko(j) = Borings(NB).Ko(j + 1)
                            Borings(NB).OCR(j) = Borings(NB).OCR(j + 1)
                            Borings(NB).Layers(j) = Borings(NB).Layers(j + 1)
                            Borings(NB).LayerName(j) = Borings(NB).LayerName(j + 1)
                        Next
                        Borings(NB).Nlayers = Borings(NB).Nlayers - 1

                        ReDim Preserve Borings(NB).EL(Borings(NB).Nlayers)
                        ReDim Preserve Borings(NB).OCR(Borings(NB).Nlayers)
                        ReDim Preserve Borings(NB).Ko(Borings(NB).Nlayers)
                        ReDim Preserve Borings(NB).Layers(Borings(NB).Nlayers)
                        ReDim Preserve Borings(NB).LayerName(Borings(NB).Nlayers)

                        TempStr = TempStr & "Boring " & NB & " Layer " & L & ", Type= " & TyPE & "  DELETED: Layer type does not exist i.e" & vbCrLf
                        ' Steps back so the layer now shifted into position L is checked next. The
                        ' For bound was fixed when the loop began and Nlayers has just shrunk, so
                        ' the check at the top of the loop stops once L passes Nlayers.
                        L = L - 1
                        GoTo 1

                    ElseIf L = 1 Then

                        ' The next layer is about to become the top one, so it first takes the
                        ' deleted layer's top elevation and the boring still starts at the same
                        ' level; EL = 100, 95, 90 ends as EL = 100, 90.
                        Borings(NB).EL(2) = Borings(NB).EL(1)
                        For j = L To Borings(NB).Nlayers - 1
                            Borings(NB).EL(j) = Borings(NB).EL(j + 1)
                            Borings(NB).Ko(j) = Borings(NB).Ko(j + 1)
                            Borings(NB).OCR(j) = Borings(NB).OCR(j + 1)
                            Borings(NB).Layers(j) = Borings(NB).Layers(j + 1)
                            Borings(NB).LayerName(j) = Borings(NB).LayerName(j + 1)
                        Next
                        Borings(NB).Nlayers = Borings(NB).Nlayers - 1

                        ReDim Preserve Borings(NB).EL(Borings(NB).Nlayers)
                        ReDim Preserve Borings(NB).Ko(Borings(NB).Nlayers)
                        ReDim Preserve Borings(NB).OCR(Borings(NB).Nlayers)
                        ReDim Preserve Borings(NB).Layers(Borings(NB).Nlayers)
                        ReDim Preserve Borings(NB).LayerName(Borings(NB).Nlayers)

                        TempStr = TempStr & "Boring " & NB & " Layer " & L & ", Type= " & TyPE & "  DELETED TOP MOST LAYER, CHANGED LAYER 2 ELEV." & vbCrLf
                        ' No layer before L = 1 has been remapped yet, so restarting the whole
                        ' layer loop loses no work.
                        GoTo 2

                    End If


                End If
1:
            Next
            ' Ko of each remaining layer is rebuilt as its soil's KoNC times OCR raised to nOCR;
            ' e.g. KoNC 0.5, OCR 4 and nOCR 0.5 give 0.5 * 2 = 1.0. The bound comes from the
            ' trimmed Layers array.
            For j = 1 To Borings(NB).Layers.GetUpperBound(0)
                Borings(NB).Ko(j) = Soils(Borings(NB).Layers(j)).KoNC * Borings(NB).OCR(j) ^ Soils(Borings(NB).Layers(j)).nOCR
            Next



        Next

    End Sub
    ''' <summary>
    ''' Draws one boring as a 10-pixel-wide coloured column at screen x Xo, one rectangle per layer,
    ''' labelled with the boring name, soil names, drainage tags and, optionally, strength,
    ''' stiffness and soil-change text. Elevations map to pixels as Yo + (Ymax - EL) * ScaleY, so
    ''' higher ground sits nearer the top. Nothing is drawn unless MyG.ReverseY is True, and MyN
    ''' selects the stage in DS whose analysis mode decides the drainage labels.
    ''' </summary>
    Public Sub DrawBoringSection(ByRef g As System.Drawing.Graphics, MyB As Boring, MyG As GraphSetting, Xo As Double, Yo As Double, MyN As Integer, ByRef DS As DesignSection, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFont As Font, ByRef MyFontC As Font)


        Dim myPen As New System.Drawing.Pen(Color.Black)
        myPen.Width = 1
        Dim mysolidbrush As New System.Drawing.SolidBrush(Color.Black)
        Dim mysolidbrush2 As New System.Drawing.SolidBrush(Color.Black)

        Dim sx As Double = MyG.ScaleX
        Dim sy As Double = MyG.ScaleY
        Dim nl As Integer = MyB.Nlayers

        Dim x1, x2, y1, y2 As Integer
        Dim dy As Integer
        Dim w As Integer = 10

        Dim TempStr, tempStr2 As String


        If MyG.ReverseY = True Then


            x1 = CInt(Xo)
            y1 = CInt(Yo - (MyG.Ymax - MyB.EL(1)) * sy)
            ' Pixel y of the plot bottom at Ymin; the deepest layer is stretched down to it.
            y2 = CInt(Math.Abs(MyG.Ymax - MyG.Ymin) * sy + Yo)

            TempStr = MyB.Name
            Dim MyElev As Integer = CInt(Yo + (MyG.Ymax - MyB.EL(1)) * sy)

            ' Centres the name roughly by allowing about 2.8 pixels per character and places it 15
            ' pixels above the top of layer 1.
            g.DrawString(TempStr, MyFont, mysolidbrush2, CSng(x1 + w / 2 - TempStr.Length * 2.8), CSng(MyElev - 15))

            For i = 1 To nl

                y1 = CInt(Yo + (MyG.Ymax - MyB.EL(i)) * sy)


                mysolidbrush.Color = MODsoils.Soils(MyB.Layers(i)).Color
                If ShowTransparentB = True Then
                    ' Replaces only the alpha with TranLevel and keeps the soil's RGB colour.
                    mysolidbrush.Color = Color.FromArgb(TranLevel, mysolidbrush.Color.R, mysolidbrush.Color.G, mysolidbrush.Color.B)
                End If
                If i < nl Then
                    ' Layer height is thickness times ScaleY, clipped at Ymin when the layer
                    ' crosses the plot bottom: EL 100 over 95 with ScaleY 10 gives 50 px, or 30 px
                    ' with Ymin 97. Negative heights become 0.
                    dy = CInt(Math.Max(0, (MyB.EL(i) - MyB.EL(i + 1)) * sy))
                    If MyB.EL(i) > MyG.Ymin And MyB.EL(i + 1) < MyG.Ymin Then dy = CInt(Math.Max(0, (MyB.EL(i) - MyG.Ymin) * sy))
                Else
                    dy = Math.Max(0, y2 - y1)
                End If
                ' Layers whose top lies below Ymin are skipped entirely.
                If MyB.EL(i) < MyG.Ymin Then Continue For


                g.FillRectangle(mysolidbrush, x1, y1, w, dy)

                g.DrawRectangle(myPen, x1, y1, w, dy)

                tempStr2 = ""
                If MODsoils.Soils(MyB.Layers(i)).IsClay = True Then
                    ' Mode 0 tags clays as drained and mode 1 as undrained, while mode 2 follows
                    ' each soil's own IsUndrained flag; non-clay layers get no tag.
                    Select Case DS.Stages(MyN).UndrainedAnalysis
                        Case 0
                            tempStr2 = " (DR.)"
                        Case 1
                            tempStr2 = " (UND.)"
                        Case 2
                            tempStr2 = " (DR.)"
                            If MODsoils.Soils(MyB.Layers(i)).IsUndrained = True Then tempStr2 = " (UND.)"
                    End Select
                End If

                TempStr = MyB.LayerName(i) & tempStr2
                g.DrawString(TempStr, MyFont, mysolidbrush2, CSng(x1 + w / 2 - TempStr.Length * 3), CSng(y1 + dy / 2 - 4))
                If Show_Soil_CF = True Then

                    ' Non-clay soils show c rounded to 0 decimals and friction rounded to 2. The
                    ' clay cases below take unrounded values instead and set friction to 0
                    ' wherever Su is shown in place of c.
                    Dim cc As Double = Math.Round(MODsoils.Soils(MyB.Layers(i)).c, 0)
                    Dim Fr As Double = Math.Round(MODsoils.Soils(MyB.Layers(i)).FR, 2)
                    tempStr2 = "c= "
                    If MODsoils.Soils(MyB.Layers(i)).IsClay = True Then

                        Select Case DS.Stages(MyN).UndrainedAnalysis
                            Case 0
                                tempStr2 = "c'= "
                                cc = MODsoils.Soils(MyB.Layers(i)).c
                                Fr = MODsoils.Soils(MyB.Layers(i)).FR
                            Case 1
                                tempStr2 = "Su="
                                cc = MODsoils.Soils(MyB.Layers(i)).Su
                                Fr = 0
                            Case 2
                                tempStr2 = "c'= "
                                If MODsoils.Soils(MyB.Layers(i)).IsUndrained = True Then
                                    tempStr2 = "Su"
                                    cc = MODsoils.Soils(MyB.Layers(i)).Su
                                    Fr = 0
                                End If
                        End Select
                    End If

                    TempStr = "gt= " & Math.Round(MODsoils.Soils(MyB.Layers(i)).gt, 3) & " " & DS.ProjectInfo.UnitDS & ", " & tempStr2 & Math.Round(cc, 0) & " " & DS.ProjectInfo.UnitC

                    ' LangNumber 1 switches the angle unit text to grad; every other value uses
                    ' deg.
                    If LangNumber <> 1 Then

                        TempStr = TempStr & ", Fr= " & Fr & " deg"
                    Else
                        TempStr = TempStr & ", Fr= " & Fr & " grad"
                    End If

                    g.DrawString(TempStr, MyFontC, mysolidbrush2, CSng(x1 + w / 2 - TempStr.Length * 2.5), CSng(y1 + 10 + dy / 2 - 4))
                    ' The stiffness line sits one font size plus 4 pixels below the strength line,
                    ' and its content depends on the soil Model number; a Model outside 0 to 3
                    ' leaves a single space.
                    If Show_Soil_CF = True And DS.Stages(0).UseSprings = True Then

                        tempStr2 = " "
                        Select Case MODsoils.Soils(MyB.Layers(i)).Model

                            Case 0
                                tempStr2 = "E= " & Math.Round(MODsoils.Soils(MyB.Layers(i)).E, 0) & " " & DS.ProjectInfo.UnitS & ", Eur= " & Math.Round(MODsoils.Soils(MyB.Layers(i)).Eur, 0) & " " & DS.ProjectInfo.UnitS

                            Case 1
                                tempStr2 = "E= " & Math.Round(MODsoils.Soils(MyB.Layers(i)).E, 0) & " " & DS.ProjectInfo.UnitS & ", Eur=" & Math.Round(MODsoils.Soils(MyB.Layers(i)).Eur, 0) & " e= " & Math.Round(MODsoils.Soils(MyB.Layers(i)).m, 3)

                            Case 2
                                tempStr2 = "kvc= " & Math.Round(MODsoils.Soils(MyB.Layers(i)).f, 0) & " " & DS.ProjectInfo.UnitF & "/" & DS.ProjectInfo.UnitL & "3, " & "kur= " & Math.Round(MODsoils.Soils(MyB.Layers(i)).kur, 0) & " " & DS.ProjectInfo.UnitF & "/" & DS.ProjectInfo.UnitL & "3"
                            Case 3
                                tempStr2 = "Eu= " & Math.Round(MODsoils.Soils(MyB.Layers(i)).Eu, 0) & " " & DS.ProjectInfo.UnitS

                        End Select

                        g.DrawString(tempStr2, MyFontC, mysolidbrush2, CSng(x1 + w / 2 - tempStr2.Length * 2.5), CSng(y1 + 10 + dy / 2 - 4 + MyFontC.Size + 4))
                    End If
                    ' Any exception while building the soil-change text is swallowed, so the rest
                    ' of the boring still draws; non-empty text goes 100 pixels right of the
                    ' column at the layer top.
                    Try

                        TempStr = MOD_PARATIE.RETURN_SoilChangeString(DS.Soil_Changes, MyB.Layers(i), MyN, MODprojectInfo.GeneralInfo.UnitSystem, MODsoils.Soils, i, MyB)
                        If TempStr <> "" Then
                            g.DrawString(TempStr, MyFontC, mysolidbrush2, CSng(x1 + 100), CSng(y1 + 2))
                        End If
                    Catch ex As Exception

                    End Try




                End If
            Next

        End If

        ' Only the pen and brushes created here are disposed; g and the fonts stay with the
        ' caller.
        myPen.Dispose()
        mysolidbrush.Dispose()
        mysolidbrush2.Dispose()

    End Sub


End Module
