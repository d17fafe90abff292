' Shows one result diagram or cost or summary table for a design section, chosen by an integer
' type code passed to a constructor. Each drawing constructor stores the section index, its stage
' count and the type code. It may also resolve a graph definition into MyGR, then calls
' Call_routines123 once to draw. Call_routines123 clears the form's surface and dispatches on
' MyGRtype to module-level drawing routines that read shared DesignSections, DEEP_COST and nWINDEX
' state. Except where a branch exits early, it then draws the MyGR result graph onto the Graph
' control.
Option Strict Off
Option Explicit On

Imports NORNETO.MOD_Reports
Imports NORNETO.MODprojectInfo
Imports System.Windows.Forms
Imports System.Windows.Forms.Form

Public Class FRM_ResultDiagram_new
    ''' <summary>
    ''' Graph definition read by Draw_ResultGraph_new; filled by SetStandardGraph or taken from the
    ''' first report's graph list.
    ''' </summary>
    Private MyGR As Graph_I
    ''' <summary>
    ''' Type code that selects the drawing branch; the report-graph constructor sets it to 0, which
    ''' matches none of the special branches, so only the result graph is drawn.
    ''' </summary>
    Private MyGRtype As Integer
    Private nSectionCur As Integer
    Private nStages As Integer
    ''' <summary>
    ''' These two fonts are handed only to the statistical summary tables of types 17 and 18.
    ''' </summary>
    Private MyFontTitle As New Font("Times New Roman", 10, FontStyle.Bold)
    Private MyFontCells As New Font("Times New Roman", 10, FontStyle.Regular)
    ''' <summary>
    ''' Draws nothing; after localization it registers this form's controls under node of xDoc, so
    ''' InitializeComponent must already have built them.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        Call AddControlFormToXml(Me, xDoc, node)

    End Sub
    ''' <summary>
    ''' Draws type n for stage stageNo of wall wallNo, after building the standard graph definition
    ''' for that stage and wall.
    ''' </summary>
    Sub New(ByVal n As Integer, ByVal nSectionCur1 As Integer, ByVal stageNo As Integer, ByVal wallNo As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        nSectionCur = nSectionCur1
        nStages = DesignSections(nSectionCur).Nstages
        ' A negative wall number falls back to the first wall, so -1 draws wall 0.
        If wallNo < 0 Then wallNo = 0
        MyGRtype = n

        Dim curve As correlationControl.GraphCurve
        ' Type 15 draws a Clough chart that never reads MyGR, so no standard graph is built for
        ' it.
        If n <> 15 Then
            Try
                ' An exception here is caught and its message shown. MyGR then keeps whatever value it had
                ' before.
                SetStandardGraph(n, stageNo, MyGR, DesignSections(nSectionCur).MyWall(wallNo))
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

        End If


        curve = Nothing
        ' Drawing happens once here, on the designer-built Graph control, using the form's current
        ' size.
        Call Call_routines123(Graph, stageNo, wallNo)

    End Sub

    ''' <summary>
    ''' Draws a graph defined in the first report, at position graphic in its graph list; with
    ''' MyGRtype 0 only the final result-graph step of Call_routines123 takes effect.
    ''' </summary>
    Sub New(ByVal graphic As Integer, ByVal nSectionCur1 As Integer, ByVal stageNo As Integer, ByVal wallNo As Integer, ByVal globally As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        nSectionCur = nSectionCur1
        nStages = DesignSections(nSectionCur).Nstages
        If wallNo < 0 Then wallNo = 0
        MyGR = MyReports(0).graph(graphic)
        MyGRtype = 0

        Dim curve As correlationControl.GraphCurve = Nothing
        Call Call_routines123(Graph, stageNo, wallNo)

    End Sub


    ''' <summary>
    ''' The standard graph is built for the section's current stage StageCur and the wall in
    ''' nWINDEX, while drawing uses stageNo and wallNo as passed; Index is forwarded for the slice
    ''' force polygon of type 30.
    ''' </summary>
    Sub New(ByVal n As Integer, ByVal nSectionCur1 As Integer, ByVal stageNo As Integer, ByVal wallNo As Integer, ByVal Index As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        nSectionCur = nSectionCur1


        nStages = DesignSections(nSectionCur).Nstages
        MyGRtype = n

        Dim nWallIndex As Integer = 0
        Dim curve As correlationControl.GraphCurve
        If n <> 15 Then
            Try
                nWallIndex = nWINDEX
                ' A negative global wall index is treated as the first wall.
                If nWallIndex < 0 Then nWallIndex = 0

                SetStandardGraph(n, DesignSections(nSectionCur).StageCur, MyGR, DesignSections(nSectionCur).MyWall(nWallIndex))
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

        End If


        curve = Nothing
        Call Call_routines123(Graph, stageNo, wallNo, Index)

    End Sub
    ''' <summary>
    ''' Margins are fixed: with an 800 by 600 form, WMAX is 800 - 40 = 760 and HMAX is 600 - 60 =
    ''' 540, so type 8 gets a plot area of 760 - 40 - 60 = 660 by 540 - 60 = 480.
    ''' </summary>
    Private Sub Call_routines123(ByRef graph As correlationControl.CorrelationValuePicker, ByVal stageNo As Integer, ByVal wallNo As Integer, Optional ByRef Index As Integer = -1)
        Using graph1 As Graphics = Me.CreateGraphics
        graph1.Clear(Color.White)

        Dim YU As Integer = 40
        Dim XR As Integer = 60
        Dim WMAX As Integer = Me.Width - YU
        Dim HMAX As Integer = Me.Height - XR
        Dim XO As Integer = 40
        Dim YO As Integer = 60

        Dim t As Integer = stageNo
        Dim x As New MODgraphs.GraphSetting
        ' Type 8 draws the cost-per-stage graph only when stage 0 is both calculated and costed;
        ' failures are ignored, and Exit Sub skips the result graph.
        If MyGRtype = 8 Then
            Try
                If DesignSections(nSectionCur).Stages(0).IsCalculated And DesignSections(nSectionCur).Stages(0).CostIsCalculated Then
                    Draw_TotalCostGraph_vs_STage_new(graph, DesignSections(nSectionCur).Stages, DEEP_COST(0), WMAX - XO - 60, HMAX - YO, YU, XR, XO, YO)
                End If
            Catch ex As Exception

            End Try
            Exit Sub
        ElseIf MyGRtype = 10 Then
            ' Cost tables for types 10 to 13 are drawn on the form itself at (20, 20) from stage
            ' t's costs; only type 10 exits early, while 11 to 13 go on to the result graph below.
            Try
                If DesignSections(nSectionCur).Stages(0).IsCalculated And DesignSections(nSectionCur).Stages(0).CostIsCalculated Then
                    Call Draw_ExcavationCostTable(Me, t, DesignSections(nSectionCur).Stages(t).Cost_S, DEEP_COST(0), 20, 20, DesignSections(nSectionCur).ProjectInfo)
                End If
            Catch ex As Exception

            End Try
            Exit Sub

        ElseIf MyGRtype = 11 Then
            Try
                If DesignSections(nSectionCur).Stages(0).IsCalculated And DesignSections(nSectionCur).Stages(0).CostIsCalculated Then
                    ' The wall cost table always uses the first wall, whatever wallNo is.
                    Call Draw_WallCostTable(Me, t, DesignSections(nSectionCur).Stages(t).Cost_S, DEEP_COST(0), DesignSections(nSectionCur).MyWall(0), 20, 20, DesignSections(nSectionCur).ProjectInfo)
                End If
            Catch ex As Exception

            End Try
        ElseIf MyGRtype = 12 Then
            Try
                If DesignSections(nSectionCur).Stages(0).IsCalculated And DesignSections(nSectionCur).Stages(0).CostIsCalculated Then
                    Call Draw_SupportCostTable(Me, t, DesignSections(nSectionCur).Stages(t).Cost_S, DEEP_COST(0), 20, 20, DesignSections(nSectionCur).ProjectInfo)
                End If
            Catch ex As Exception

            End Try
        ElseIf MyGRtype = 13 Then
            Try
                If DesignSections(nSectionCur).Stages(0).IsCalculated And DesignSections(nSectionCur).Stages(0).CostIsCalculated Then
                    Call Draw_DewateringCostTable(Me, t, DesignSections(nSectionCur).Stages(t).Cost_S, DesignSections(nSectionCur).Stages(t), DEEP_COST(0), 20, 20, DesignSections(nSectionCur).ProjectInfo)
                End If
            Catch ex As Exception

            End Try
        ElseIf MyGRtype = 14 Then
            Try
                ' Unlike the other cost branches, type 14 draws cost against time without checking
                ' the calculated flags.
                Draw_TotalCostGraph_vs_Time(Me, DesignSections(nSectionCur).Stages, ExpenseTrack, DEEP_COST(0), True)
            Catch ex As Exception

            End Try
        ElseIf MyGRtype = 15 Then
            Try
                Dim graph2 As Graphics
                graph2 = Me.CreateGraphics
                graph2.Dispose()
                ' The left wall's stages are drawn in red and, when a right wall is used, the
                ' right wall's stages in blue; the first Boolean argument is True for type 15 and
                ' False for type 16.
                Draw_Clough_new(graph, 60, 40, Me.Width, Me.Height, DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).ProjectInfo, True, x, True, Color.Red, DesignSections(nSectionCur).myInfo)
                If DesignSections(nSectionCur).UseRightWall Then
                    Draw_Clough_new(graph, 60, 40, Me.Width, Me.Height, DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).ProjectInfo, True, x, False, Color.Blue, DesignSections(nSectionCur).myInfo)
                End If
            Catch ex As Exception

            End Try
        ElseIf MyGRtype = 16 Then
            Try
                Dim graph2 As Graphics
                graph2 = Me.CreateGraphics
                Draw_Clough_new(graph, 60, 40, Me.Width, Me.Height, DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).ProjectInfo, False, x, True, Color.Red, DesignSections(nSectionCur).myInfo)
                If DesignSections(nSectionCur).UseRightWall Then
                    Draw_Clough_new(graph, 60, 40, Me.Width, Me.Height, DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).ProjectInfo, False, x, False, Color.Blue, DesignSections(nSectionCur).myInfo)
                End If
                graph2.Dispose()
            Catch ex As Exception

            End Try
        ElseIf MyGRtype = 17 Then
            Dim graph2 As Graphics
            graph2 = Me.CreateGraphics
            ' The global nWINDEX picks the wall: 0 draws the left wall's stages, 1 draws the right
            ' wall's only when UseRightWall is set, and any other value draws nothing.
            If nWINDEX = 0 Then
                DRAW_StatisticalSummaryTable(graph2, DesignSections(nSectionCur).Stages, False, GeneralInfo.UnitSystem, 40, 20, "For Wall: " & DesignSections(nSectionCur).MyWall(0).Name, DesignSections(nSectionCur), MyFontTitle, MyFontCells)
            End If
            If DesignSections(nSectionCur).UseRightWall And nWINDEX = 1 Then
                DRAW_StatisticalSummaryTable(graph2, DesignSections(nSectionCur).StagesR, False, GeneralInfo.UnitSystem, 40, 20, "For Wall: " & DesignSections(nSectionCur).MyWall(1).Name, DesignSections(nSectionCur), MyFontTitle, MyFontCells)
            End If
            graph2.Dispose()
        ElseIf MyGRtype = 18 Then
            Dim graph2 As Graphics
            graph2 = Me.CreateGraphics
            If nWINDEX = 0 Then
                ' Type 18 is the per-stage form of the type 17 table and takes stage t.
                DRAW_StatisticalSummaryTableStage(t, graph2, DesignSections(nSectionCur).Stages, False, GeneralInfo.UnitSystem, 40, 20, "For Wall: " & DesignSections(nSectionCur).MyWall(0).Name, DesignSections(nSectionCur), MyFontTitle, MyFontCells)
            End If
            If DesignSections(nSectionCur).UseRightWall And nWINDEX = 1 Then
                DRAW_StatisticalSummaryTableStage(t, graph2, DesignSections(nSectionCur).StagesR, False, GeneralInfo.UnitSystem, 40, 20, "For Wall: " & DesignSections(nSectionCur).MyWall(1).Name, DesignSections(nSectionCur), MyFontTitle, MyFontCells)
            End If
            graph2.Dispose()
        End If


        ' With a single wall the first wall is always used, so wallNo 1 with UseRightWall False
        ' still draws wall 0.
        If MyGRtype <> 15 And MyGRtype <> 16 Then
            Try
                If DesignSections(nSectionCur).UseRightWall = False Then
                    Draw_ResultGraph_new(graph, DesignSections(nSectionCur).MyWall(0), t, MyGR, 40, 60, WMAX, HMAX, 120, 50, DesignSections(nSectionCur))
                Else
                    Draw_ResultGraph_new(graph, DesignSections(nSectionCur).MyWall(wallNo), t, MyGR, 40, 60, WMAX, HMAX, 120, 50, DesignSections(nSectionCur))
                End If
            Catch ex As Exception

            End Try
        End If


        ' Type 30 draws, after the result graph, the force polygon of slice Index on stage t's
        ' slope surface; the default Index of -1 skips it.
        If MyGRtype = 30 Then
            Try
                If Index >= 0 Then
                    DesignSections(nSectionCur).Stages(t).SlopeSur.Slices(Index).GenerateSliceForcePolygon(graph, DesignSections(nSectionCur).Stages(t).SlopeSur.Slices(Index))

                End If

            Catch ex As Exception

            End Try
        End If


        End Using
    End Sub
    ''' <summary>
    ''' Delegates to the localization module to apply localized texts to this form.
    ''' </summary>
    Private Sub InitFormLocale()
        Call MOD_Localization.InitFormLocale(Me)
    End Sub

End Class
