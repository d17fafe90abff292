' Holds and draws the per-stage ground water settings of a design section. Each GroundWater keeps
' parallel arrays indexed by construction stage: level Z left of the wall, level Zexc right of it,
' Type, Mode, Dexc, several flags and an optional custom SurfaceLine. ResetWater builds one
' default entry, and Redim_WaterStages and AddStageForWater grow the per-stage arrays together so
' one stage index addresses them all. CopyWater and CopyWaterCustomSurfacesFor2ndWall duplicate
' settings between entries, and Set_GroundWaterEL recomputes Zexc from a stage's SurfaceR points.
' Y_water answers point queries, while DrawGroundWaterTable and DrawWaterMark render the levels
' with GDI+.
Option Strict On


Partial Module MODwater
    ''' <summary>
    ''' Replaces MyW with a single entry whose per-stage arrays have upper bound DS.Nstages, so they
    ''' hold Nstages + 1 stages, each filled with default values.
    ''' </summary>
    Public Sub ResetWater(ByRef MyW() As GroundWater, ByRef DS As DesignSection, ByRef MyI As MODprojectInfo.ProjectInformation)
        Dim n As Integer, i As Integer

        Dim Ns As Integer = DS.Nstages
        ReDim MyW(0)
        ReDim MyW(0).Z(Ns), MyW(0).Zexc(Ns)

        ReDim MyW(0).Type(Ns), MyW(0).Mode(Ns), MyW(0).Dexc(Ns)
        ReDim MyW(0).UseLining(Ns), MyW(0).UpdatePressures(Ns), MyW(0).UseCustomSurface(Ns), MyW(0).CustomSurface(Ns), MyW(0).ConstantHead(Ns), MyW(0).UsePorePressureLines(Ns)
        MyW(0).X = 0
        MyW(0).Y = 0
        MyW(0).g = 62.4
        MyW(0).Vary = False
        'set global unit dependent settings for ground water
        Dim UNITSCONV As ModMain.UnitConversion = ModMain.DetermineUnitConvertor(ModMain.UnitConvert(0), ModMain.UnitConvert(MyI.UnitSystem - 1))
        ModMain.ModifyUnits_GroundWater(MyW(0), UNITSCONV, True, DS)


        ' VB evaluates a For loop's end value once, so reassigning Ns inside the body to a surface
        ' point count does not change how many stages are filled.
        For n = 0 To Ns
            MyW(0).Z(n) = 90
            MyW(0).Zexc(n) = 90
            MyW(0).Mode(n) = 1
            MyW(0).Type(n) = 0
            MyW(0).Dexc(n) = 5
            ' Type was just set to 0, so this branch runs for every stage. Zexc becomes the lower
            ' of 90 and the lowest SurfaceR point; for example, Ys of 100, 85 and 88 give Zexc =
            ' 85.
            If MyW(0).Type(n) = 0 Then
                Ns = DS.Stages(n).SurfaceR.GetUpperBound(0)
                For i = 0 To Ns
                    MyW(0).Zexc(n) = Math.Min(MyW(0).Zexc(n), DS.Stages(n).SurfaceR(i).Y)
                Next i
            End If
            ' Each stage gets its own SurfaceLine instance. UseCustomSurface keeps its default
            ' False, so the flat Z and Zexc levels apply until it is switched on.
            MyW(0).CustomSurface(n) = New SurfaceLine
            MyW(0).ConstantHead(n) = False
            MyW(0).UsePorePressureLines(n) = False
            MyW(0).UpdatePressures(n) = True
        Next n
    End Sub

    ''' <summary>
    ''' MyN is the new upper bound, not a count. ReDim Preserve keeps the existing stages; new slots
    ''' get the type defaults (0, False, Nothing for CustomSurface), and a smaller MyN drops the
    ''' trailing stages.
    ''' </summary>
    Public Sub Redim_WaterStages(ByRef MyW As GroundWater, ByVal MyN As Integer)

        ReDim Preserve MyW.Z(MyN), MyW.Zexc(MyN)
        ReDim Preserve MyW.Type(MyN), MyW.Mode(MyN), MyW.Dexc(MyN)
        ReDim Preserve MyW.UseLining(MyN), MyW.UpdatePressures(MyN)
        ReDim Preserve MyW.UseCustomSurface(MyN), MyW.CustomSurface(MyN), MyW.ConstantHead(MyN), MyW.UsePorePressureLines(MyN)
    End Sub
    ''' <summary>
    ''' Appends stage MyN by cloning every setting of stage MyN - 1, so MyN must be at least 1 or
    ''' the index MyN - 1 fails before the Try block.
    ''' </summary>
    Public Sub AddStageForWater(ByRef MyW As GroundWater, ByVal MyN As Integer, ByVal MyST() As Stage)
        Dim iLast As Integer = MyN - 1
        ReDim Preserve MyW.Z(MyN), MyW.Zexc(MyN), MyW.Type(MyN), MyW.Mode(MyN), MyW.Dexc(MyN), MyW.UseLining(MyN), MyW.UpdatePressures(MyN), MyW.UseCustomSurface(MyN), MyW.ConstantHead(MyN), MyW.UsePorePressureLines(MyN)
        MyW.Z(MyN) = MyW.Z(iLast)
        MyW.Zexc(MyN) = MyW.Zexc(iLast)
        MyW.Type(MyN) = MyW.Type(iLast)
        MyW.Dexc(MyN) = MyW.Dexc(iLast)
        MyW.Mode(MyN) = MyW.Mode(iLast)
        MyW.UseLining(MyN) = MyW.UseLining(iLast)
        MyW.UpdatePressures(MyN) = MyW.UpdatePressures(iLast)
        MyW.UseCustomSurface(MyN) = MyW.UseCustomSurface(iLast)
        MyW.ConstantHead(MyN) = MyW.ConstantHead(iLast)
        MyW.UsePorePressureLines(MyN) = MyW.UsePorePressureLines(iLast)
        ' CustomSurface is grown separately here. Any error while copying, such as a Nothing
        ' surface at iLast, is swallowed, and the new stage keeps a blank SurfaceLine.
        Try
            ReDim Preserve MyW.CustomSurface(MyN)
            MyW.CustomSurface(MyN) = New SurfaceLine
            MyW.CustomSurface(iLast).Copy(MyW.CustomSurface(iLast), MyW.CustomSurface(MyN)) 'copies surface N from surface N-1
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The scalars are copied in their own Try, so a failure there does not stop the stage copy. If
    ''' W1.Z is Nothing, GetUpperBound throws and the outer Catch skips all stage copying.
    ''' </summary>
    Public Sub CopyWater(ByRef W1 As GroundWater, ByRef W2 As GroundWater, ByVal CopyStageStatus As Boolean, ByVal CheckMin1 As Boolean)
        Dim n As Integer, Ns As Integer, MyN As Integer
        Try
            W2.g = W1.g
            W2.Vary = W1.Vary
            W2.X = W1.X
            W2.Y = W1.Y
        Catch ex As Exception
        End Try

        Try
            Ns = W1.Z.GetUpperBound(0)
            MyN = Ns
            ' With CheckMin1, W2 is never shortened. If W1 has upper bound 2 and W2 has 4, MyN is
            ' 4, stages 0 to 2 are overwritten and stages 3 to 4 keep W2's values. Without it, W2
            ' is cut to W1's length.
            If CheckMin1 Then MyN = Math.Max(Ns, W2.Z.GetUpperBound(0))
            ' When CopyStageStatus is False, only g, Vary, X and Y are copied and W2's arrays are
            ' left untouched.
            If CopyStageStatus Then
                ReDim Preserve W2.Dexc(MyN), W2.Mode(MyN)
                ReDim Preserve W2.Type(MyN), W2.Z(MyN), W2.Zexc(MyN), W2.UseLining(MyN), W2.UpdatePressures(MyN), W2.UseCustomSurface(MyN), W2.CustomSurface(MyN), W2.ConstantHead(MyN), W2.UsePorePressureLines(MyN)
                For n = 0 To Ns
                    W2.Dexc(n) = W1.Dexc(n)
                    W2.Mode(n) = W1.Mode(n)
                    W2.Type(n) = W1.Type(n)
                    W2.Z(n) = W1.Z(n)
                    W2.Zexc(n) = W1.Zexc(n)
                    W2.UseLining(n) = W1.UseLining(n)
                    W2.UpdatePressures(n) = W1.UpdatePressures(n)
                    W2.UseCustomSurface(n) = W1.UseCustomSurface(n)
                    W2.ConstantHead(n) = W1.ConstantHead(n)
                    ' W1 is passed ByRef, so a missing source surface is replaced in the caller's
                    ' data as well.
                    If W1.CustomSurface(n) Is Nothing Then W1.CustomSurface(n) = New SurfaceLine
                    Try
                        W2.CustomSurface(n) = New SurfaceLine
                        W1.CustomSurface(n).Copy(W1.CustomSurface(n), W2.CustomSurface(n)) 'copies surface N from W1 onto W2
                    Catch ex As Exception
                        ' If the surface copy fails, W2 holds Nothing for this stage, so readers
                        ' of CustomSurface must allow for Nothing.
                        W2.CustomSurface(n) = Nothing
                    End Try
                    W2.UsePorePressureLines(n) = W1.UsePorePressureLines(n)
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Only acts when the right wall is used. Water(0)'s custom surfaces are mirrored into Water(1)
    ''' across as many stages as Water(0).Z has.
    ''' </summary>
    Public Sub CopyWaterCustomSurfacesFor2ndWall(ByVal DS As DesignSection)
        ' Any error makes execution continue at the next statement, so a Nothing surface in one
        ' stage does not stop the loop from copying the remaining stages.
        On Error Resume Next
        If DS.UseRightWall = False Then Exit Sub
        Dim n As Integer, MyN As Integer
        MyN = DS.Water(0).Z.GetUpperBound(0)
        If DS.Water(0).CustomSurface Is Nothing Then
            DS.Water(1).CustomSurface = Nothing
            Exit Sub
        End If
        ' Water(1)'s array is sized by Water(0)'s Z bound rather than by Water(0)'s CustomSurface
        ' bound. Slots added here start as Nothing.
        ReDim Preserve DS.Water(1).CustomSurface(MyN)
        For n = 0 To MyN
            DS.Water(0).CustomSurface(n).Copy(DS.Water(0).CustomSurface(n), DS.Water(1).CustomSurface(n)) 'copies surface N from the first wall's water onto the second
        Next
    End Sub

    ''' <summary>
    ''' Recomputes Zexc for stages n1 to n2 inclusive from each stage's SurfaceR points and Z,
    ''' according to Type.
    ''' </summary>
    Public Sub Set_GroundWaterEL(ByRef MyW As GroundWater, ByVal n1 As Integer, ByVal n2 As Integer, ByRef DS As DesignSection)
        Dim n As Integer, j As Integer, i As Integer, MyN As Integer

        For n = n1 To n2
            ' Type 0 gives the lowest of all SurfaceR Ys and Z. For example, Z = 90 with Ys of 95
            ' and 80 gives 80, while Z = 70 gives 70.
            If MyW.Type(n) = 0 Then
                MyN = DS.Stages(n).SurfaceR.GetUpperBound(0)
                MyW.Zexc(n) = DS.Stages(n).SurfaceR(0).Y
                For i = 0 To MyN
                    MyW.Zexc(n) = Math.Min(MyW.Zexc(n), DS.Stages(n).SurfaceR(i).Y)
                    MyW.Zexc(n) = Math.Min(MyW.Zexc(n), MyW.Z(n))
                Next i
            End If
            ' Type 1 lowers every surface point by Dexc before taking the minimum with Z. For
            ' example, Z = 90, Ys of 100 and 85 and Dexc = 5 give 80. Type 2 and any other type
            ' leave Zexc as stored.
            If MyW.Type(n) = 1 Then
                MyN = DS.Stages(n).SurfaceR.GetUpperBound(0)
                MyW.Zexc(n) = MyW.Z(n)
                For i = 0 To MyN
                    MyW.Zexc(n) = Math.Min(MyW.Zexc(n), DS.Stages(n).SurfaceR(i).Y - MyW.Dexc(n))
                Next i
            End If
            If MyW.Type(n) = 2 Then
            End If
        Next n
    End Sub
    ''' <summary>
    ''' Returns Z at or left of Xwall and Zexc to the right. For example, with Xwall = 10, X = 10
    ''' returns Z. An enabled custom surface overrides both sides; if reading it throws, the flat
    ''' level is returned.
    ''' </summary>
    Public Function Y_water(ByVal MyN As Integer, ByRef GWT As GroundWater, ByVal X As Double, ByVal Xwall As Double) As Double
        Dim MySP As Double
        If X <= Xwall Then MySP = GWT.Z(MyN) Else MySP = GWT.Zexc(MyN)

        Try
            If GWT.UseCustomSurface(MyN) Then
                MySP = GWT.CustomSurface(MyN).Y_Surface(X)
            End If
        Catch ex As Exception

        End Try
        Return MySP
    End Function

    Public Sub DrawGroundWaterTable(ByRef g As Graphics, ByVal MyWT As GroundWater, ByVal MyST As ModMain.Stage, ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphSetting, ByVal MyI As MODprojectInfo.ProjectInformation, ByRef myWL As ModMain.Wall, ByRef UseCustomXLIMs As Boolean, ByRef XcL1 As Double, ByRef XcR1 As Double, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFontC As Font)
        Dim OffsetPixSS As Integer = 8 'offset distance from stake to water table
        Dim MySSA As Integer = 20
        Dim HhatchW As Integer = 8

        Dim PenWT As Pen = New Pen(Color.DimGray)
        Dim BrushWT As SolidBrush = New SolidBrush(Color.LightBlue)
        Dim BrushFontW As SolidBrush = New SolidBrush(Color.Blue)
        ' The Finally block disposes the pen and brushes on every exit, including the early Exit
        ' Sub after a custom surface is drawn or when Zexc is out of range.
        Try
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim SxG As Integer, SyG As Integer, XoO, YoO As Double
        Dim WallType As Integer = 0
        If ShowTransparentB = True Then
            ' TranLevel becomes the alpha channel, and Color.FromArgb throws if it is outside 0 to
            ' 255.
            PenWT.Color = Color.FromArgb(TranLevel, PenWT.Color.R, PenWT.Color.G, PenWT.Color.B)
            BrushWT.Color = Color.FromArgb(TranLevel, BrushWT.Color.R, BrushWT.Color.G, BrushWT.Color.B)
        End If


        Try
            ' A custom surface replaces both flat lines and the routine returns. Its settings
            ' always come from DesignSections(0).WaterSettings(0); if drawing it throws, the flat
            ' lines are drawn instead.
            If MyWT.UseCustomSurface(MyStage) Then
                MyWT.CustomSurface(MyStage).Draw(g, Xo, Yo, MyI, DesignSections(0).WaterSettings(0), MyG, ModMain.MyFontSmall)
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        ' Pixel = origin + (value - XoO) * sign * scale, measured from the max when the axis is
        ' reversed. With Xo = 40, ScaleX = 5 and X = 10: Xmin 0 gives 90, while reversed with Xmax
        ' 100 gives 40 + (10 - 100) * -1 * 5 = 490.
        If MyG.ReverseX = False Then SxG = 1 : XoO = MyG.Xmin Else SxG = -1 : XoO = MyG.Xmax
        If MyG.ReverseY = False Then SyG = 1 : YoO = MyG.Ymin Else SyG = -1 : YoO = MyG.Ymax

        Dim XLef As Integer, YLef As Integer, XRig As Integer, YRig As Integer, XLefO As Integer, YLefO As Integer, XRigO As Integer, YRigO As Integer, Yexc As Double, XexcW As Double
        Dim MyX As Integer, MyY As Integer, MyB As Integer, MyB2 As Integer

        PenWT.Width = 1
        ' The left line runs at level Z from the plot's left edge, or XcL1 when custom limits are
        ' used, to the wall's X.
        XLef = CType(Xo + (MyG.Xmin - XoO) * SxG * ScaleX, Integer)

        If UseCustomXLIMs Then XLef = CType(Xo + (XcL1 - XoO) * SxG * ScaleX, Integer)
        YLef = CType(Yo + (MyWT.Z(MyStage) - YoO) * SyG * ScaleY, Integer)

        XRig = CType(Xo + (myWL.X - XoO) * SxG * ScaleX, Integer)
        YRig = YLef

        XexcW = 0
        ' The right line starts at the wall's far face X + W. The pile offset is added only for
        ' WallType 0 or 3 when UsePileOffset is set.
        If myWL.UsePileOffset Then
            Select Case myWL.WallType
                Case 0, 3
                    XexcW = myWL.PileOffset
            End Select
        End If
        XLefO = CType(Xo + (myWL.X + myWL.W + XexcW - XoO) * SxG * ScaleX, Integer)
        YLefO = CType(Yo + (MyWT.Zexc(MyStage) - YoO) * SyG * ScaleY, Integer)


        XRigO = CType(Xo + (MyG.Xmax - XoO) * SxG * ScaleX, Integer)
        If UseCustomXLIMs Then XRigO = CType(Xo + (XcR1 - XoO) * SxG * ScaleX, Integer)
        YRigO = YLefO

        PenWT.Color = Color.Blue
        ' Transparency is applied again because assigning Color.Blue gave the pen an opaque
        ' colour.
        If ShowTransparentB = True Then
            PenWT.Color = Color.FromArgb(TranLevel, PenWT.Color.R, PenWT.Color.G, PenWT.Color.B)
            BrushWT.Color = Color.FromArgb(TranLevel, BrushWT.Color.R, BrushWT.Color.G, BrushWT.Color.B)
            BrushFontW.Color = Color.FromArgb(TranLevel, BrushFontW.Color.R, BrushFontW.Color.G, BrushFontW.Color.B)
        End If

        ' A level outside MyI.Bottom to Top is not drawn. An out-of-range left level still lets
        ' the right level draw, but an out-of-range right level ends the routine.
        If MyWT.Z(MyStage) > MyI.Top Or MyWT.Z(MyStage) < MyI.Bottom Then
        Else
            If MyST.WaterIsPluggedLeft = True Then PenWT.DashStyle = Drawing2D.DashStyle.Dash
            g.DrawLine(PenWT, XLef, YLef, XRig, YRig)
            DrawWaterMark(g, CType((XLef + XRig) / 2.0, Integer), CType((YLef + YRig) / 2.0, Integer), ShowTransparentB, TranLevel)
            If ModMain.Show_WaterElevations Then
                ' Labels are rounded to one decimal and placed 20 px right of and 10 px above the
                ' line midpoint.
                Dim MyText As String = CStr(Math.Round(MyWT.Z(MyStage), 1)) & " " & MyI.UnitL
                g.DrawString(MyText, MyFontC, BrushFontW, CSng((XLef + XRig) / 2.0 + 20), CSng(YLef - 10))
            End If
        End If

        If MyWT.Zexc(MyStage) > MyI.Top Or MyWT.Zexc(MyStage) < MyI.Bottom Then Exit Sub
        ' DashStyle is set explicitly both ways so that a dash left over from the left line does
        ' not carry over.
        If MyST.WaterIsPluggedRight = True Then PenWT.DashStyle = Drawing2D.DashStyle.Dash Else PenWT.DashStyle = Drawing2D.DashStyle.Solid
        g.DrawLine(PenWT, XLefO, YLefO, XRigO, YRigO)
        DrawWaterMark(g, CType((XLefO + XRigO) / 2.0, Integer), CType((YLefO + YRigO) / 2.0, Integer), ShowTransparentB, TranLevel)
        If ModMain.Show_WaterElevations Then
            Dim MyText As String = CStr(Math.Round(MyWT.Zexc(MyStage), 1)) & " " & MyI.UnitL
            g.DrawString(MyText, MyFontC, BrushFontW, CSng((XLefO + XRigO) / 2.0 + 20), CSng(YLefO - 10))
        End If
        Finally
            PenWT.Dispose()
            BrushWT.Dispose()
            BrushFontW.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Draws an inverted filled triangle above (MyX, MyY) with three shrinking hatch lines below
    ''' it. For MyX = 100 and MyY = 50: apex (100, 46), base at y 36 from 90 to 110, hatches at y 54
    ''' (90 to 110), 57 (93 to 107) and 60 (96 to 104).
    ''' </summary>
    Public Sub DrawWaterMark(ByRef g As Graphics, ByVal MyX As Integer, ByVal MyY As Integer, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer)
        Dim XLef As Integer, XRig As Integer, YLef As Integer, YRig As Integer, YLefTop As Integer
        Dim PenWT As Pen = New Pen(Color.Blue)
        Dim BrushWT As SolidBrush = New SolidBrush(Color.LightBlue)

        Dim MySSA As Integer, k As Integer
        Dim HhatchW As Integer = 4
        Dim MyPath As New System.Drawing.Drawing2D.GraphicsPath

        If ShowTransparentB = True Then
            PenWT.Color = Color.FromArgb(TranLevel, PenWT.Color.R, PenWT.Color.G, PenWT.Color.B)
            BrushWT.Color = Color.FromArgb(TranLevel, BrushWT.Color.R, BrushWT.Color.G, BrushWT.Color.B)
        End If

        MySSA = 20
        XLef = CType(MyX - MySSA / 2.0, Integer)
        XRig = CType(MyX + MySSA / 2.0, Integer)
        YLef = CType(MyY - MySSA / 2.0 - HhatchW, Integer)
        YRig = YLef
        YLefTop = MyY - HhatchW

        MyPath.Reset()
        MyPath.AddLine(MyX, YLefTop, XLef, YLef)
        MyPath.AddLine(XLef, YLef, XRig, YRig)
        ' GraphicsPath joins each added line to the previous end point, so this call's start
        ' closes the triangle from the right corner back to the apex.
        MyPath.AddLine(MyX, YLefTop, XLef, YLef)

        'flood in water
        g.FillPath(BrushWT, MyPath)
        g.DrawPath(PenWT, MyPath)


        'hatch marks 
        For k = 0 To 2
            YLef = MyY + HhatchW + 3 * k
            XLef = CType(MyX - MySSA / 2.0 + 3 * k, Integer)
            XRig = CType(MyX + MySSA / 2.0 - 3 * k, Integer)
            g.DrawLine(PenWT, XLef, YLef, XRig, YLef)
        Next
        PenWT.Dispose()
        BrushWT.Dispose()
        MyPath.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the same geometry as the other DrawWaterMark, but the outline and hatches use MyC; the
    ''' fill stays light blue.
    ''' </summary>
    Public Sub DrawWaterMark(ByRef g As Graphics, ByVal MyX As Integer, ByVal MyY As Integer, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByVal MyC As Color)
        Dim XLef As Integer, XRig As Integer, YLef As Integer, YRig As Integer, YLefTop As Integer
        Dim PenWT As Pen = New Pen(MyC)
        Dim BrushWT As SolidBrush = New SolidBrush(Color.LightBlue)

        Dim MySSA As Integer, k As Integer
        Dim HhatchW As Integer = 4
        Dim MyPath As New System.Drawing.Drawing2D.GraphicsPath


        If ShowTransparentB = True Then
            PenWT.Color = Color.FromArgb(TranLevel, PenWT.Color.R, PenWT.Color.G, PenWT.Color.B)
            BrushWT.Color = Color.FromArgb(TranLevel, BrushWT.Color.R, BrushWT.Color.G, BrushWT.Color.B)
        End If

        MySSA = 20
        XLef = CType(MyX - MySSA / 2.0, Integer)
        XRig = CType(MyX + MySSA / 2.0, Integer)
        YLef = CType(MyY - MySSA / 2.0 - HhatchW, Integer)
        YRig = YLef
        YLefTop = MyY - HhatchW

        MyPath.Reset()
        MyPath.AddLine(MyX, YLefTop, XLef, YLef)
        MyPath.AddLine(XLef, YLef, XRig, YRig)
        MyPath.AddLine(MyX, YLefTop, XLef, YLef)

        'flood in water
        g.FillPath(BrushWT, MyPath)
        g.DrawPath(PenWT, MyPath)

        'hatch marks 
        For k = 0 To 2
            YLef = MyY + HhatchW + 3 * k
            XLef = CType(MyX - MySSA / 2.0 + 3 * k, Integer)
            XRig = CType(MyX + MySSA / 2.0 - 3 * k, Integer)
            g.DrawLine(PenWT, XLef, YLef, XRig, YLef)
        Next
        PenWT.Dispose()
        BrushWT.Dispose()
        MyPath.Dispose()
    End Sub

End Module
