' Draws a boring as a column of soil-coloured layer boxes on a printed page, converts borings to
' and from delimited text, remaps the soil numbers of layer lines after the soil list changes, and
' defines SurfaceLine, a polyline of points with per-stage soil indices and properties.
' SurfaceLine lines are built from the left, right and optional right-wall surface X coordinates
' of a design-section stage, at a fixed elevation, at water levels, tilted by an angle through a
' base point, or from X/Y arrays. BoringToString and StringToBoring use the same field order and
' separators, so text written by one is read back by the other. Per-stage arrays are kept aligned
' by AddStage, RemoveStage and CopyStageParameters.
Option Strict Off
Option Explicit On

Partial Module ModBorings

    ''' <summary>
    ''' Draws only when MyG.ReverseY is set; otherwise it just disposes its drawing objects. Depths
    ''' map to page Y as Yo + (Ymax - EL) * VSC, so higher elevations sit nearer the top of the
    ''' page.
    ''' </summary>
    Public Function PrintBoringSection(ByVal IsAuto As Boolean, ByVal MyB As Boring, ByVal MyG As GraphSetting, ByVal Xo As Double, ByVal Yo As Double, ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByVal MyN As Integer, ByRef DS As DesignSection) As Integer


        Dim g As Graphics = ev.Graphics

        Dim TempPen As New Pen(Color.Black)
        TempPen.Width = 1

        Dim TmpFont As New Font("Arial", 8, FontStyle.Regular)
        Dim TempSolidBrush1 As New SolidBrush(Color.Black)
        Dim TempSolidBrush2 As New SolidBrush(Color.Black)
        Dim TmpStr As String

        Dim HSC As Double = MyG.ScaleX
        Dim VSC As Double = MyG.ScaleY

        Dim i, N, Xi, Xf, Yi, Yf, W, H, Zlim As Integer
        Dim ColIdBar As Integer
        Dim ColIntervals As Integer
        Dim Cf As Double
        Dim MyType As Integer

        N = MyB.Nlayers

        Dim BL As Integer
        Dim WHeight As Integer = 10

        If IsAuto Then
            ' In auto mode the scales fit the graph range into the page, leaving 40 px
            ' horizontally and 50 px vertically. For example, a width of 440 and an X range of 20
            ' give 20 px per unit.
            HSC = (MyWidth - 40) / Math.Abs(MyG.Xmax - MyG.Xmin)
            VSC = (MyHeight - 50) / Math.Abs(MyG.Ymax - MyG.Ymin)
        Else
            HSC = MyG.ScaleX
            VSC = MyG.ScaleY
        End If

        If MyG.ReverseY Then
            ' Yf is the page Y of the first layer top. With Ymax = 10, EL(1) = 8 and VSC = 20, it
            ' is Yo + 40, and the boring name is drawn 15 px above it.
            Yf = Yo + (MyG.Ymax - MyB.EL(1)) * VSC
            Yi = Yo + (MyG.Ymax - MyG.Ymin) * VSC
            ' Yi is the bottom of the column, never higher than 10 px above the bottom of the
            ' drawing area. The last layer is stretched down to it.
            Yi = CInt(Math.Max(CDbl(Yi), Yo + MyHeight - 10))

            Xi = Xo

            TmpStr = MyB.Name
            ' Subtracting about 2.8 px per character roughly centres the 8-point text over the 10
            ' px wide column.
            g.DrawString(TmpStr, TmpFont, TempSolidBrush2, CSng(Xi + WHeight / 2 - TmpStr.Length * 2.8), CSng(Yf - 15))

            For i = 1 To N

                Yf = Yo + (MyG.Ymax - MyB.EL(i)) * VSC
                ' Layers(i) holds the soil number of layer i, which indexes MODsoils.Soils for the
                ' fill colour and the label values.
                TempSolidBrush1.Color = MODsoils.Soils(MyB.Layers(i)).Color
                If i < N Then
                    ' Box height is the drop to the next layer top, clamped at zero. A layer that
                    ' crosses Ymin is cut there. With EL(i) = 2, EL(i+1) = -5, Ymin = 0 and VSC =
                    ' 20, BL is 40 instead of 140.
                    BL = CInt(Math.Max(0.0#, (MyB.EL(i) - MyB.EL(i + 1)) * VSC))
                    If MyB.EL(i) > MyG.Ymin And MyB.EL(i + 1) < MyG.Ymin Then
                        BL = CInt(Math.Max(0.0#, (MyB.EL(i) - MyG.Ymin) * VSC))
                    End If
                Else
                    ' The last layer has no layer below it, so it fills down to the column bottom
                    ' Yi.
                    BL = Math.Max(0, Yi - Yf)
                End If

                ' Layers whose top lies below the graph minimum are skipped after BL is computed,
                ' so nothing is drawn for them.
                If MyB.EL(i) < MyG.Ymin Then Continue For

                g.FillRectangle(TempSolidBrush1, Xi, Yf, WHeight, BL)
                g.DrawRectangle(TempPen, Xi, Yf, WHeight, BL)

                TmpStr = MyB.LayerName(i)
                g.DrawString(TmpStr, TmpFont, TempSolidBrush2, CSng(Xi + WHeight / 2 - CDbl(TmpStr.Length * 3)), CSng(Yf + BL / 2 - 4))

                If Show_Soil_CF Then
                    ' Non-clay layers show c and FR rounded to 0 and 2 decimals. The clay cases
                    ' below replace these values depending on the stage's undrained setting.
                    Dim Cu As Double = Math.Round(MODsoils.Soils(MyB.Layers(i)).c, 0)
                    Dim FRu As Double = Math.Round(MODsoils.Soils(MyB.Layers(i)).FR, 2)
                    Dim TmpStr2 As String = "c= "
                    If MODsoils.Soils(MyB.Layers(i)).IsClay Then
                        ' Clay label: 0 shows effective c' and friction; 1 shows Su with zero
                        ' friction; 2 shows Su and zero friction for undrained clay, c' otherwise.
                        ' Non-clay layers keep c and FR rounded.
                        Select Case DS.Stages(MyN).UndrainedAnalysis
                            Case 0
                                TmpStr2 = "c'= "
                                Cu = MODsoils.Soils(MyB.Layers(i)).c
                                FRu = MODsoils.Soils(MyB.Layers(i)).FR
                            Case 1
                                TmpStr2 = "Su="
                                Cu = MODsoils.Soils(MyB.Layers(i)).Su
                                FRu = 0
                            Case 2
                                TmpStr2 = "c'= "
                                If MODsoils.Soils(MyB.Layers(i)).IsUndrained Then
                                    TmpStr2 = "Su"
                                    Cu = MODsoils.Soils(MyB.Layers(i)).Su
                                    FRu = 0
                                End If

                        End Select
                    End If

                    ' Cu is rounded to whole units again here, so the unrounded clay values from
                    ' case 0 are also shown as integers. For example, gt = 18.1234 is printed as
                    ' 18.123.
                    TmpStr = "gt= " & CStr(Math.Round(MODsoils.Soils(MyB.Layers(i)).gt, 3)) & " " & DS.ProjectInfo.UnitDS & ", " & TmpStr2 & CStr(Math.Round(Cu, 0)) & " " & DS.ProjectInfo.UnitC
                    TmpStr = TmpStr & ", Fr= " & CStr(Math.Round(FRu, 2)) & " deg"

                    ' The strength line goes 10 px below the layer name, centred with a narrower
                    ' 2.5 px per-character estimate.
                    g.DrawString(TmpStr, TmpFont, TempSolidBrush2, CSng(Xi + WHeight / 2 - CDbl(TmpStr.Length * 2.5)), CSng(Yf + 10 + BL / 2 - 4))
                End If

            Next
        End If

        ' Pen, font and brushes are created locally, so they are disposed before returning.
        TempPen.Dispose()
        TmpFont.Dispose()
        TempSolidBrush1.Dispose()
        TempSolidBrush2.Dispose()

    End Function

    ''' <summary>
    ''' Appends to e rather than replacing it, so several borings can be written into one string. A
    ''' header line holds name, X, Y, Z and layer count, followed by one line per layer: elevation,
    ''' soil number, layer name, Ko and OCR. With DIVS = ";" a header might read B1;0;0;10;2.
    ''' </summary>
    Sub BoringToString(ByRef e As String, ByRef B As Boring, ByRef DIVS As String)

        Dim i As Integer

        ' The layer count on the header line tells StringToBoring how many layer lines follow.
        e = e & B.Name & DIVS & CStr(B.X) & DIVS & CStr(B.Y) & DIVS & CStr(B.Z) & DIVS & CStr(B.Nlayers) & vbCrLf

        For i = 1 To B.Nlayers

            e = e & CStr(B.EL(i)) & DIVS & CStr(B.Layers(i)) & DIVS & B.LayerName(i) & DIVS

            e = e & CStr(B.Ko(i)) & DIVS & CStr(B.OCR(i))

            e = e & vbCrLf
        Next i

    End Sub
    ''' <summary>
    ''' Reads one boring starting at index nST, in the layout BoringToString writes, and returns the
    ''' index just past its last line. The caller can pass that value back as nST to read the next
    ''' boring from the same string.
    ''' </summary>
    Function StringToBoring(ByRef e As String, ByVal nST As Integer, ByRef B As Boring, ByRef DIVS As String) As Integer
        Dim temp As String
        Dim t As Integer
        Dim tStr As String
        Dim EndOfLine As Object
        Dim i As Integer
        ' EndOfLine is the index of the last character of the whole string and is passed to every
        ' field read.
        EndOfLine = CObj(e.Length - 1)
        t = nST
        B.Name = GetTextToChar(e, t, EndOfLine, DIVS, True)
        tStr = B.Name.ToString
        ' The cursor moves past each field by the length of the stored value turned back into
        ' text, plus one for the separator. This lines up when the field was written with CStr, as
        ' BoringToString does.
        t = t + tStr.Length + 1
        B.X = GetTextToChar(e, t, EndOfLine, DIVS, True)
        tStr = B.X.ToString
        t = t + tStr.Length + 1
        B.Y = GetTextToChar(e, t, EndOfLine, DIVS, True)
        tStr = B.Y.ToString
        t = t + tStr.Length + 1
        B.Z = GetTextToChar(e, t, EndOfLine, DIVS, True)
        tStr = B.Z.ToString
        t = t + tStr.Length + 1
        B.Nlayers = GetTextToChar(e, t, EndOfLine, vbCrLf, True)
        tStr = B.Nlayers.ToString
        ' The layer count ends the header line, so the cursor skips two characters for vbCrLf
        ' instead of one separator.
        t = t + tStr.Length + 2
        Dim B_Nlayers As Integer = B.Nlayers

        ' Arrays are sized to Nlayers and used from index 1, so element 0 is left unused, matching
        ' the 1-based loops in the printing and writing code.
        ReDim Preserve B.EL(B_Nlayers)
        ReDim Preserve B.Layers(B_Nlayers)
        ReDim Preserve B.LayerName(B_Nlayers)
        ReDim Preserve B.Ko(B_Nlayers)
        ReDim Preserve B.OCR(B_Nlayers)

        For i = 1 To B.Nlayers

            temp = GetTextToChar(e, t, EndOfLine, DIVS, True)
            ' The field text is assigned straight into the numeric array and converted implicitly,
            ' which Option Strict Off allows. temp keeps the raw text for the cursor step.
            B.EL(i) = temp
            tStr = temp.ToString
            t = t + tStr.Length + 1

            temp = GetTextToChar(e, t, EndOfLine, DIVS, True)
            B.Layers(i) = temp
            tStr = temp.ToString
            t = t + tStr.Length + 1

            B.LayerName(i) = GetTextToChar(e, t, EndOfLine, DIVS, True)
            tStr = B.LayerName(i).ToString
            t = t + tStr.Length + 1


            B.Ko(i) = GetTextToChar(e, t, EndOfLine, DIVS, True)
            tStr = B.Ko(i).ToString
            t = t + tStr.Length + 1

            ' OCR is the last field of a layer line, so it is read up to vbCrLf and the cursor
            ' advances by two.
            B.OCR(i) = GetTextToChar(e, t, EndOfLine, vbCrLf, True)
            tStr = B.OCR(i).ToString
            t = t + tStr.Length + 2

        Next i

        StringToBoring = t
    End Function

    ''' <summary>
    ''' OriginalSoilNumbers(k) holds the old soil number now stored at position k of MODsoils.Soils.
    ''' Each layer line's Index is changed to the first k whose old number matches it. For example,
    ''' if OriginalSoilNumbers(3) = 5, a line with Index 5 becomes 3. Lines with no match are set to
    ''' soil 1.
    ''' </summary>
    Sub UpdateLayerLinesforNewSoils(ByVal OriginalSoilNumbers() As Integer, ByRef DS() As DesignSection)

        Dim i, j, k As Integer
        Dim StrM As String = ""
        Dim StId As Integer

        For i = 0 To DS.GetUpperBound(0)
            With DS(i)

                ' Sections without layer lines are passed over.
                If Not .LayerLines Is Nothing Then
                    For j = 0 To .LayerLines.GetUpperBound(0)

                        StId = .LayerLines(j).Index
                        ' The search starts at 1, so soil slot 0 is never chosen as a match.
                        For k = 1 To MODsoils.Soils.GetUpperBound(0)

                            If StId = OriginalSoilNumbers(k) Then
                                .LayerLines(j).Index = k
                                StrM += "DS " & i & " Layer line " & j & ", Type= " & StId & "  matched to Orig. Soil Number " & OriginalSoilNumbers(k) & vbCrLf
                                ' A match jumps past the fallback, so only unmatched lines are
                                ' reset to soil 1.
                                GoTo EndOfSl
                            End If
                        Next k

                        .LayerLines(j).Index = 1
                        StrM += "DS" & i & " Layer line " & j & ", Type= " & StId & "  replaced with soil type 1, 1 Layer only." & vbCrLf

EndOfSl:
                    Next j
                End If
            End With
        Next

    End Sub


    Partial Public Class SurfaceLine

        Public MyName As String
        ''' <summary>
        ''' PT holds the line's vertices. The builders below fill them in stage-surface order: left,
        ''' then right, then right wall.
        ''' </summary>
        Public PT() As Dpoint
        Public DetectPath As MOD_NewDrawingFunctions.DetectionPath
        Public UseAllStages As Boolean

        Public Index As Integer
        ''' <summary>
        ''' IndexST holds one soil index per stage, next to the single Index used for all stages.
        ''' Property1 to Property3 are also per-stage arrays, moved together by the stage methods.
        ''' </summary>
        Public IndexST() As Integer

        Public ParametersUsed As Integer
        Public PropertyNames(2) As String
        Public Property1() As Double
        Public Property2() As Double
        Public Property3() As Double
        Public GeneralType As Integer
        Public OCR As Double

        Sub ResetElevation(ByVal NewEL As Double)

            ' If PT has never been allocated, the error handler simply leaves the line unchanged.
            On Error GoTo L0
            Dim i As Integer

            For i = 0 To PT.GetUpperBound(0)
                PT(i).Y = NewEL
            Next i
L0:
        End Sub
        ''' <summary>
        ''' Builds a flat line at NewEL that reuses the X coordinates of stage MyN's surfaces. For
        ''' example, with Sl = 2 and Sr = 3, NewN is 6: PT(0..2) come from the left surface and
        ''' PT(3..6) from the right. A right wall with Sw = 1 adds two more points, making NewN = 8.
        ''' </summary>
        Sub GenerateFromDS(ByRef DS As DesignSection, ByRef MyN As Integer, ByVal NewEL As Double)

            On Error GoTo L0
            Dim i As Integer
            Dim Sr As Integer
            Dim Sl As Integer
            Dim Sw As Integer
            Dim NewN As Integer
            Dim t As Integer

            Sl = DS.Stages(MyN).SurfaceL.GetUpperBound(0)
            Sr = DS.Stages(MyN).SurfaceR.GetUpperBound(0)

            NewN = Sl + 1 + Sr

            If DS.UseRightWall Then
                Sw = DS.StagesR(MyN).SurfaceR.GetUpperBound(0)
                NewN = NewN + Sw + 1
            End If

            ReDim PT(NewN)

            For i = 0 To Sl
                PT(i).X = DS.Stages(MyN).SurfaceL(i).X
                PT(i).Y = NewEL
            Next i

            t = Sl + 1

            ' i - t turns the output index back into a 0-based index of the right surface.
            For i = t To Sl + 1 + Sr
                PT(i).X = DS.Stages(MyN).SurfaceR(i - t).X
                PT(i).Y = NewEL
            Next i

            ' Right-wall points are copied only when that surface has more than one point. Without
            ' a right wall, Sw stays 0 and this block is skipped.
            If Sw > 0 Then
                ' t = Sl + Sr + 2 is the first slot after the left and right points.
                t = Sr + Sl + 1 + 1
                For i = t To NewN
                    PT(i).X = DS.StagesR(MyN).SurfaceR(i - t).X
                    PT(i).Y = NewEL
                Next i
            End If

            ' Called with the last stage index so the per-stage arrays follow the section's stage
            ' count. GeneralType is then set to 1.
            ResetPropertyNamesIndexST(DS.Stages.GetUpperBound(0))
            GeneralType = 1
            Exit Sub
L0:
        End Sub
        ''' <summary>
        ''' Same layout as the flat version, but it fills MEL's points and then tilts them about
        ''' Xbase by Angle. The stage arrays and GeneralType are reset on Me, so callers pass Me as
        ''' MEL when both should change, as GenerateFromDSAndBorings does.
        ''' </summary>
        Sub GenerateFromDS(ByRef DS As DesignSection, ByRef MyN As Integer, ByVal NewEL As Double, ByRef Angle As Double, ByRef Xbase As Double, ByRef MEL As SurfaceLine)

            On Error GoTo L0
            Dim i As Integer
            Dim Sr As Integer
            Dim Sl As Integer
            Dim Sw As Integer
            Dim NewN As Integer
            Dim t As Integer

            Sl = DS.Stages(MyN).SurfaceL.GetUpperBound(0)
            Sr = DS.Stages(MyN).SurfaceR.GetUpperBound(0)

            NewN = Sl + 1 + Sr

            If DS.UseRightWall Then
                Sw = DS.StagesR(MyN).SurfaceR.GetUpperBound(0)
                NewN = NewN + Sw + 1
            End If

            ReDim MEL.PT(NewN)

            For i = 0 To Sl
                MEL.PT(i).X = DS.Stages(MyN).SurfaceL(i).X
                MEL.PT(i).Y = NewEL
            Next i

            t = Sl + 1

            For i = t To Sl + 1 + Sr
                MEL.PT(i).X = DS.Stages(MyN).SurfaceR(i - t).X
                MEL.PT(i).Y = NewEL
            Next i

            If Sw > 0 Then
                t = Sr + Sl + 1 + 1
                For i = t To NewN
                    MEL.PT(i).X = DS.StagesR(MyN).SurfaceR(i - t).X
                    MEL.PT(i).Y = NewEL
                Next i
            End If

            AllignToAngleFromPoint(MEL, Angle, Xbase, NewEL)

            ResetPropertyNamesIndexST(DS.Stages.GetUpperBound(0))
            GeneralType = 1
            Exit Sub
L0:
        End Sub
        ''' <summary>
        ''' Creates one layer line per boring layer. Layers is sized Nlayers with element 0 unused,
        ''' so n = Nlayers - 1 and line i takes layer i + 1. Each line starts at that layer's top
        ''' elevation, tilted by Angle through the boring's X. The soil index is copied to every
        ''' stage, and any existing layer lines are replaced.
        ''' </summary>
        Sub GenerateFromDSAndBorings(ByRef MyB As Boring, ByRef DS As DesignSection, ByRef MyN As Integer, ByRef Angle As Double, ByRef UseBoring As Boolean)


            On Error GoTo L0
            Dim i, n, j, k As Integer

            Dim Xb As Double = MyB.X
            Dim EL As Double

            n = MyB.Layers.GetUpperBound(0) - 1
            ReDim DS.LayerLines(n)

            k = DS.Stages.GetUpperBound(0)

            For i = 0 To n
                DS.LayerLines(i) = New SurfaceLine
                ReDim DS.LayerLines(i).IndexST(k)
                DS.LayerLines(i).MyName = MODsoils.Soils(MyB.Layers(i + 1)).Name

                DS.LayerLines(i).Index = MyB.Layers(i + 1)
                DS.LayerLines(i).UseAllStages = False
                DS.LayerLines(i).OCR = MyB.OCR(i + 1)

                ' The same soil index is copied to every stage, since UseAllStages is left False.
                For j = 0 To k
                    DS.LayerLines(i).IndexST(j) = DS.LayerLines(i).Index
                Next j

                EL = MyB.EL(i + 1)
                ' The new line is passed as both target and MEL, so its points, stage arrays and
                ' GeneralType are all set.
                DS.LayerLines(i).GenerateFromDS(DS, MyN, EL, Angle, Xb, DS.LayerLines(i))
            Next i
            Exit Sub
L0:
        End Sub

        Sub AllignToAngleFromPoint(ByRef MEL As SurfaceLine, ByRef Angle As Double, ByRef Xbase As Double, ByRef NewEL As Double)

            Dim i, nPT As Integer
            Dim AngleTan As Double

            ' Angle is in degrees. Each Y is NewEL plus the slope times the distance from Xbase.
            ' With Angle = 45, Xbase = 0 and NewEL = 5, a point at X = 2 gets Y = 7.
            AngleTan = Math.Tan(Angle * Math.PI / 180)

            On Error Resume Next
            nPT = MEL.PT.GetUpperBound(0)

            For i = 0 To nPT
                MEL.PT(i).Y = NewEL + AngleTan * (MEL.PT(i).X - Xbase)
            Next i

        End Sub

        ''' <summary>
        ''' Builds the water line for stage MyN from the same surface X coordinates. Left points
        ''' take Water(0).Z, right points take Water(0).Zexc, and right-wall points take
        ''' Water(1).Zexc.
        ''' </summary>
        Sub GenerateFromDSwater(ByRef DS As DesignSection, ByRef MyN As Integer)

            On Error GoTo L0
            Dim i As Integer
            Dim Sr As Integer
            Dim Sl As Integer
            Dim Sw As Integer
            Dim NewN As Integer
            Dim t As Integer
            Dim ZR, ZL, ZW As Double

            ZL = DS.Water(0).Z(MyN)
            ZR = DS.Water(0).Zexc(MyN)

            Sl = DS.Stages(MyN).SurfaceL.GetUpperBound(0)
            Sr = DS.Stages(MyN).SurfaceR.GetUpperBound(0)

            NewN = Sl + 1 + Sr

            If DS.UseRightWall Then
                ZW = DS.Water(1).Zexc(MyN)
                Sw = DS.StagesR(MyN).SurfaceR.GetUpperBound(0)
                NewN = NewN + Sw + 1
            End If

            ReDim PT(NewN)

            For i = 0 To Sl
                PT(i).X = DS.Stages(MyN).SurfaceL(i).X
                PT(i).Y = ZL
            Next i

            t = Sl + 1

            For i = t To Sl + 1 + Sr
                PT(i).X = DS.Stages(MyN).SurfaceR(i - t).X
                PT(i).Y = ZR
            Next i

            If Sw > 0 Then
                t = Sr + Sl + 1 + 1
                For i = t To NewN
                    PT(i).X = DS.StagesR(MyN).SurfaceR(i - t).X
                    PT(i).Y = ZW
                Next i
            End If

            UseAllStages = False
            ' Passed -1 here, whereas the soil-line builders pass the last stage index.
            ResetPropertyNamesIndexST(-1)
            Exit Sub
L0:

        End Sub
        ''' <summary>
        ''' Copies paired X/Y arrays, so Yval needs at least as many entries as Xval. Sort is then
        ''' called, and when UseXminXmax is set the line is stretched to cover Xmin..Xmax.
        ''' </summary>
        Sub GenerateFromXYvalues(ByRef Xval() As Double, ByRef Yval() As Double, ByRef UseXminXmax As Boolean, ByRef Xmin As Double, ByRef Xmax As Double)
            Dim i As Integer
            Dim N As Integer
            Dim Ztemp As Double

            N = Xval.GetUpperBound(0)
            ReDim PT(N)

            For i = 0 To N
                PT(i).X = Xval(i)
                PT(i).Y = Yval(i)
            Next i

            Sort()

            If UseXminXmax Then

                ' An end within 0.5 of the limit is moved onto it; a larger gap gets a new point
                ' carrying the end's Y. With Xmin = 0, a first X of 0.3 becomes 0, while a first X
                ' of 2 gains a point (0, Y0) in front.
                If PT(0).X > Xmin Then
                    If PT(0).X > Xmin + 0.5 Then
                        Ztemp = PT(0).Y
                        InsertPoint(Me, 0, Xmin, Ztemp)
                    Else
                        PT(0).X = Xmin
                    End If
                End If

                ' Re-read, because inserting at the start may have grown PT.
                N = PT.GetUpperBound(0)
                If PT(N).X < Xmax Then
                    If PT(N).X < Xmax - 0.5 Then
                        Ztemp = PT(N).Y
                        ReDim Preserve PT(N + 1)
                        PT(N + 1).X = Xmax
                        PT(N + 1).Y = Ztemp
                    Else
                        PT(N).X = Xmax
                    End If
                End If


            End If

        End Sub
        ''' <summary>
        ''' Builds a two-point line from (Xbase, Zbase) at slope tan(AngleRAD) to where it meets the
        ''' ground polyline. A negative slope passes myLS = False to the intersection search. On an
        ''' error the function returns Result as last set, which stays False if the search never
        ''' ran.
        ''' </summary>
        Function Generate_SurfaceFromAngleAndPoint(ByRef MEL As SurfaceLine, ByRef AngleRAD As Double, ByRef Xbase As Double, ByRef Zbase As Double, ByRef Xground() As Double, ByRef Zground() As Double) As Boolean

            On Error GoTo L0

            Dim Nglin As Integer
            Dim Nground As Integer
            Dim Mtan As Double
            Dim Result As Boolean
            Dim myLS As Boolean = True

            ReDim MEL.PT(1)

            Mtan = Math.Tan(AngleRAD)

            If Mtan < 0 Then myLS = False

            PT(0).X = Xbase
            PT(0).Y = Zbase

            Result = Find_Line_SurfaceIntersectionFromPoint(PT(0).X, PT(0).Y, Mtan, PT(1).X, PT(1).Y, Xground, Zground, myLS, Nglin, Nground)

            If Result Then
                MEL.ReverseIfRequired()
            End If

L0:
            Generate_SurfaceFromAngleAndPoint = Result
        End Function
        ''' <summary>
        ''' Multiplies every coordinate by the length factor U.L and, if asked, rounds to U.rL
        ''' decimals. Errors such as an unallocated PT are caught and ignored.
        ''' </summary>
        Sub ModifyUnits(ByRef U As UnitConversion, ByVal DoRound As Boolean)

            Dim i, nPT As Integer
            Try

                nPT = PT.GetUpperBound(0)


                For i = 0 To nPT
                    PT(i).X *= U.L
                    PT(i).Y *= U.L
                Next i

            Catch ex As Exception

            End Try
            If DoRound Then
                Try
                    For i = 0 To nPT
                        PT(i).X = Math.Round(PT(i).X, U.rL)
                        PT(i).Y = Math.Round(PT(i).Y, U.rL)
                    Next i

                Catch ex As Exception

                End Try
            End If

        End Sub
        ''' <summary>
        ''' Replaces S2 with a new SurfaceLine holding copies of S1's arrays, so later edits to one
        ''' do not touch the other. Blank property names are filled with a placeholder on S1 before
        ''' copying, so S1 changes too.
        ''' </summary>
        Sub Copy(ByRef S1 As SurfaceLine, ByRef S2 As SurfaceLine)

            Dim i, nPT As Integer
            S2 = New SurfaceLine
            Try
                nPT = S1.PT.GetUpperBound(0)
                ' A zero-length array has an upper bound of -1, so that case gives S2 no points.
                If nPT >= 0 Then
                    ReDim S2.PT(nPT)

                    For i = 0 To nPT
                        S2.PT(i).X = S1.PT(i).X
                        S2.PT(i).Y = S1.PT(i).Y
                    Next i
                Else
                    Try
                        S2.PT = Nothing
                    Catch ex As Exception
                    End Try
                End If

            Catch ex As Exception
                S2.PT = Nothing
            End Try

            S2.MyName = S1.MyName
            S2.Index = S1.Index

            S2.UseAllStages = S1.UseAllStages
            S2.OCR = S1.OCR

            If S1.IndexST Is Nothing Then
                S2.IndexST = Nothing
            Else
                nPT = S1.IndexST.GetUpperBound(0)
                ReDim S2.IndexST(nPT)

                For i = 0 To nPT
                    S2.IndexST(i) = S1.IndexST(i)
                Next i
            End If
            S2.GeneralType = S1.GeneralType

            For i = 0 To 2
                If S1.PropertyNames(i) = "" Then S1.PropertyNames(i) = "Propery " & i
                S2.PropertyNames(i) = S1.PropertyNames(i)
            Next i
            S2.ParametersUsed = S1.ParametersUsed

            If S1.Property1 Is Nothing Then
                S2.Property1 = Nothing
                S2.Property2 = Nothing
                S2.Property3 = Nothing
            Else
                ' All three property arrays are sized from Property1's bound, so S1's Property2
                ' and Property3 need at least that many entries.
                nPT = S1.Property1.GetUpperBound(0)

                ReDim Preserve S2.Property1(nPT)
                ReDim Preserve S2.Property2(nPT)
                ReDim Preserve S2.Property3(nPT)

                For i = 0 To nPT
                    S2.Property1(i) = S1.Property1(i)
                    S2.Property2(i) = S1.Property2(i)
                    S2.Property3(i) = S1.Property3(i)
                Next i
            End If


        End Sub
        ''' <summary>
        ''' Resizes the per-stage arrays for the new stage, then copies the previous stage's values
        ''' into it. nST is therefore expected to be at least 1.
        ''' </summary>
        Sub AddStage(ByRef nST As Integer)

            ResetPropertyNamesIndexST(nST)
            CopyStageParameters(nST - 1, nST)

        End Sub
        ''' <summary>
        ''' Removes stage iST from each per-stage array so they stay aligned. A missing array raises
        ''' an error that is ignored.
        ''' </summary>
        Sub RemoveStage(ByRef iST As Integer)

            On Error Resume Next
            Array_RemoveItem(Property1, iST)
            Array_RemoveItem(Property2, iST)
            Array_RemoveItem(Property3, iST)
            Array_RemoveItem(IndexST, iST)

        End Sub
        Sub CopyStageParameters(ByRef iST1 As Integer, ByRef iST2 As Integer)

            On Error Resume Next

            Property1(iST2) = Property1(iST1)
            Property2(iST2) = Property2(iST1)
            Property3(iST2) = Property3(iST1)
            IndexST(iST2) = IndexST(iST1)

        End Sub
        ''' <summary>
        ''' Grows PT by one and shifts points from iIns up by one slot. With three points and iIns =
        ''' 0, PT(3) = PT(2) down to PT(1) = PT(0), then PT(0) is overwritten.
        ''' </summary>
        Sub InsertPoint(ByRef SL As SurfaceLine, ByRef iIns As Integer, ByRef Xtemp As Double, ByRef Ytemp As Double)

            On Error Resume Next
            Dim i, nPT As Integer

            nPT = SL.PT.GetUpperBound(0)
            nPT = nPT + 1
            ReDim Preserve SL.PT(nPT)

            For i = nPT To iIns + 1 Step -1
                SL.PT(i) = SL.PT(i - 1)
            Next i

            SL.PT(iIns).X = Xtemp
            SL.PT(iIns).Y = Ytemp

        End Sub
        Sub RemovePoint(ByRef SL As SurfaceLine, ByRef iIns As Integer)

            On Error GoTo L0
            Dim i, nPT As Integer
            nPT = SL.PT.GetUpperBound(0)
            ' Removing the only point leaves PT as Nothing rather than a zero-length array.
            If nPT = 0 And iIns = 0 Then
                PT = Nothing
            Else
                For i = iIns To nPT - 1
                    SL.PT(i) = SL.PT(i + 1)
                Next i
                ReDim Preserve PT(nPT - 1)
            End If
            Exit Sub
L0:
        End Sub
        '---------- draw a surface line in a graph
        Sub Draw(ByRef g As Graphics, ByVal MyXo As Integer, ByVal MyZo As Integer, ByRef MyI As ProjectInformation, ByRef MyD As DataSeriesSettings, ByRef MyG As GraphSetting, ByRef MyFont As Font)

            ' Passes the points and their upper bound to the shared series drawing routine.
            Dim nPT As Integer = PT.GetUpperBound(0)
            DrawDataSeries(g, MyXo, MyZo, MyD, MyG, PT, nPT, MyFont)

        End Sub
        Sub Draw(ByRef g As Graphics, ByVal Xo As Integer, ByVal Zo As Integer, ByRef MyG As MODgraphs.GraphSetting, ByRef MyPen As Pen)

            On Error GoTo L0

            Dim i, N As Integer
            Dim FigP As New System.Drawing.Drawing2D.GraphicsPath
            Dim X2, Z2 As Integer

            Dim z1 As Integer
            Dim x1 As Integer

            N = PT.GetUpperBound(0)

            ' World to pixel: x = Xo + (X - Xmin) * ScaleX, z = Zo + (Ymax - Y) * ScaleY, so
            ' higher elevations appear higher on screen.
            X2 = CInt(Xo + (PT(0).X - MyG.Xmin) * MyG.ScaleX)
            z1 = CInt(Zo + (MyG.Ymax - PT(0).Y) * MyG.ScaleY)

            For i = 1 To N
                x1 = CInt(Xo + (PT(i).X - MyG.Xmin) * MyG.ScaleX)
                Z2 = CInt(Zo + (MyG.Ymax - PT(i).Y) * MyG.ScaleY)
                ' Segments whose ends fall in the same pixel column are left out of the path, so
                ' vertical steps are not drawn.
                If x1 <> X2 Then
                    FigP.AddLine(X2, z1, x1, Z2)
                End If
                X2 = x1
                z1 = Z2
            Next i

            g.DrawPath(MyPen, FigP)

' The error label also reaches the Dispose, so the path is released on both the normal and the
' error exit.
L0:
            FigP.Dispose()
        End Sub

    End Class

End Module
