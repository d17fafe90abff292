' Edits and measures a polyline whose points sit in the PT array of a surface line, with Y holding
' the elevation. It covers hit-testing points against detection paths, inserting a point on a
' segment, shifting coordinates and reporting coordinate extents. It also reorders arrays of
' surface lines by copying contents between slots, draws a soil property table and soil change
' notes, extends layer and water lines to the second wall, and collects intersections with a
' segment. DetectAndEditPoint fills in missing detection paths, and DetectPointPixel then tests
' those paths against the cursor. A separate class reads a DXF file chosen by the user, resets the
' design section, and imports lines, water and nails from the file.
Option Strict Off
Option Explicit On
Partial Module ModBorings


  Partial Public Class SurfaceLine

    ''' <summary>
    ''' Returns the index of the first point whose detection path contains pixel (MyX, MyY), or -1
    ''' if none does. Only that point is left selected. ChangeHasOccured is only ever set to True
    ''' here, so the caller must clear it beforehand.
    ''' </summary>
    Public Function DetectPointPixel(ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
      Dim ub As Integer = PT.GetUpperBound(0)
      Dim i As Integer
      Dim iSel As Integer = -1
      Dim IsSel(ub) As Boolean
      Dim ex As Exception
      ' Reading IsSelected throws when any point has no detection path. In that case every point
      ' gets a fresh zeroed path, so the stored status is read from those new paths.
      Try
        For i = 0 To ub
          IsSel(i) = PT(i).DetectPath.IsSelected 'Stores status
          PT(i).DetectPath.IsSelected = False 'Initialize
        Next i
      Catch ex
        For i = 0 To ub
          PT(i).DetectPath = New DetectionPath(nDesignSection, 0, 0, 0)
          IsSel(i) = PT(i).DetectPath.IsSelected 'Stores status
          PT(i).DetectPath.IsSelected = False 'Initialize
        Next i
      End Try

      For i = 0 To ub
        ' An error while testing one path is swallowed so the search goes on with the next point.
        Try
          If PT(i).DetectPath.IsDetected(MyX, MyY) Then
            iSel = i
            PT(i).DetectPath.IsSelected = True
            ' When paths overlap, the lower index wins because the search stops at the first hit.
            Exit For
          End If
        Catch ex
        End Try
      Next i

      ' Compares the selection state before and after the search. For example, if point 2 was
      ' selected and point 3 now is, IsSel(2)=True differs from False and a change is reported.
      For i = 0 To ub
        If IsSel(i) <> PT(i).DetectPath.IsSelected Then
          ChangeHasOccured = True
          Exit For
        End If

      Next i

      Return iSel
    End Function

    ''' <summary>
    ''' Only points with no detection path get one, so paths that already exist keep the geometry
    ''' they were generated with. The point index i is passed when each path is built.
    ''' </summary>
    Public Sub DetectAndEditPoint(ByRef g As Graphics, ByRef MyG As GraphSetting, ByRef MyD As DataSeriesSettings, ByRef Xcur As Double, ByRef Zcur As Double, ByRef MyI As ProjectInformation, ByRef nDES As Integer, ByRef Xo As Integer, ByRef Yo As Integer)
      Dim i As Integer
      Dim ub As Integer = PT.GetUpperBound(0)
      'Set detection paths.
      For i = 0 To ub
        If PT(i).DetectPath Is Nothing Then
          PT(i).DetectPath = New DetectionPath(nDES, 0, i, 0)
          PT(i).DetectPath.GenerateFromPoint(g, MyD, MyG, PT(i).X, PT(i).Y, Xo, Yo, PT(i).DetectPath)
        End If
      Next i
    End Sub

    ''' <summary>
    ''' Takes the coordinate limits from the project extents. X editing is disabled when the point
    ''' lies on or beyond the left or right boundary: with Left=0, Right=50 and X=0, EnableX becomes
    ''' False.
    ''' </summary>
    Public Sub EditPoint(ByRef nP As Integer, ByVal nDES As Integer, ByRef DS As DesignSection)
      If PT Is Nothing Then Exit Sub
      Dim ub As Integer = PT.GetUpperBound(0)
      ' Callers must pass nP of 0 or more, since only the upper bound is checked.
      If nP > ub Then Exit Sub

      Dim Xmin, Xmax, Zmin, Zmax As Double
      Dim EnableX As Boolean = True

      Xmin = DS.ProjectInfo.Left
      Xmax = DS.ProjectInfo.Right
      Zmax = DS.ProjectInfo.Top
      Zmin = DS.ProjectInfo.Bottom

      If PT(nP).X <= Xmin Or PT(nP).X >= Xmax Then EnableX = False
      Dim frm As New FRM_Coordinates(PT(nP).X, PT(nP).Y, EnableX, True, Xmin, Xmax, Zmin, Zmax, nDES)

    End Sub

    ''' <summary>
    ''' Same as the other overload, but the caller supplies the limits and whether X may be edited.
    ''' </summary>
    Public Sub EditPoint(ByRef nP As Integer, ByRef Xmax As Double, ByRef Xmin As Double, ByRef EnableX As Boolean, ByRef Zmin As Double, ByRef Zmax As Double, ByVal nDES As Integer)
      If PT Is Nothing Then Exit Sub
      Dim ub As Integer = PT.GetUpperBound(0)
      If nP > ub Then Exit Sub

      Dim frm As New FRM_Coordinates(PT(nP).X, PT(nP).Y, EnableX, True, Xmin, Xmax, Zmin, Zmax, nDES)
    End Sub

    ''' <summary>
    ''' Inserts a point at X inside the segment that strictly contains X, with its Y taken from
    ''' Y_Surface. The incoming nL is overwritten with the index of that segment. Example: X values
    ''' 0, 10, 20 and X=15 give nL=1; the point at index 2 moves to index 3 and (15, Y) goes in at
    ''' index 2.
    ''' </summary>
    Private Sub Split_Line(ByRef X As Double, ByRef nL As Integer)
      Dim i, ub As Integer
      Dim iP As Integer = nL + 1
      Dim Y As Double

      ub = PT.GetUpperBound(0)
      Dim uL As Integer = ub - 1

      For i = 0 To uL
        If X > PT(i).X And X < PT(i + 1).X Then
          nL = i
          GoTo Calc
        End If
      Next i
      ' No segment strictly contains X, because X lies outside the line or equals a vertex, so the
      ' line is left unchanged.
      Exit Sub

Calc:
      If X = PT(nL + 1).X Or X = PT(nL).X Then Exit Sub
      iP = nL + 1
      ' Y is computed before the array grows, so it comes from the line without the new point.
      Y = Y_Surface(X)

      'Redim Place
      ub = PT.GetUpperBound(0)
      ReDim Preserve PT(ub + 1)

      ' Shifts from the end backwards so that no point is overwritten before it has been copied
      ' up.
      For i = ub To nL + 1 Step -1
        PT(i + 1).X = PT(i).X
        PT(i + 1).Y = PT(i).Y

      Next i
      PT(iP).X = X
      PT(iP).Y = Y

    End Sub


    ''' <summary>
    ''' Shifts every point by (DX, DZ). If PT is Nothing the error is swallowed and nothing moves.
    ''' </summary>
    Public Sub Move(ByVal DX As Double, ByVal DZ As Double)
      Dim i As Integer

      Try
        Dim ub As Integer = PT.GetUpperBound(0)
        For i = 0 To ub
          PT(i).X += DX
          PT(i).Y += DZ
        Next i
      Catch ex As Exception

      End Try

    End Sub


    ''' <summary>
    ''' Shifts the points of SL, not those of this instance. There is no error handling, so an SL
    ''' with no points throws.
    ''' </summary>
    Public Sub MoveCoordinates(ByRef DX As Double, ByRef DZ As Double, ByRef SL As ModBorings.SurfaceLine)
      Dim ub, i As Integer

      ub = SL.PT.GetUpperBound(0)
      For i = 0 To ub
        SL.PT(i).X += DX
        SL.PT(i).Y += DZ
      Next i

    End Sub

    ''' <summary>
    ''' Errors are swallowed, so a failure part way through leaves the earlier lines shifted and the
    ''' later ones not.
    ''' </summary>
    Public Sub MoveCoordinates(ByRef DX As Double, ByRef DZ As Double, ByRef SL() As ModBorings.SurfaceLine)
      Dim ub, i As Integer

      Try
        ub = SL.GetUpperBound(0)
        For i = 0 To ub
          SL(i).MoveCoordinates(DX, DZ, SL(i))
        Next i
      Catch ex As Exception

      End Try
    End Sub
    ''' <summary>
    ''' Grows the array by one and moves contents up from iIns with Copy(source, target), then
    ''' copies SLinsert into slot iIns. A Nothing array gives ub=-1, so SLinsert becomes the only
    ''' element. Example: ub=2 and iIns=1 copy 2→3 and 1→2, then SLinsert goes into slot 1. Setting
    ''' iIns=ub1 appends.
    ''' </summary>
    Public Sub InsertInArray(ByRef SL() As ModBorings.SurfaceLine, ByRef iIns As Integer, ByRef SLinsert As ModBorings.SurfaceLine)
      Dim ub, ub1, i As Integer
      Try
        ub = SL.GetUpperBound(0)
      Catch ex As Exception
        ub = -1
      End Try
      ub1 = ub + 1
      ReDim Preserve SL(ub1)
      ' The new end slot needs an instance for Copy to write into.
      SL(ub1) = New ModBorings.SurfaceLine

      If iIns < ub1 Then
        For i = ub1 To iIns + 1 Step -1
          Copy(SL(i - 1), SL(i))
        Next i

        Copy(SLinsert, SL(iIns))

      Else
        Copy(SLinsert, SL(iIns))
      End If
    End Sub

    ''' <summary>
    ''' Swaps the contents of slots i1 and i2 through a temporary line. The element objects stay
    ''' where they are and only their data is copied.
    ''' </summary>
    Public Sub MoveWithinArray(ByRef SL() As ModBorings.SurfaceLine, ByRef i1 As Integer, ByRef i2 As Integer)
      Dim sl_temp As New ModBorings.SurfaceLine
      sl_temp.Copy(SL(i1), sl_temp)
      SL(i2).Copy(SL(i2), SL(i1))
      sl_temp.Copy(sl_temp, SL(i2))
    End Sub

    ''' <summary>
    ''' Any error jumps to L0, which can leave the array partly shifted. Removing the only element
    ''' sets the array to Nothing.
    ''' </summary>
    Public Sub DeleteFromArray(ByRef SL() As ModBorings.SurfaceLine, ByRef i1 As Integer)
      On Error GoTo L0
      If SL Is Nothing Then Exit Sub
      Dim i As Integer
      Dim ub As Integer = SL.GetUpperBound(0)

      If i1 < 0 Or i1 > ub Then Exit Sub

      If ub = 0 Then
        SL = Nothing
      Else
        If i1 = ub Then
          ReDim Preserve SL(ub - 1)
        Else
          ' Moves contents down over the deleted slot and then trims the last one. Example: ub=3
          ' and i1=1 copy 2→1 and 3→2, then the array is resized to upper bound 2.
          For i = i1 To ub - 1
            SL(i).Copy(SL(i + 1), SL(i))
          Next i
          ReDim Preserve SL(ub - 1)
        End If
      End If
L0:
    End Sub

    ''' <summary>
    ''' Seeds the result with the first point and scans all points. If PT is Nothing the error is
    ''' swallowed and 0 is returned; the other three extent functions follow the same pattern.
    ''' </summary>
    Public Function ReturnMaxX() As Double
      'Return the farthest X
      Dim i, ub As Integer
      Dim MaxX As Double

      Try
        ub = PT.GetUpperBound(0)
        MaxX = PT(0).X

        For i = 0 To ub
          MaxX = Math.Max(PT(i).X, MaxX)
        Next i

      Catch ex As Exception

      End Try

      Return MaxX
    End Function

    Public Function ReturnMinX() As Double
      'Return the lowest X
      Dim i, ub As Integer
      Dim MinX As Double

      Try
        ub = PT.GetUpperBound(0)
        MinX = PT(0).X

        For i = 0 To ub
          MinX = Math.Min(PT(i).X, MinX)
        Next i

      Catch ex As Exception

      End Try

      Return MinX
    End Function

    ''' <summary>
    ''' Z extents are read from the Y field of the points.
    ''' </summary>
    Public Function ReturnMaxZ() As Double
      'Return the highest Z
      Dim i, ub As Integer
      Dim MaxZ As Double

      Try
        ub = PT.GetUpperBound(0)
        MaxZ = PT(0).Y

        For i = 0 To ub
          MaxZ = Math.Max(PT(i).Y, MaxZ)
        Next i

      Catch ex As Exception

      End Try

      Return MaxZ
    End Function

    Public Function ReturnMinZ() As Double
      'Return the lowest Z
      Dim i, ub As Integer
      Dim MinZ As Double

      Try
        ub = PT.GetUpperBound(0)
        MinZ = PT(0).Y

        For i = 0 To ub
          MinZ = Math.Min(PT(i).Y, MinZ)
        Next i

      Catch ex As Exception

      End Try

      Return MinZ
    End Function
    ''' <summary>
    ''' Fills a grid str(column, row): row 0 holds headers, row 1 holds units, and row iL+2 holds
    ''' layer line iL. Columns 0-5 are always present. Three spring columns are added when stage 0
    ''' uses springs, and three nail columns when soil nails exist and stage MyN analyzes slope
    ''' stability. Colors holds one brush per row: the text color for the two header rows and the
    ''' soil color for each layer row.
    ''' </summary>
    Public Sub DrawSoilPropertyTable(ByRef g As Graphics, ByRef DS As DesignSection, ByRef MyN As Integer, ByVal MyXo As Integer, ByVal MyZo As Integer, ByRef MyI As ProjectInformation, ByRef MyG As GraphSetting, ByRef MyFont As Font, ByRef MyFcolor As Color)
      Dim str(,) As String
      Dim wh As String
      Dim Cs, Su, Fr As String
      Dim i, iL, ir, ir1, ir2, N, isP, i1 As Integer
      Dim isNails As Boolean
      Dim aStr As String
      Dim MySmallFont As New System.Drawing.Font(MyFont.FontFamily, 6, FontStyle.Regular)
      Dim Colors() As Brush
      ' ir2 is the last column index: 5 for the base columns, 8 with springs or with nails alone,
      ' and 11 with both.
      ir2 = 5
      If DS.Stages(0).UseSprings Then
        ir2 += 3
      End If
      If DS.SoilNails IsNot Nothing Then
        If DS.Stages(MyN).AnalyzeSlopeStability Then
          ir2 += 3
          isNails = True
        End If
      End If

      ' i1 is the last row index. With three layer lines, GetUpperBound gives 2, so i1=4 and the
      ' rows run 0..4.
      i1 = DS.LayerLines.GetUpperBound(0) + 2 'empty row for headers.

      ReDim str(ir2, i1)

      ReDim Colors(i1)
      Colors(0) = New SolidBrush(MyFcolor)

      i = 0
      str(0, i) = "Soil"
      str(1, i) = "gt"
      str(2, i) = "c'"
      str(3, i) = "Su"
      str(4, i) = "Fr'"
      str(5, i) = "OCR"

      i = 1
      Colors(1) = New SolidBrush(MyFcolor)
      str(0, i) = "Name"
      str(1, i) = "(" & DS.ProjectInfo.UnitDS & ")"
      str(2, i) = "(" & DS.ProjectInfo.UnitC & ")"
      str(3, i) = "(" & DS.ProjectInfo.UnitC & ")"
      str(4, i) = "(deg)"
      str(5, i) = " "
      For iL = 0 To DS.LayerLines.GetUpperBound(0)
        ir = iL + 2
        ' Looks up the soil index N for this layer, passing the stage number MyN.
        N = DS.LayerLines(iL).ReturnMyIndex(DS.LayerLines(iL), MyN)
        Colors(ir) = New SolidBrush(Soils(N).Color)
        ' Under Option Strict Off the rounded numbers are stored in these String variables by
        ' implicit conversion.
        Cs = Math.Round(Soils(N).c, 2)
        Su = Math.Round(Soils(N).Su, 2)
        Fr = Math.Round(Soils(N).FR, 1)
        ' For clay, c' is shown as a dash unless springs or slope stability are used.
        ' UndrainedAnalysis 0 and 1 set the shown friction to 0, and case 2 sets it to 0 only for
        ' soils flagged undrained. Non-clay soils show a dash for Su and get no suffix.
        If Soils(N).IsClay Then

          If Not DS.Stages(0).UseSprings And Not DS.Stages(MyN).AnalyzeSlopeStability Then
            Cs = " - "
          End If

          Select Case DS.Stages(MyN).UndrainedAnalysis
            Case 0
              wh = " (DR.)"
              Fr = 0

            Case 1
              wh = " (UND.)"
              Fr = 0

            Case 2
              If Soils(N).IsUndrained Then
                Fr = 0
                wh = " (UND.)"
              Else
                wh = " (DR.)"
              End If

          End Select

        Else
          Su = " - "
          wh = ""

        End If

        str(0, ir) = Soils(N).Name & wh
        str(1, ir) = Math.Round(Soils(N).gt, 2)
        str(2, ir) = Cs
        str(3, ir) = Su
        str(4, ir) = Fr
        str(5, ir) = Math.Round(DS.LayerLines(iL).OCR, 3)


      Next iL

      ' Spring columns start at index 6. isP remembers that start so every layer row writes into
      ' the same columns.
      ir1 = 6
      isP = ir1
      If DS.Stages(0).UseSprings Then

        i = 0
        str(ir1, i) = "FrCV"
        str(ir1 + 1, i) = "FrPK"
        str(ir1 + 2, i) = "Elastic param."

        i = 1
        str(ir1, i) = "(deg)"
        str(ir1 + 1, i) = "(deg)"
        str(ir1 + 2, i) = "E= " & DS.ProjectInfo.UnitS & ", Kvc= " & DS.ProjectInfo.UnitF & "/" & DS.ProjectInfo.UnitL & "3"

        For iL = 0 To DS.LayerLines.GetUpperBound(0)
          ir1 = isP
          ir = iL + 2
          N = DS.LayerLines(iL).ReturnMyIndex(DS.LayerLines(iL), MyN)
          If Soils(N).IsClay Then
            str(ir1, ir) = Math.Round(Soils(N).FRcv, 1)
            str(ir1 + 1, ir) = Math.Round(Soils(N).FRpeak, 1)
          Else
            str(ir1, ir) = "-"
            str(ir1 + 1, ir) = "-"
          End If
          aStr = " "
          Select Case Soils(N).Model
            Case 0
              aStr = "E= " & Math.Round(Soils(N).E, 0) & ", Eur= " & Math.Round(Soils(N).Eur, 0)
            Case 1
              aStr = "E= " & Math.Round(Soils(N).E, 0) & ", Eur=" & Math.Round(Soils(N).Eur, 0) & " e= " & Math.Round(Soils(N).m, 3)

            Case 2
              aStr = "kvc= " & Math.Round(Soils(N).f, 0) & ", kur= " & Math.Round(Soils(N).kur, 0)

            Case 3
              aStr = "Eu= " & Math.Round(Soils(N).Eu, 0) & " " & DS.ProjectInfo.UnitS

          End Select

          str(ir1 + 2, ir) = aStr



        Next iL

        ' After the spring columns the nail columns start at 9. Without springs isP stays 6, so
        ' the nail columns take 6-8.
        ir2 = 9
        ir1 = 9
        isP = 9
      End If

      If isNails Then
        ir = 0
        str(ir1, ir) = "Pl"
        str(ir1 + 1, ir) = "kS.Nails"
        str(ir1 + 2, ir) = "qS.Nails"

        ir = 1
        str(ir1, ir) = "(" & DS.ProjectInfo.UnitE & ")"
        str(ir1 + 1, ir) = "(" & DS.ProjectInfo.UnitS & ")"
        str(ir1 + 2, ir) = "(" & DS.ProjectInfo.UnitQ & ")"

        For iL = 0 To DS.LayerLines.GetUpperBound(0)
          ' ir1 is reset for each row because the header rows and earlier layer rows used the same
          ' variable.
          ir1 = isP
          ir = iL + 2
          N = DS.LayerLines(iL).ReturnMyIndex(DS.LayerLines(iL), MyN)
          str(ir1, ir) = Math.Round(Soils(N).PL, 1)
          str(ir1 + 1, ir) = Math.Round(Soils(N).Ks_Nails, 1)
          str(ir1 + 2, ir) = Math.Round(Soils(N).BondNails, DS.ProjectInfo.RoundF)
        Next iL

      End If

      Call DrawTableGR(g, True, 0, 0, 1, MyXo, MyZo, str, False, "Soil properties", 6, 300, MyFont, MySmallFont, True, Colors, MyFcolor, DS.CustomSoilLineTablePosition)
      ' The small font and the row brushes are created here, so they are disposed after the table
      ' is drawn.
      MySmallFont.Dispose()
      For i = 0 To Colors.GetUpperBound(0)
        If Colors(i) IsNot Nothing Then Colors(i).Dispose()
      Next i


    End Sub

    ''' <summary>
    ''' For each layer line, draws the change text from RETURN_SoilChangeString for stage MyN when
    ''' it is not empty. The text sits at the left project boundary, 2 pixels below the line's first
    ''' point. Any error ends the loop silently, and the brushes are still disposed.
    ''' </summary>
    Public Sub DrawSoilChanges(ByRef g As System.Drawing.Graphics, ByRef DS As DesignSection, ByRef MyN As Integer, ByVal MyXo As Integer, ByVal MyZo As Integer, ByRef MyI As ProjectInformation, ByRef MyG As GraphSetting, ByRef MyFont As System.Drawing.Font, ByRef MyFcolor As System.Drawing.Color)

      Dim i, ix, iy As Integer
      Dim cBrushBlack As New System.Drawing.SolidBrush(Color.Black)
      Dim cBrushSoilArea As New System.Drawing.SolidBrush(Color.Black)
      Dim ChangeString As String
      ' Converts the project's left edge to a screen x using the graph offset and scale.
      ix = MyXo + (DS.ProjectInfo.Left - MyG.Xmin) * MyG.ScaleX
      Try
        For i = 0 To DS.LayerLines.GetUpperBound(0)
          ChangeString = RETURN_SoilChangeString(DS.Soil_Changes, DS.LayerLines(i).Index, MyN, GeneralInfo.UnitSystem, Soils, i, DS.LayerLines)
          If ChangeString <> "" Then
            ' The screen y grows downward from Ymax. With Ymax=10, Y=4, ScaleY=20 and MyZo=50,
            ' iy=170 and the text is drawn at 172.
            iy = MyZo + MyG.ScaleY * (MyG.Ymax - DS.LayerLines(i).PT(0).Y)
            g.DrawString(ChangeString, MyFont, cBrushSoilArea, ix, iy + 2)

          End If

        Next i


      Catch ex As Exception

      End Try
      cBrushBlack.Dispose()
      cBrushSoilArea.Dispose()

    End Sub

    ''' <summary>
    ''' In custom line mode, any layer line that ends left of Xwall gets a point appended at Xwall
    ''' with the same Y as its current last point. Xwall is the X of the last point of the stage 0
    ''' right-side surface. Example: a line ending at (12, -3) with Xwall=20 gains (20, -3). Custom
    ''' water surfaces of each stage are extended in the same way. Outside custom line mode Xwall
    ''' keeps 0, so the water step compares against 0.
    ''' </summary>
    Public Sub AddPointsFor2ndWall(ByRef DS As DesignSection)
      Dim i, ub, ubp, Xwall As Double
      If DS.UseCustomLineMode = False Then

      Else
        If DS.LayerLines IsNot Nothing Then
          Xwall = DS.StagesR(0).SurfaceR(DS.StagesR(0).SurfaceR.GetUpperBound(0)).X


          For i = 0 To DS.LayerLines.GetUpperBound(0)
            If DS.LayerLines(i).PT IsNot Nothing Then
              ubp = DS.LayerLines(i).PT.GetUpperBound(0)
              If DS.LayerLines(i).PT(ubp).X < Xwall Then
                ReDim Preserve DS.LayerLines(i).PT(ubp + 1)
                DS.LayerLines(i).PT(ubp + 1).X = Xwall
                DS.LayerLines(i).PT(ubp + 1).Y = DS.LayerLines(i).PT(ubp).Y

              End If
            End If

          Next i

        End If

      End If


      For i = 0 To DS.Stages.GetUpperBound(0)
        If DS.Water(0).UseCustomSurface(i) Then 'copy the leftwall surface
          If DS.Water(0).CustomSurface(i) IsNot Nothing Then
            ub = DS.Water(0).CustomSurface(i).PT.GetUpperBound(0)
            If DS.Water(0).CustomSurface(i).PT(ub).X < Xwall Then
              ReDim Preserve DS.Water(0).CustomSurface(i).PT(ub + 1)
              DS.Water(0).CustomSurface(i).PT(ub + 1).X = Xwall
              DS.Water(0).CustomSurface(i).PT(ub + 1).Y = DS.Water(0).CustomSurface(i).PT(ub).Y
            End If
          End If
        End If
      Next i

    End Sub

    ''' <summary>
    ''' Appends to Pint every intersection of segment PT1-PT2 with a segment of this line, keeping
    ''' the entries already there. Returns True whenever Pint ends up non-empty, including from
    ''' earlier entries. Duplicates are removed only when there are at least three entries
    ''' (ub&gt;1).
    ''' </summary>
    Public Function PathLineIntersections(ByRef PT1 As Dpoint, ByRef PT2 As Dpoint, ByRef Pint() As Dpoint, ByVal OptRemoveDuplicates As Boolean) As Boolean
      'This recalculated "Pint" which is an existing line.
      PathLineIntersections = False
      Dim ub As Integer = -1

      If Not Pint Is Nothing Then ub = Pint.GetUpperBound(0)

      Dim i As Integer
      Dim xint, yint As Double
      For i = 0 To PT.GetUpperBound(0) - 1
        If LineSegmentsIntesect(PT(i), PT(i + 1), PT1, PT2, xint, yint) = True Then
          ub += 1
          ReDim Preserve Pint(ub)
          Pint(ub).X = xint
          Pint(ub).Y = yint

        End If

      Next i
      If ub > 1 Then
        If OptRemoveDuplicates Then Array_removeDuplicates(Pint)
      End If


      If ub >= 0 Then


        PathLineIntersections = True
      End If
    End Function

    ''' <summary>
    ''' RebuildBoring starts as True, so the boring at DS.BoringIndex is always rebuilt: from the
    ''' first layer line when there are layer lines, otherwise as a new boring whose EL(1) equals
    ''' its Z. On Error Resume Next skips any failing statement and moves on. The loop then resets
    ''' every boring from index 1 upward that has no elevations.
    ''' </summary>
    Public Function CheckBoringWhenCustomLayerIsDeselected(ByRef DS As DesignSection)
      Dim RebuildBoring As Boolean = True

      On Error Resume Next
      If Borings(DS.BoringIndex).EL Is Nothing Or Borings(DS.BoringIndex).EL.GetUpperBound(0) = 0 Then
        RebuildBoring = True
      End If
      If RebuildBoring Then
        Dim i As Integer = DS.BoringIndex
        If DS.LayerLines IsNot Nothing Then
          ResetBoringFromLine(Borings(i), DS.LayerLines(0))
        Else
          SetNewBoring(Borings(i))
          Borings(i).EL(1) = Borings(i).Z

        End If
      End If
      If DS.LayerLines IsNot Nothing Then
        For i As Integer = 1 To Borings.GetUpperBound(0)
          If Borings(i).EL Is Nothing Then
            If DS.LayerLines IsNot Nothing Then
              ResetBoringFromLine(Borings(i), DS.LayerLines(0))
            Else
              SetNewBoring(Borings(i))
              Borings(DS.BoringIndex).EL(1) = Borings(i).Z
            End If
          End If
        Next i
      End If

    End Function
    ''' <summary>
    ''' Acts only on a boring with no elevation array or a single entry. Such a boring is set up as
    ''' new, and its top elevation, its first layer, OCR and Ko are taken from the line's first
    ''' point and its soil. Borings with more elevations are left untouched.
    ''' </summary>
    Public Sub ResetBoringFromLine(ByRef B As Boring, ByRef L As SurfaceLine)
      'When a line is converted into a custom line
      'Reset Borings.
      On Error Resume Next
      If B.EL Is Nothing Or B.EL.GetUpperBound(0) = 0 Then
        SetNewBoring(B)
        B.EL(1) = L.PT(0).Y
        B.Z = L.PT(0).Y
        B.EL(0) = L.PT(0).Y
        B.LayerName(1) = Soils(L.Index).Name
        B.Layers(1) = L.Index
        B.OCR(1) = L.OCR
        B.Ko(1) = Soils(L.Index).KoNC

      End If

    End Sub

  End Class


  '*************************************************
  '**********IMPORT SLOPING GROUND
  '************************************************

  Partial Class ImportDXFslope

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Cancelling the dialog or a read result other than "OK" leaves the section unchanged.
    ''' Otherwise the section is cut down to one stage and one inactive wall, its supports, loads
    ''' and right wall are cleared, and it is marked not calculated. Layer lines and surface, water
    ''' and soil nails are then imported from the DXF layers. Finally the form supplies the wall
    ''' placement and X positions for adjusting the stage surfaces.
    ''' </summary>
    Public Sub ImportToDesignSection(ByRef DS As DesignSection)
      Dim oOFD As New OpenFileDialog
      oOFD.Filter = "DXF Files (*.dxf)|*.dxf|All Files (*.*)|*.*"

      If oOFD.ShowDialog = System.Windows.Forms.DialogResult.OK Then
        '' Retrieve the file to open.

        Dim sFileName As String = oOFD.FileName

        Dim dxfo As New sgXCVlib.dxfImport

        Dim sString As String = dxfo.importDxfFile(sFileName)
        ' A file that could not be read leaves the section as it was.
        If sString <> "OK" Then Exit Sub
        Dim str As String() = dxfo.getLayers()
        ' ReDim Preserve to upper bound 0 keeps only the first stage and the first wall entries.
        ReDim Preserve DS.Stages(0)
        DS.Nstages = 0
        ReDim Preserve DS.MyWall(0)
        ReDim Preserve DS.MyWallIndex(0) 'uses indexing with wall.
        ReDim Preserve DS.MyRT_WallIndex(0)
        ReDim Preserve DS.MyWall(0).IsActive(0)

        DS.MyWall(0).IsActive(0) = False
        DS.Supports = Nothing
        DS.LineLoads = Nothing
        DS.WallElements = Nothing
        DS.PrescribedLoads = Nothing
        DS.Surcharges = Nothing
        DS.MomentLoads = Nothing
        DS.LinkIndex = 0
        DS.LinkToDesignSection = False
        DS.IsCalculated = False
        DS.UseRightWall = False
        DS.StagesR = Nothing

        'SubRoutine2: Import the layer lines of the DXF file and put im in DS.LayerLines
        ImportToLayerLinesAndSurface(dxfo, str, DS)
        ImportToWaterLayer(dxfo, str, DS)
        'SubRoutine10: Import the soil nails
        ImportSoilNails(dxfo, str, DS)

        Dim useRightXwall As Boolean = True
        ' Needs the import to have produced at least one layer line with points, which is read
        ' here.
        Dim ubline As Integer = DS.LayerLines(0).PT.GetUpperBound(0)

        ' Ground that rises from the first point to the last defaults the wall to the left side.
        ' For example, first Y=0 and last Y=5 give useRightXwall=False.
        If DS.LayerLines(0).PT(0).Y < DS.LayerLines(0).PT(ubline).Y Then
          useRightXwall = False
        End If

        Dim aXmin As Double = DS.LayerLines(0).ReturnMinX
        Dim aXmax As Double = DS.LayerLines(0).ReturnMaxX

        Dim Frm As New FRM_ImportDXF(aXmin, aXmax, useRightXwall)

        Call AdjustStageSurfaces(True, DS, Frm.PlaceType, Frm.Xwall1, Frm.Xwall2)

        Dim k As Integer = dxfo.countPolylinesInLayer("layer_1")

      End If

    End Sub

  End Class


End Module
