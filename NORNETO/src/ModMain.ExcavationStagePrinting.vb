' Prints one excavation stage of a design section onto a printer page by calling drawing routines
' in a fixed order, so that later items paint over earlier ones. The order is soil layers,
' borings, ground surfaces, groundwater shading and tables, walls, loads, supports, results,
' notes, title and finally axes. Nearly every step sits in its own Try with an empty Catch, so a
' failure skips only that layer and the page still prints. The shared GraphSetting is first set to
' auto-scale with bounds from the project extents, and the auto-scale flags are cleared before the
' walls are drawn. The helper routines below turn data values into page pixels as origin + (value
' - min) × direction × scale, then draw or fill the resulting lines.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrintingLinks
Imports System.Drawing.Printing
Partial Module ModMain


    ''' <summary>
    ''' MyS is the left-side stage and MyN is its index; the right side uses DS.StagesR(MyN) and
    ''' DS.MyWall(1) only when DS.UseRightWall is True. Xo and Zo are the pixel origin of the plot
    ''' area. Show_Env and Fill_Env are passed straight to the results drawing.
    ''' </summary>
    Public Sub UpdateExcavationStagesP(ByRef MyF As PrintPageEventArgs, ByVal MyN As Integer, ByRef MyS As Stage,
                                        ByRef MyI As ProjectInformation, ByRef MyG As GraphSetting,
                                         ByVal Xo As Integer, ByVal Zo As Integer, ByRef MyWidth As Integer, ByRef MyHeight As Integer,
                                          ByVal Show_Env As Boolean, ByVal Fill_Env As Boolean, ByRef DS As DesignSection)
        'This is based on Update_ExcavationStages Located in ModMainGraphs
        Dim MyBuilding As Integer, Q As Integer, MyFill As Boolean

        ' Text offset handed to the surcharge, line load, prescribed load, point load and support
        ' routines: 20 when UnitSystem is below 2, and 0.5 for unit system 2 or higher.
        Dim TextY As Double = 20
        ' These three fonts are disposed at the end of the sub, after the last drawing call.
        Dim MyfontB As New Font("Verdana", 6)
        Dim Myfont As New Font("Verdana", 8)
        Dim MyFont2 As New Font("Verdana", 10)
        ' With auto-scale on, the layer, boring and surface routines work out their scale from the
        ' page size and from the bounds set on the next lines.
        MyG.UseAutoScale = True
        If MyI.UnitSystem >= 2 Then
            TextY = 0.5
        End If
        ' The bounds come from the project extents, with Top as Ymax and Bottom as Ymin.
        MyG.Xmax = MyI.Right
        MyG.Xmin = MyI.Left
        MyG.Ymax = MyI.Top
        MyG.Ymin = MyI.Bottom

        'Draw the Soil Layers
        Try
            ' Wall type 7 is drawn further down as a retaining wall, so its layers also get the
            ' matching DS.RT_Wal entry.
            If DS.MyWall(0).WallType <> 7 Then
                DrawLayersP(MyF, MyS, DS.MyWall(0), MyG, MyI, Xo, Zo, MyHeight, MyWidth, DS.BoringIndex)
            Else
                DrawLayersP(MyF, MyS, DS.MyWall(0), MyG, MyI, Xo, Zo, MyHeight, MyWidth, DS.BoringIndex, DS.RT_Wal(0)) ' ModMain
            End If
        Catch ex As Exception
        End Try
        Try
            ' The right-side layers use the right stage list and the second wall. The Try also
            ' absorbs an index error if fewer walls or stages exist.
            If DS.UseRightWall = True Then
                If DS.MyWall(1).WallType <> 7 Then
                    DrawLayersP(MyF, DS.StagesR(MyN), DS.MyWall(1), MyG, MyI, Xo, Zo, MyHeight, MyWidth, DS.BoringIndex)
                Else
                    DrawLayersP(MyF, DS.StagesR(MyN), DS.MyWall(1), MyG, MyI, Xo, Zo, MyHeight, MyWidth, DS.BoringIndex, DS.RT_Wal(1)) ' ModMain
                End If
            End If
        Catch ex As Exception
        End Try

        Try
        Catch ex2 As Exception
        End Try

        'Draw the Borings
        Try
            ' Borings is the module-level boring array. The routine draws only the boring chosen
            ' by DS.BoringIndex.
            DrawMyBoringsP(MyF, Borings, MyG, MyI, Xo, Zo, MyHeight, MyWidth, MyN, DS)
        Catch ex3 As Exception
        End Try

        Try
        Catch ex4 As Exception
        End Try

        'Draw the Ground Surface
        Try
            ' Draws the left stage's surfaces. DrawStageSurfaceP prints both the SurfaceL and
            ' SurfaceR polylines of the stage it is given.
            DrawStageSurfaceP(MyF, Xo, Zo, MyS, MyI, MyG, MyWidth, MyHeight, DS)
        Catch ex12 As Exception
        End Try
        Try
            If DS.UseRightWall = True Then
                DrawStageSurfaceP(MyF, Xo, Zo, DS.StagesR(MyN), MyI, MyG, MyWidth, MyHeight, DS)
            End If
        Catch ex12 As Exception
        End Try

        If MyS.FlowNetIsCalculated = True And DrawMyResults(11) = True Then
            Try
            Catch ex888 As Exception

            End Try
        End If

        'Draw the GWT contours
        If MyS.FlowNetIsCalculated = True And DrawMyResults(11) = True Then
            Try
                ' DrawMyResults(11) and DrawMyResults(12) pick between two shading routines for
                ' the same pore pressure grid, and both run if both flags are set.
                DrawGWTshadesUP(MyF, DS.MyWall(0), DS.Stages(MyN).Pwp, MyG, MyI, Xo, Zo, MyWidth, MyHeight, DS)
            Catch ex1013 As Exception

            End Try
        End If
        If MyS.FlowNetIsCalculated = True And DrawMyResults(12) = True Then
            Try
                DrawGWTshadesP(MyF, DS.MyWall(0), DS.Stages(MyN).Pwp, MyG, MyI, Xo, Zo, MyWidth, MyHeight, DS)
            Catch ex1013 As Exception

            End Try
        End If
        ' The groundwater grid is gated on DS.Stages(MyN) rather than MyS, and it takes
        ' DS.ProjectInfo instead of MyI.
        If DS.Stages(MyN).FlowNetIsCalculated = True And DrawMyResults(14) = True Then
            Try
                DrawGroundWaterGridP(MyF, DS.Stages(MyN).Pwp, MyG, DS.ProjectInfo, Xo, Zo, MyWidth, MyHeight)
            Catch ex5 As Exception
            End Try
        End If

        Try
            If DS.UseRightWall = False Then
            ElseIf DS.MyWall.GetUpperBound(0) > 0 Then
            End If
        Catch ex As Exception

        End Try

        'Draw the GWT
        Try
            If DS.UseRightWall = False Then
                ' With one wall the water table is drawn unclipped. With two walls, the left water
                ' runs from the left surface start to the right wall's X, and the right water runs
                ' from the right stage's surface start to GeneralInfo.Right.
                DrawGroundWaterTable(MyF.Graphics, DS.Water(0), DS.Stages(MyN), MyN, Xo, Zo, MyG, MyI, DS.MyWall(0), False, Nothing, Nothing, MyFill, MyBuilding, MyfontB)
            ElseIf DS.MyWall.GetUpperBound(0) > 0 Then
                DrawGroundWaterTable(MyF.Graphics, DS.Water(0), DS.Stages(MyN), MyN, Xo, Zo, MyG, MyI, DS.MyWall(0), True, DS.Stages(MyN).SurfaceL(0).X, DS.MyWall(1).X, MyFill, MyBuilding, MyfontB)
                DrawGroundWaterTable(MyF.Graphics, DS.Water(1), DS.StagesR(MyN), MyN, Xo, Zo, MyG, MyI, DS.MyWall(1), True, DS.StagesR(MyN).SurfaceL(0).X, GeneralInfo.Right, MyFill, MyBuilding, MyfontB)
            End If
        Catch ex As Exception 'Draw the GWT
        End Try
        ' Auto-scale is switched off before walls and loads, so those routines use MyG's stored
        ' ScaleX and ScaleY. The wall drawing below is not inside a Try, so an exception there
        ' leaves this sub.
        MyG.UseAutoScale = False
        MyG.UseAutoScaleX = False
        MyG.UseAutoScaleY = False

        'Draw the Wall
        Select Case DS.MyWall(0).WallType
            ' Types below 7 go to DrawMyWall and type 7 to the retaining wall routine; any type
            ' above 7 draws nothing.
            Case Is < 7
                DrawMyWall(MyF.Graphics, DS.MyWall(0), MyG, Xo, Zo, MyFill, MyBuilding, MyfontB, MyN, 0)
            Case 7
                'Draw the Retaining Wall

                Draw_RetainingWall(MyF.Graphics, MyG, Xo, Zo, DS.RT_Wal(0), Show_Reinforcement, MyI.UnitSystem, GeneralInfo, DS.MyWall(0).IsActive(MyN), Show_Dimensions)

        End Select
        'Draw the Right Wall
        If DS.MyWall.GetUpperBound(0) = 1 And DS.UseRightWall = True Then
            ' This runs only when exactly two walls exist (upper bound 1) and the right wall is
            ' enabled.
            Select Case DS.MyWall(1).WallType
                Case Is < 7
                    DrawMyWall(MyF.Graphics, DS.MyWall(1), MyG, Xo, Zo, MyFill, MyBuilding, MyfontB, MyN, 0)
                Case 7
                    'Draw the Retaining Wall

                    Draw_RetainingWall(MyF.Graphics, MyG, Xo, Zo, DS.RT_Wal(1), Show_Reinforcement, MyI.UnitSystem, GeneralInfo, DS.MyWall(1).IsActive(MyN), Show_Dimensions)

            End Select
        End If


        'Draw the Surcharges
        Try
            DrawSurchargesP(MyF, DS.Surcharges, MyN, Xo, Zo, MyG, MyI, MyWidth, MyHeight, TextY, DS)
        Catch ex As Exception

        End Try


        'DRAW Line Loads
        Try
            DrawLineLoadsP(MyF, DS.LineLoads, MyN, Xo, Zo, MyG, MyI, MyWidth, MyHeight, TextY)
        Catch ex11 As Exception

        End Try


        'DRAW Footings (Foundations)
        Try
            Draw_FootingsP(MyF, Footings, MyN, MyG, Xo, Zo, MyI, MyWidth, MyHeight)

        Catch ex11 As Exception

        End Try


        ' G is the printer Graphics, reused by every Graphics-based call below.
        Dim G As System.Drawing.Graphics = MyF.Graphics
        Dim YOff As Double

        'DRAW Nearby Structure Loads (Nearby Floors) - drawn under the horizontal prescribed loads
        '-----------------------------------------------------------------------------------
        Try
            ' YOff is half the left wall's L for unit systems 1 and 2. For any other unit system
            ' it stays 0.
            Select Case DS.MyInfo.UnitSystem
                Case 1
                    YOff = DS.MyWall(0).L / 2
                Case 2
                    YOff = DS.MyWall(0).L / 2
            End Select
            Draw_Buildings2D(MyN, G, Buildings, MyG, Xo, Zo, MyI, DS.MyWall(0).Y, Show_AllBuildings, YOff)
        Catch ex As Exception

        End Try
        ' -----------------------------------------------------------------------------------


        Try
            ' One Try wraps the whole loop, so an exception on any prescribed load skips all the
            ' loads after it. The same holds for the uniform surcharge loop.
            For Q = 0 To DS.PrescribedLoads.GetUpperBound(0)
                Call MOD_PrescribedConditions.Draw_PrescribedLoad(G, DS.PrescribedLoads(Q), MyN, MyG.ScaleX, MyG.ScaleY, Xo, Zo, MyI, TextY, Myfont)
            Next
        Catch ex As Exception

        End Try
        'Draw the SurchargesUniform Load
        Try
            ' Uniform area surcharges are read from the module-level list in MOD_Surcharges, not
            ' from DS.
            For Q = 0 To MOD_Surcharges.UniformAreaSurcharges.GetUpperBound(0)
                MOD_Surcharges.UniformSurcharge_Draw(MyN, G, MOD_Surcharges.UniformAreaSurcharges(Q), DS.MyWall(0).Y, Xo, Zo, MyG, MyI, TextY, Myfont)
            Next
        Catch ex As Exception

        End Try

        'Draw the Point loads - with Members in the location of the load.
        'Need to also use the Y location of the point load to select the member that it is to the left of
        Dim bb As Double

        Try
            ' bb is half the larger of 20 × wall W and the drop from wall Top to the lower of the
            ' first and last right-surface points. Example: W = 0.5 gives 10; Top = 12 with end Y
            ' values 8 and 5 gives 7; bb = 5, so the Y limits passed are wall Y − 5 and wall Y +
            ' 5.
            bb = 0.5 * Math.Max(20 * DS.MyWall(0).W, DS.MyWall(0).Top - Math.Min(DS.Stages(MyN).SurfaceR(0).Y, DS.Stages(MyN).SurfaceR(DS.Stages(MyN).SurfaceR.GetUpperBound(0)).Y))
            Call MOD_Surcharges.Pointloads_Draw(G, MOD_Surcharges.PointLoads, MyN, Xo, Zo, DS.GlobalXY, DS.MyInfo, TextY, DS.MyWall(0).Y - bb, DS.MyWall(0).Y + bb, Myfont)

        Catch ex As Exception
        End Try
        'Draw the Vehicle loads - with Members in the location of the load.
        'Need to also use the Y location of the Vehicle load to select the member that it is to the left of

        Try
            ' For vehicles the Y band is half the wall length on each side of the wall's Y.
            bb = 0.5 * DS.MyWall(0).L
            MOD_Surcharges.Vehicles_DrawSection(G, MyN, MOD_Surcharges.Vehicles, DS.GlobalXY, Xo, Zo, -1, -1, DS.MyInfo, DS.MyWall(0).Y - bb, DS.MyWall(0).Y + bb)

        Catch ex As Exception
        End Try
        '------------------------

        'Draw the Supports
        Try
            DrawSupportsP(MyF, MyN, DS.Supports, MyG, MyI, Xo, Zo, MyWidth, MyHeight, TextY, DS.MyInfo)
        Catch ex As Exception
        End Try

        'Draw results
        Try
            ' Draw_MyResultsP gets the envelope flags and the 8-point font.
            Draw_MyResultsP(MyN, MyF, Xo, Zo, MyHeight, MyWidth, Show_Env, Fill_Env, DS, Myfont)
        Catch ex As Exception
        End Try

        'Spring properties
        Try
            ' Spring properties print only when both module-level switches are set.
            If Show_SoilSpringParameters = True And IsCalculated = True Then
                Draw_SpringProp(G, MyN, DS.MyWall(0), MyG, TextY, Xo, Zo)
            End If
        Catch ex As Exception
        End Try


        'Print soil type correlation box
        Try
            If (DS.Stages(MyN).SoilCode_Use) Then
                ' The soil correlation box is placed 120 pixels above the bottom of the plot area
                ' and 40 pixels right of its left edge.
                Draw_SoilCode(G, MyN, DS.Stages(MyN), DS.GlobalXY, Xo, Zo + MyHeight - 120, Xo + 40, False, MyfontB) 'ModSoilCorrCalcMain
            End If
        Catch ex As Exception

        End Try
        If Show_Dimensions = True Then
            Try
                Draw_StageDimensions(G, MyN, MyfontB, MyG, DS.MyWall(0), MyS, DS.Supports, Xo, Zo, MyI, DS, Myfont) 'ModMainDraw
            Catch
            End Try
        End If

        If Show_Assumptions Then
            ' -----------------------------------------------
            Try
                ' Notes are skipped for retaining walls (type 7) on either side.
                If DS.MyWall(0).WallType <> 7 Then
                    DrawMyWallNote(G, DS.MyWall(0), MyG, Xo, Zo, MyHeight, MyWidth, True, DS, 0, MyN, MyfontB, 0, True)
                End If
                If DS.UseRightWall = True And DS.MyWall(1).WallType <> 7 Then
                    DrawMyWallNote(G, DS.MyWall(1), MyG, Xo, Zo, MyHeight, MyWidth, True, DS, 1, MyN, MyfontB, 0, True)
                End If
            Catch ex4 As Exception

            End Try
        End If

        'Draw the Title and Description for the analysis
        Try
            ' The section name uses the 10-point font.
            Call DrawSectionName(G, MyWidth, MyHeight, Xo, Zo, DS.Name, MyFont2)
        Catch
        End Try

        ' The printed grid is 20/5 for unit system 1 and 5/2.5 for unit system 2 or higher. Other
        ' values keep whatever MyG already held.
        Select Case MyI.UnitSystem
            Case 1
                MyG.MajorGridX = 20
                MyG.MinorGridX = 5
                MyG.MajorGridY = 20
                MyG.MinorGridY = 5
            Case Is >= 2
                MyG.MajorGridX = 5
                MyG.MinorGridX = 2.5
                MyG.MajorGridY = 5
                MyG.MinorGridY = 2.5
        End Select
        'Draw the Graph Axes
        Try
            ' Axes are drawn last, so they sit on top of every other layer.
            Call PrintGraphAxes(True, Xo, Zo, MyWidth, MyHeight, MyG, MyF)
        Catch ex As Exception
        End Try

        ' After printing, DS.GlobalXY gets its own spacing, which for unit system 2 or higher
        ' (3/0.5) differs from the printed grid.
        Select Case MyI.UnitSystem
            Case 1
                DS.GlobalXY.MajorGridX = 20
                DS.GlobalXY.MinorGridX = 5
                DS.GlobalXY.MajorGridY = 20
                DS.GlobalXY.MinorGridY = 5
            Case Is >= 2
                DS.GlobalXY.MajorGridX = 3
                DS.GlobalXY.MinorGridX = 0.5
                DS.GlobalXY.MajorGridY = 3
                DS.GlobalXY.MinorGridY = 0.5
        End Select
        ' The fonts are released once no drawing call remains.
        MyfontB.Dispose()
        Myfont.Dispose()
        MyFont2.Dispose()

    End Sub

    ''' <summary>
    ''' Copies the stage's SurfaceL points, then its SurfaceR points, into parallel X/Y arrays and
    ''' prints each as a series with DS.SurfaceSettings(0). UBz is passed as the last index, so each
    ''' series has UBz + 1 points.
    ''' </summary>
    Public Sub DrawStageSurfaceP(ByRef MyF As PrintPageEventArgs, ByVal MyXo As Integer, ByVal MyZo As Integer,
                                 ByRef MyS As Stage, ByRef MyI As ProjectInformation, ByRef MyG As GraphSetting, ByRef MyWidth As Integer,
                                  ByRef MyHeight As Integer, ByRef DS As DesignSection)
        'This reprints from the drawing series - will always draw both the left and right surfaces
        Dim MyStageX() As Double, MyStageY() As Double, UBz As Integer, i As Integer

        UBz = MyS.SurfaceL.GetUpperBound(0)
        ' ReDim without Preserve resizes the arrays for each side; the right side's copy fully
        ' overwrites the left's.
        ReDim MyStageX(UBz), MyStageY(UBz)
        For i = 0 To UBz
            MyStageX(i) = MyS.SurfaceL(i).X
            MyStageY(i) = MyS.SurfaceL(i).Y
        Next i
        Call PrintDataSeries(True, MyXo, MyZo, MyWidth, MyHeight, DS.SurfaceSettings(0), MyG, MyStageX, MyStageY, UBz, MyF)

        UBz = MyS.SurfaceR.GetUpperBound(0)
        ReDim MyStageX(UBz), MyStageY(UBz)
        For i = 0 To UBz
            MyStageX(i) = MyS.SurfaceR(i).X
            MyStageY(i) = MyS.SurfaceR(i).Y
        Next i
        Call PrintDataSeries(True, MyXo, MyZo, MyWidth, MyHeight, DS.SurfaceSettings(0), MyG, MyStageX, MyStageY, UBz, MyF)
    End Sub

    ''' <summary>
    ''' Builds a closed GraphicsPath through points 0 to nData inclusive, so nData is the last index
    ''' and not a count, then fills it with MyFillColor. Any exception is shown in a message box,
    ''' and the brush is disposed in Finally either way.
    ''' </summary>
    Public Sub FillDataSeriesP(ByRef ev As PrintPageEventArgs, ByVal Xo As Double, ByVal Yo As Double, ByRef MyD As DataSeriesSettings,
                              ByRef MyG As GraphSetting, ByRef Xval() As Double, ByRef Yval() As Double, ByVal nData As Integer,
                                ByVal MyFillColor As System.Drawing.Color, ByRef MyWidth As Integer, ByRef MyHeight As Integer)
        'Fills a shape

        Dim G As System.Drawing.Graphics
        Dim i As Integer
        Dim Xnew As Integer, Xold As Integer
        Dim Ynew As Integer, Yold As Integer
        Dim MyPen As System.Drawing.Pen
        Dim StartX As Integer, StartY As Integer
        Dim Ystart As Integer, Xstart As Integer
        Dim ScaleX As Double, ScaleY As Double
        Dim dirx As Integer, diry As Integer
        Dim Xmin As Double, Ymin As Double
        Dim MySolidBrush1 As New SolidBrush(Color.Black)

        Try
            MySolidBrush1.Color = MyFillColor
            ScaleX = MyG.ScaleX
            ScaleY = MyG.ScaleY

            If MyG.UseAutoScale = True Then
                ' Auto-scale leaves a 40-pixel horizontal and 50-pixel vertical margin. Example:
                ' MyWidth 540 with Xmin 0 and Xmax 100 gives 5 pixels per unit, so X = 30 maps to
                ' Xo + 150.
                ScaleX = (MyWidth - 40) / Math.Abs(MyG.Xmax - MyG.Xmin)
                ScaleY = (MyHeight - 50) / Math.Abs(MyG.Ymax - MyG.Ymin)
            End If
            ' A reversed axis measures from the maximum with direction −1, so the largest value
            ' lands at the origin.
            If MyG.ReverseX = False Then
                dirx = 1
                Xmin = MyG.Xmin
            Else
                dirx = -1
                Xmin = MyG.Xmax
            End If
            If MyG.ReverseY = False Then
                diry = 1
                Ymin = MyG.Ymin
            Else
                diry = -1
                Ymin = MyG.Ymax
            End If

            MyPen = MyD.MyPen
            ' Assigning to Integer rounds the pixel value. When ReverseY is False, larger Y values
            ' move down the page because GDI+ Y grows downward.
            Xold = Xo + (Xval(0) - Xmin) * dirx * ScaleX
            Yold = Yo + (Yval(0) - Ymin) * diry * ScaleY
            StartX = Xold
            StartY = Yold

            Dim myPath As New Drawing2D.GraphicsPath()
            For i = 1 To nData

                Xnew = Xo + (Xval(i) - Xmin) * dirx * ScaleX
                Ynew = Yo + (Yval(i) - Ymin) * diry * ScaleY
                myPath.AddLine(Xold, Yold, Xnew, Ynew)
                Xold = Xnew
                Yold = Ynew
            Next i
            'Draw line to connect the start to the end of the curve
            myPath.AddLine(Xold, Yold, StartX, StartY)
            ev.Graphics.FillPath(MySolidBrush1, myPath)
            myPath.Dispose()

        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            MySolidBrush1.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Draws only the boring at DS.BoringIndex and ignores the rest of MyB. Its left edge is origin
    ''' + (X − Xmin) × ScaleX − 5. When UseAutoScale is False, ScaleX stays 0, so the boring is
    ''' placed at MyXo − 5.
    ''' </summary>
    Public Sub DrawMyBoringsP(ByRef ev As PrintPageEventArgs, ByVal MyB() As Boring, ByRef MyG As GraphSetting,
                              ByVal MyI As ProjectInformation, ByVal MyXo As Integer, ByVal MyYo As Integer,
                              ByVal MyHeight As Integer, ByVal MyWidth As Integer, ByVal MyNst As Integer,
                              ByRef DS As DesignSection)
        'This subroutine draws the boring logs and marks
        'Get the X location of the first Boring Number - this is the one closest to the left side of the section
        'Since the borings are entered in sequential order - we only need to look at the X location of the start of the lowest boring number (# 0)

        Dim Ubg As Integer, iMyBor As Integer, MyX As Integer
        Ubg = MyB.GetUpperBound(0)

        Dim ScaleX As Double
        Dim ScaleY As Double

        If MyG.UseAutoScale = True Then
            ScaleX = (MyWidth - 40) / Math.Abs(MyG.Xmax - MyG.Xmin)
            ScaleY = (MyHeight - 50) / Math.Abs(MyG.Ymax - MyG.Ymin)
        End If
        iMyBor = DS.BoringIndex

        MyX = MyXo + (MyB(iMyBor).X - MyG.Xmin) * ScaleX - 5

        'Draw the Name of the first boring
        PrintBoringSection(True, MyB(iMyBor), MyG, MyX, MyYo, MyWidth, MyHeight, ev, MyNst, DS)

    End Sub

    ''' <summary>
    ''' Copies the Px/Pz points of DS.Surfaces(0) and prints them scaled by DS.GlobalXY rather than
    ''' by the MyG passed in.
    ''' </summary>
    Public Sub DrawSurfaceP(ByRef ev As PrintPageEventArgs, ByRef MyG As GraphSetting,
                            ByVal MyI As ProjectInformation, ByVal MyXo As Integer, ByVal MyYo As Integer, ByVal MyHeight As Integer, ByVal MyWidth As Integer,
                           ByRef DS As DesignSection)
        'This just redraws the surface a printing event has occured
        'Must use surface(0) must use MyG.Scalex and scaleY because its printing
        Dim ibc As Integer, Ubc As Integer, MyStageX() As Double, MyStageY() As Double

        Ubc = DS.Surfaces(0).Px.GetUpperBound(0)
        ' The arrays are sized to the upper bound of Px. Pz is indexed over the same range, so it
        ' must have at least as many entries.
        ReDim MyStageX(Ubc), MyStageY(Ubc)
        For ibc = 0 To Ubc
            MyStageX(ibc) = DS.Surfaces(0).Px(ibc)
            MyStageY(ibc) = DS.Surfaces(0).Pz(ibc)
        Next ibc

        Call PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, DS.SurfaceSettings(0), DS.GlobalXY, MyStageX, MyStageY, Ubc, ev)

    End Sub

End Module
