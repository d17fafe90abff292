' Hit-tests drawn items against a pixel position and exports one item's sprite as a bitmap to the
' clipboard. Most detect functions share one pattern: they record each item's current selection
' flag, clear every flag, mark the first item whose detection path contains the pixel, then
' compare against the record to raise ChangeHasOccured. The surface-line variant instead marks
' every line that is hit and asks each one for the point under the cursor. The clipboard routine
' draws the chosen item twice: once on a scratch bitmap to fill its selection box, then on a
' bitmap sized from that box. Set_SpriteDrawingPoint holds the world-to-pixel mapping that
' Generate_DetectionPathDrawCoordinates builds on.
Imports System.Math
Imports System.Drawing.Graphics
Partial Module MOD_NewDrawingFunctions
#Region "detection load and detection functions"


    ''' <summary>
    ''' Returns the index of the first vehicle whose detection path contains (MyX, MyY), or -1 when
    ''' none does. ChangeHasOccured is only ever set to True, never reset, so the caller must clear
    ''' it first; it can then collect changes across several detect calls.
    ''' </summary>
    Public Function DetectVehiclesPixel(ByRef MySP() As MOD_Surcharges.Vehicle, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim I As Integer
        Dim MyN As Integer
        Dim SelectedItem As Integer
        SelectedItem = -1
        Try
            ' An empty array has upper bound -1, so no loop runs and -1 is returned. A Nothing
            ' array throws, the outer Catch swallows it, and the result is also -1.
            MyN = MySP.GetUpperBound(0)
            ' The snapshot is taken before the flags are cleared, because the last loop needs the
            ' old state to tell whether the click changed the selection.
            Dim WasSelected(MyN) As Boolean
            For I = 0 To MyN
                WasSelected(I) = MySP(I).DetectPath.IsSelected
                ' Clearing every flag first leaves at most one vehicle selected, and a click on
                ' empty space deselects all of them.
                MySP(I).DetectPath.IsSelected = False
            Next
            For I = 0 To MyN
                ' A failure while testing one item is swallowed, and that item simply counts as
                ' not hit.
                Try
                    If MySP(I).DetectPath.IsDetected(MyX, MyY) = True Then
                        SelectedItem = I
                        MySP(I).DetectPath.IsSelected = True
                        ' The lowest index wins when paths overlap. For example, if items 2 and 5
                        ' both contain the pixel, 2 is returned and only 2 is selected.
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next I
            For I = 0 To MyN
                ' For example, if item 3 was selected and is hit again, nothing differs and the
                ' flag is left alone. If the click falls on nothing, WasSelected(3) is True
                ' against False, so ChangeHasOccured becomes True.
                If WasSelected(I) <> MySP(I).DetectPath.IsSelected Then ChangeHasOccured = True : Exit For
            Next I
        Catch ex As Exception
        End Try
        DetectVehiclesPixel = SelectedItem
    End Function
    ''' <summary>
    ''' Applies the same first-hit selection as DetectVehiclesPixel to the building array.
    ''' </summary>
    Public Function DetectBuildingsPixel(ByRef MySP() As MOD_Buildings.Building, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim I As Integer
        Dim MyN As Integer
        Dim SelectedItem As Integer
        SelectedItem = -1
        Try
            MyN = MySP.GetUpperBound(0)
            Dim WasSelected(MyN) As Boolean
            For I = 0 To MyN
                WasSelected(I) = MySP(I).DetectPath.IsSelected
                MySP(I).DetectPath.IsSelected = False
            Next
            For I = 0 To MyN
                Try
                    If MySP(I).DetectPath.IsDetected(MyX, MyY) = True Then
                        SelectedItem = I
                        MySP(I).DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next I
            For I = 0 To MyN
                If WasSelected(I) <> MySP(I).DetectPath.IsSelected Then ChangeHasOccured = True : Exit For
            Next I
        Catch ex As Exception
        End Try
        DetectBuildingsPixel = SelectedItem
    End Function


    ''' <summary>
    ''' Hit-tests the slices of one sliding surface, so the returned value is a slice index, or -1.
    ''' </summary>
    Public Function DetectSlopeSurfacePixel(ByRef MyS As MOD_SlopeStabl.SlidingSurface, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim I As Integer
        Dim MyN As Integer
        Dim SelectedItem As Integer
        SelectedItem = -1
        Try
            MyN = MyS.Slices.GetUpperBound(0)
            Dim WasSelected(MyN) As Boolean
            For I = 0 To MyN
                WasSelected(I) = MyS.Slices(I).DetectPath.IsSelected
                MyS.Slices(I).DetectPath.IsSelected = False
            Next
            For I = 0 To MyN
                Try
                    If MyS.Slices(I).DetectPath.IsDetected(MyX, MyY) = True Then
                        SelectedItem = I
                        MyS.Slices(I).DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next I
            For I = 0 To MyN
                If WasSelected(I) <> MyS.Slices(I).DetectPath.IsSelected Then ChangeHasOccured = True : Exit For
            Next I
        Catch ex As Exception
        End Try
        DetectSlopeSurfacePixel = SelectedItem
    End Function

    ''' <summary>
    ''' ByVal passes the array reference rather than a copy of the array, so the selection flags
    ''' written here are seen through the caller's array.
    ''' </summary>
    Public Function DetectSlopeGridPixel(ByVal MySP() As MOD_SlopeStabl.SlopeSearch, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim I As Integer
        Dim MyN As Integer
        Dim SelectedItem As Integer
        SelectedItem = -1
        Try
            MyN = MySP.GetUpperBound(0)
            Dim WasSelected(MyN) As Boolean
            For I = 0 To MyN
                WasSelected(I) = MySP(I).DetectPath.IsSelected
                MySP(I).DetectPath.IsSelected = False
            Next
            For I = 0 To MyN
                Try
                    If MySP(I).DetectPath.IsDetected(MyX, MyY) = True Then
                        SelectedItem = I
                        MySP(I).DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next I
            For I = 0 To MyN
                If WasSelected(I) <> MySP(I).DetectPath.IsSelected Then ChangeHasOccured = True : Exit For
            Next I
        Catch ex As Exception
        End Try
        DetectSlopeGridPixel = SelectedItem
    End Function
    ''' <summary>
    ''' Tests DetectPathR instead of DetectPath, so this selection is tracked apart from the one
    ''' DetectSlopeGridPixel keeps on the same entries.
    ''' </summary>
    Public Function DetectSlopeRadiusPixel(ByVal MySP() As MOD_SlopeStabl.SlopeSearch, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim I As Integer
        Dim MyN As Integer
        Dim SelectedItem As Integer
        SelectedItem = -1
        Try
            MyN = MySP.GetUpperBound(0)
            Dim WasSelected(MyN) As Boolean
            For I = 0 To MyN
                WasSelected(I) = MySP(I).DetectPathR.IsSelected
                MySP(I).DetectPathR.IsSelected = False
            Next
            For I = 0 To MyN
                Try
                    If MySP(I).DetectPathR.IsDetected(MyX, MyY) = True Then
                        SelectedItem = I
                        MySP(I).DetectPathR.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next I
            For I = 0 To MyN
                If WasSelected(I) <> MySP(I).DetectPathR.IsSelected Then ChangeHasOccured = True : Exit For
            Next I
        Catch ex As Exception
        End Try
        DetectSlopeRadiusPixel = SelectedItem
    End Function
    ''' <summary>
    ''' Returns True if any surface line contains the pixel. Unlike the single-hit functions, it
    ''' collects every hit line in SelectedIndex and the matching point index in SelectedPointIndex.
    ''' When nothing is hit, SelectedIndex keeps the MyN+1 entries from the ReDim and
    ''' SelectedPointIndex is left as passed in, so callers should rely on the return value.
    ''' </summary>
    Public Function DetectSurfaceLineAndPointPixel(ByRef MySP() As ModBorings.SurfaceLine, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean, ByRef SelectedIndex() As Integer, ByRef SelectedPointIndex() As Integer) As Boolean
        Dim I As Integer
        Dim MyN As Integer
        Dim SelectedItem As Boolean = False
        Dim WasSelected() As Boolean
        Dim H As Integer = -1
        Try
            MyN = MySP.GetUpperBound(0)
            ReDim WasSelected(MyN)
            ReDim SelectedIndex(MyN)
            For I = 0 To MyN
                ' A line that has no detection path yet gets an empty one here, so the loops below
                ' can read and write its flag.
                If MySP(I).DetectPath Is Nothing Then MySP(I).DetectPath = New DetectionPath(0, 0, 0, 0)
                WasSelected(I) = MySP(I).DetectPath.IsSelected
                MySP(I).DetectPath.IsSelected = False
            Next
            For I = 0 To MyN
                ' There is no per-item Try in this loop, so an exception from one line ends the
                ' whole scan in the outer Catch and also skips the change check.
                If MySP(I).DetectPath.IsDetected(MyX, MyY) = True Then
                    H = H + 1
                    ReDim Preserve SelectedIndex(H)
                    ReDim Preserve SelectedPointIndex(H)
                    SelectedIndex(H) = I
                    SelectedPointIndex(H) = -1
                    SelectedItem = True
                    ' DetectPointPixel receives ChangeHasOccured by reference, so a change in
                    ' point selection can raise the flag too.
                    SelectedPointIndex(H) = MySP(I).DetectPointPixel(MyX, MyY, ChangeHasOccured)
                    MySP(I).DetectPath.IsSelected = True
                End If
            Next I
            For I = 0 To MyN
                If WasSelected(I) <> MySP(I).DetectPath.IsSelected Then ChangeHasOccured = True : Exit For
            Next I
        Catch ex As Exception
        End Try
        DetectSurfaceLineAndPointPixel = SelectedItem
    End Function
    ''' <summary>
    ''' Uses the same first-hit pattern for wale beams, returning the beam index or -1.
    ''' </summary>
    Public Function DetectWaleBeamPixel(ByVal MySP() As MOD_WaleBeams.WaleBeam, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim I As Integer
        Dim MyN As Integer
        Dim SelectedItem As Integer
        SelectedItem = -1
        Try
            MyN = MySP.GetUpperBound(0)
            Dim WasSelected(MyN) As Boolean
            For I = 0 To MyN
                WasSelected(I) = MySP(I).DetectPath.IsSelected
                MySP(I).DetectPath.IsSelected = False
            Next
            For I = 0 To MyN
                Try
                    If MySP(I).DetectPath.IsDetected(MyX, MyY) = True Then
                        SelectedItem = I
                        MySP(I).DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next I
            For I = 0 To MyN
                If WasSelected(I) <> MySP(I).DetectPath.IsSelected Then ChangeHasOccured = True : Exit For
            Next I
        Catch ex As Exception
        End Try
        DetectWaleBeamPixel = SelectedItem
    End Function
    ''' <summary>
    ''' Uses the same first-hit pattern for the MSE wall array.
    ''' </summary>
    Public Function DetectMSEwallPixel(ByVal MySP() As MOD_MSE.MSEwall, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim I As Integer
        Dim MyN As Integer
        Dim SelectedItem As Integer
        SelectedItem = -1
        Try
            MyN = MySP.GetUpperBound(0)
            Dim WasSelected(MyN) As Boolean
            For I = 0 To MyN
                WasSelected(I) = MySP(I).DetectPath.IsSelected
                MySP(I).DetectPath.IsSelected = False
            Next
            For I = 0 To MyN
                Try
                    If MySP(I).DetectPath.IsDetected(MyX, MyY) = True Then
                        SelectedItem = I
                        MySP(I).DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next I
            For I = 0 To MyN
                If WasSelected(I) <> MySP(I).DetectPath.IsSelected Then ChangeHasOccured = True : Exit For
            Next I
        Catch ex As Exception
        End Try
        DetectMSEwallPixel = SelectedItem
    End Function

#End Region

#Region "copy drawing to clipboard"

    ''' <summary>
    ''' Item chooses the element type to render: 0 wall, 1 support, 2 line load, 3 soil layers, 4
    ''' and 5 surface point and line, 6 boring, 7 water table, 8 footing, 9 surcharge. The element
    ''' drawn is always index 0 of that collection. Case 8 reads the module-level Footings, not one
    ''' from DS.
    ''' </summary>
    Public Sub CopySpriteDrawingToClipboard(ByVal Item As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef StartPixelX As Integer, ByRef StartPixelY As Integer)
        Dim I As Integer
        Dim N As Integer
        Dim MaxX As Integer, MaxY As Integer
        ' The sprite draw routines fill this box with outline vertices X/Y and a Handle point in
        ' pixels. Its extents decide the size of the final bitmap.
        Dim SelectionBox As New DetectionPath(nDesignSection)
        ' A scratch surface used only so the first pass can fill SelectionBox; what is drawn on it
        ' is never used.
        Dim Bmp As New Bitmap(1000, 1000)
        Dim ActualX1 As Double, ActualY1 As Double
        Dim ActualX2 As Double, ActualY2 As Double
        Dim Gr As Graphics = Graphics.FromImage(Bmp)
        ' This fixed factor is passed unchanged to the support, line load and surcharge routines
        ' in both passes.
        Dim Mys As Double = 0.67

        ' First pass: it runs only for the side effect of filling SelectionBox.
        Select Case Item
            Case 0
                DrawMyWall_Sprite(Gr, DS.MyWall(0), DS.GlobalXY, SelectionBox, StartPixelX, StartPixelY)
            Case 1
                DrawSupport_Sprite(Gr, DS.Supports(0), DS.GlobalXY, DS.ProjectInfo, Mys, DS.StageCur, SelectionBox, StartPixelX, StartPixelY)
            Case 2
                DrawLineLoad_SPRITE(Gr, DS.LineLoads(0), DS.StageCur, DS.GlobalXY, DS.ProjectInfo, Mys, SelectionBox, StartPixelX, StartPixelY)
            Case 3
                ' WallType 7 selects the DrawLayers_SPRITE overload that also takes the matching
                ' RT_Wal entry.
                If DS.MyWall(0).WallType <> 7 Then
                    DrawLayers_SPRITE(Gr, DS.Stages(DS.StageCur), DS.MyWall(0), DS.GlobalXY, DS.MyInfo, StartPixelX, StartPixelY, DS.BoringIndex, SelectionBox)
                Else
                    DrawLayers_SPRITE(Gr, DS.Stages(DS.StageCur), DS.MyWall(0), DS.GlobalXY, DS.MyInfo, StartPixelX, StartPixelY, DS.BoringIndex, DS.RT_Wal(0), SelectionBox)
                End If
                ' When a right wall is in use, its layers are drawn as well, from StagesR and
                ' MyWall(1), so the box covers both sides.
                If DS.UseRightWall Then
                    If DS.MyWall(1).WallType <> 7 Then
                        DrawLayers_SPRITE(Gr, DS.StagesR(DS.StageCur), DS.MyWall(1), DS.GlobalXY, DS.MyInfo, StartPixelX, StartPixelY, DS.BoringIndex, SelectionBox)
                    Else
                        DrawLayers_SPRITE(Gr, DS.StagesR(DS.StageCur), DS.MyWall(1), DS.GlobalXY, DS.MyInfo, StartPixelX, StartPixelY, DS.BoringIndex, DS.RT_Wal(1), SelectionBox)

                    End If
                End If
            Case 4
                Draw_PointSprite(Gr, DS.SurfaceSettings(0), DS.GlobalXY, DS.Stages(DS.StageCur).SurfaceR(0).X, DS.Stages(DS.StageCur).SurfaceR(0).Y, StartPixelX, StartPixelY, SelectionBox)
            Case 5
                ActualX1 = DS.Stages(DS.StageCur).SurfaceR(0).X
                ActualX2 = DS.Stages(DS.StageCur).SurfaceR(1).X
                ActualY1 = DS.Stages(DS.StageCur).SurfaceR(0).Y
                ActualY2 = DS.Stages(DS.StageCur).SurfaceR(1).Y

                Draw_LineSprite(Gr, DS.SurfaceSettings(0), DS.GlobalXY, ActualX1, ActualY1, ActualX2, ActualY2, StartPixelX, StartPixelY, SelectionBox)
            Case 6
                DrawBoringSection_Sprite(Gr, ModBorings.Borings(DS.BoringIndex), DS.GlobalXY, DS.StageCur, DS, StartPixelX, StartPixelY, SelectionBox)
            Case 7
                DrawGroundWaterTable_SPRITE(Gr, DS.Water(0), DS.Stages(DS.StageCur), DS.StageCur, DS.GlobalXY, DS.MyInfo, DS.MyWall(0), False, 0, 0, StartPixelX, StartPixelY, SelectionBox, False)
            Case 8
                Draw_FootingSprite(Gr, DS.GlobalXY.ScaleX, DS.GlobalXY.ScaleY, Footings(0), DS.GlobalXY, DS.StageCur, DS.MyInfo, True, True, StartPixelX, StartPixelY, SelectionBox)
            Case 9
                ' A WallIndex of 0 or less draws the surcharge against the left stages, and any
                ' higher value uses the right-side StagesR.
                If DS.Surcharges(0).WallIndex <= 0 Then
                    DrawSurcharge_Sprite(Gr, DS.Surcharges(0), DS.Stages, DS.StageCur, DS.GlobalXY, DS.MyInfo, Mys, StartPixelX, StartPixelY, SelectionBox)
                Else
                    DrawSurcharge_Sprite(Gr, DS.Surcharges(0), DS.StagesR, DS.StageCur, DS.GlobalXY, DS.MyInfo, Mys, StartPixelX, StartPixelY, SelectionBox)
                End If

        End Select
        ' The +1 turns the largest coordinate into a size that includes that pixel. For example,
        ' box X values {10, 250, 250, 10} give MaxX = 251, covering columns 0 to 250. MaxX and
        ' MaxY start at 0, so negative coordinates never shrink the size.
        Try
            N = SelectionBox.X.GetUpperBound(0)
            For I = 0 To N
                MaxX = Max(MaxX, SelectionBox.X(I))
                MaxY = Max(MaxY, SelectionBox.Y(I))
            Next I
            MaxX = MaxX + 1
            MaxY = MaxY + 1
        Catch ex As Exception

        End Try

        ' This line sits outside any Try. If SelectionBox gained no point with a positive
        ' coordinate, a size stays 0, and the Bitmap constructor throws to the caller.
        Dim Bmp2 As New Bitmap(MaxX, MaxY)
        Dim Gr2 As Graphics = Graphics.FromImage(Bmp2)
        Dim P As New Pen(Color.Red)
        Try

            ' A new Bitmap starts transparent, so a white fill gives the copied image an opaque
            ' background.
            Gr2.Clear(Color.White)

            ' Second pass: the same calls with the same StartPixel offsets, so the sprite lands
            ' exactly where the box was measured. A new Item case must be added to both Select
            ' blocks.
            Select Case Item
                Case 0
                    DrawMyWall_Sprite(Gr2, DS.MyWall(0), DS.GlobalXY, SelectionBox, StartPixelX, StartPixelY)
                Case 1
                    DrawSupport_Sprite(Gr2, DS.Supports(0), DS.GlobalXY, DS.ProjectInfo, Mys, DS.StageCur, SelectionBox, StartPixelX, StartPixelY)
                Case 2
                    DrawLineLoad_SPRITE(Gr2, DS.LineLoads(0), DS.StageCur, DS.GlobalXY, DS.ProjectInfo, Mys, SelectionBox, StartPixelX, StartPixelY)
                Case 3
                    If DS.MyWall(0).WallType <> 7 Then
                        DrawLayers_SPRITE(Gr2, DS.Stages(DS.StageCur), DS.MyWall(0), DS.GlobalXY, DS.MyInfo, StartPixelX, StartPixelY, DS.BoringIndex, SelectionBox)
                    Else
                        DrawLayers_SPRITE(Gr2, DS.Stages(DS.StageCur), DS.MyWall(0), DS.GlobalXY, DS.MyInfo, StartPixelX, StartPixelY, DS.BoringIndex, DS.RT_Wal(0), SelectionBox)
                    End If
                    If DS.UseRightWall Then
                        If DS.MyWall(1).WallType <> 7 Then
                            DrawLayers_SPRITE(Gr2, DS.StagesR(DS.StageCur), DS.MyWall(1), DS.GlobalXY, DS.MyInfo, StartPixelX, StartPixelY, DS.BoringIndex, SelectionBox)
                        Else
                            DrawLayers_SPRITE(Gr2, DS.StagesR(DS.StageCur), DS.MyWall(1), DS.GlobalXY, DS.MyInfo, StartPixelX, StartPixelY, DS.BoringIndex, DS.RT_Wal(1), SelectionBox)

                        End If
                    End If
                Case 4
                    Draw_PointSprite(Gr2, DS.SurfaceSettings(0), DS.GlobalXY, DS.Stages(DS.StageCur).SurfaceR(0).X, DS.Stages(DS.StageCur).SurfaceR(0).Y, StartPixelX, StartPixelY, SelectionBox)
                Case 5
                    ActualX1 = DS.Stages(DS.StageCur).SurfaceR(0).X
                    ActualX2 = DS.Stages(DS.StageCur).SurfaceR(1).X
                    ActualY1 = DS.Stages(DS.StageCur).SurfaceR(0).Y
                    ActualY2 = DS.Stages(DS.StageCur).SurfaceR(1).Y

                    Draw_LineSprite(Gr2, DS.SurfaceSettings(0), DS.GlobalXY, ActualX1, ActualY1, ActualX2, ActualY2, StartPixelX, StartPixelY, SelectionBox)
                Case 6
                    DrawBoringSection_Sprite(Gr2, ModBorings.Borings(DS.BoringIndex), DS.GlobalXY, DS.StageCur, DS, StartPixelX, StartPixelY, SelectionBox)
                Case 7
                    DrawGroundWaterTable_SPRITE(Gr2, DS.Water(0), DS.Stages(DS.StageCur), DS.StageCur, DS.GlobalXY, DS.MyInfo, DS.MyWall(0), False, 0, 0, StartPixelX, StartPixelY, SelectionBox, False)
                Case 8
                    Draw_FootingSprite(Gr2, DS.GlobalXY.ScaleX, DS.GlobalXY.ScaleY, Footings(0), DS.GlobalXY, DS.StageCur, DS.MyInfo, True, True, StartPixelX, StartPixelY, SelectionBox)
                Case 9
                    If DS.Surcharges(0).WallIndex <= 0 Then
                        DrawSurcharge_Sprite(Gr2, DS.Surcharges(0), DS.Stages, DS.StageCur, DS.GlobalXY, DS.MyInfo, Mys, StartPixelX, StartPixelY, SelectionBox)
                    Else
                        DrawSurcharge_Sprite(Gr2, DS.Surcharges(0), DS.StagesR, DS.StageCur, DS.GlobalXY, DS.MyInfo, Mys, StartPixelX, StartPixelY, SelectionBox)

                    End If

            End Select
            Try
                P.Color = Color.OrangeRed
                ' Joins consecutive vertices only. The outline closes only if the path itself
                ' repeats its first point at the end.
                For I = 0 To SelectionBox.X.GetUpperBound(0) - 1
                    Gr2.DrawLine(P, SelectionBox.X(I), SelectionBox.Y(I), SelectionBox.X(I + 1), SelectionBox.Y(I + 1))

                Next
                P.Color = Color.Black
                P.Width = 2
                ' These two strokes draw a black 2-pixel X, 8 pixels across, centred on the
                ' handle.
                Gr2.DrawLine(P, SelectionBox.Handle.X - 4, SelectionBox.Handle.Y - 4, SelectionBox.Handle.X + 4, SelectionBox.Handle.Y + 4)
                Gr2.DrawLine(P, SelectionBox.Handle.X - 4, SelectionBox.Handle.Y + 4, SelectionBox.Handle.X + 4, SelectionBox.Handle.Y - 4)
            Catch ex As Exception
            End Try


            ' Passing True asks the clipboard to keep the image after the application exits.
            Clipboard.SetDataObject(Bmp2, True)

            Gr2.Dispose()
            Bmp2.Dispose()

        Catch ex As Exception
            ' Any failure in the second pass or the clipboard call shows the full exception text.
            ' In that case the Dispose calls above are skipped.
            MsgBox(ex.ToString())
        End Try


    End Sub

    ''' <summary>
    ''' Converts the path's world position to pixels, then subtracts Handle so the handle point, not
    ''' the corner, sits on that position. For example, a pixel position of (300,200) with Handle
    ''' (16,8) gives DrawAt (284,192).
    ''' </summary>
    Public Sub Generate_DetectionPathDrawCoordinates(ByRef DP As DetectionPath, ByRef MyG As GraphSetting, ByRef StartPixelX As Integer, ByRef StartPixelY As Integer)
        Set_SpriteDrawingPoint(DP.DrawAt, MyG, StartPixelX, StartPixelY, DP.ActualX, DP.ActualY)
        DP.DrawAt.X = DP.DrawAt.X - DP.Handle.X
        DP.DrawAt.Y = DP.DrawAt.Y - DP.Handle.Y
    End Sub
    ''' <summary>
    ''' X grows to the right from Xmin. Y is measured down from Ymax because screen Y increases
    ''' downward. For example, Xmin=0, ScaleX=20, StartPixelX=50, ActualX=5 gives 150, and Ymax=10,
    ''' ScaleY=20, StartPixelY=30, ActualY=4 gives 6*20+30 = 150. CInt rounds halves to even, and an
    ''' overflow leaves target unchanged.
    ''' </summary>
    Public Sub Set_SpriteDrawingPoint(ByRef target As Point, ByRef MyG As GraphSetting, ByRef StartPixelX As Integer, ByRef StartPixelY As Integer, ByRef ActualX As Double, ByRef ActualY As Double)
        Try
            target.X = CInt((ActualX - MyG.Xmin) * MyG.ScaleX + StartPixelX)
            target.Y = CInt((MyG.Ymax - ActualY) * MyG.ScaleY + StartPixelY)

        Catch ex As Exception
        End Try

    End Sub

#End Region

End Module
