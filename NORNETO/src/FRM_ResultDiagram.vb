' Shows one result diagram, cost table or summary table for one design section, chosen by an
' integer graph type fixed at construction, and prints the same content on one page. The numeric
' constructor stores the section index and graph type, prepares the graph settings in MyGR, then
' draws. Paint, Resize and Move all redraw through Call_routines123 on a fresh Graphics. The print
' menu builds a PrintDocument whose page handler calls Call_routines123P with fixed page sizes and
' adds a header. Both paths read DesignSections, DEEP_COST and nWINDEX at every draw, so they
' follow the current stage and wall.
Partial Public Class FRM_ResultDiagram

    '-------------------------------
    Dim MyGR As Graph_I
    ''' <summary>
    ''' Graph type that picks the branch in both draw routines. Types 8 and 10 to 18 have their own
    ''' branches; any other value draws only the result graph after the Select.
    ''' </summary>
    Dim MyGRtype As Integer
    ''' <summary>
    ''' Index into DesignSections. Every draw reads the section again instead of keeping a copy.
    ''' </summary>
    Dim nSectionCur As Integer
    ''' <summary>
    ''' Stage count copied once at construction. The draw routines take their stages from the
    ''' section instead.
    ''' </summary>
    Dim nStages As Integer

    ''' <summary>
    ''' Collects localizable text only: after the usual setup it adds the form to the XML under
    ''' node, then each context-menu item under the form's element. No section or graph type is set,
    ''' so nSectionCur and MyGRtype stay at zero.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        InitFormLocale()
        Dim formNode As System.Xml.XmlElement = MOD_Localization.AddControlFormToXml(Me, xDoc, node)
        For Each mnu As System.Windows.Forms.MenuItem In CNTM_1.MenuItems
            MOD_Localization.RecurseMenuItemItemXml(mnu, xDoc, formNode)
        Next
    End Sub

    ''' <summary>
    ''' n is the graph type and nSectionCur1 the index of the design section to show.
    ''' </summary>
    Public Sub New(ByVal n As Integer, ByVal nSectionCur1 As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Localizes the form and menu text before any drawing happens.
        InitFormLocale()
        nSectionCur = nSectionCur1
        nStages = DesignSections(nSectionCur).Nstages
        MyGRtype = n

        Dim wndex As Integer = 0
        ' Type 15 skips the graph-settings setup, because its Clough chart is drawn by Draw_Clough
        ' and never by Draw_ResultGraph.
        If n <> 15 Then
            ' Any failure here is ignored and MyGR is left as it was; the first draw below still
            ' runs.
            Try
                ' nWINDEX picks the wall; a negative value is clamped to 0, so -1 selects
                ' MyWall(0).
                wndex = nWINDEX
                If wndex < 0 Then wndex = 0
                SetStandardGraph(n, DesignSections(nSectionCur).StageCur, MyGR, DesignSections(nSectionCur).MyWall(wndex))
            Catch ex As Exception
            End Try
        End If
        ' First draw before the form is shown; the Paint handler draws again once the window is
        ' visible.
        Call_routines123()
    End Sub

    ''' <summary>
    ''' Drawing uses CreateGraphics rather than pe.Graphics, and Call_routines123 clears to white
    ''' first, so each paint redraws the whole client area.
    ''' </summary>
    Private Sub Form_Paint(ByVal sender As Object, ByVal pe As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Call_routines123()
    End Sub
    ''' <summary>
    ''' Resize redraws so that W and H follow the new form size.
    ''' </summary>
    Private Sub Form_Rezise(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Call_routines123()
    End Sub
    ''' <summary>
    ''' Moving the form also triggers a full redraw.
    ''' </summary>
    Private Sub Form_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        Call_routines123()
    End Sub
    Private Sub Call_routines123()
        ' A Graphics is created for each call and disposed, together with the two fonts, at the
        ' end or before each Exit Sub.
        Dim g As System.Drawing.Graphics = Me.CreateGraphics
        g.Clear(Drawing.Color.White)
        Dim IX, IY As Integer
        ' Margins: W and H are the form size minus 40 and 60, so an 800 x 600 form gives W = 760
        ' and H = 540.
        IX = 40 : IY = 60
        Dim W As Integer = MyBase.Width - IX
        Dim H As Integer = MyBase.Height - IY
        '----------------------------------------------------
        Dim O_X As Integer = 40
        Dim O_Y As Integer = 60
        Dim nWall As Integer      ' this number indicates the wall array number
        ' Read at each draw, so the tables and the graph follow the section's current stage.
        Dim nStage As Integer = DesignSections(nSectionCur).StageCur
        Dim MyFontInfoBold As New Drawing.Font("Times New Roman", 10, System.Drawing.FontStyle.Bold)
        Dim MyFontInfo As New Drawing.Font("Times New Roman", 10, System.Drawing.FontStyle.Regular)
        '------------------------------------------------------------------------
        Select Case MyGRtype
            Case 8
                Try
                    ' Only stage 0's flags are tested, and And evaluates both operands. If either
                    ' flag is false, the area stays blank.
                    If DesignSections(nSectionCur).Stages(0).IsCalculated And DesignSections(nSectionCur).Stages(0).CostIsCalculated Then
                        ' Plot width is W - O_X - 60 and height is H - O_Y; with W = 760 and H =
                        ' 540 that gives 660 by 480.
                        Draw_TotalCostGraph_vs_STage(g, DesignSections(nSectionCur).Stages, DEEP_COST(0), W - O_X - 60, H - O_Y, IX, IY, O_X, O_Y)
                    End If
                Catch ex As Exception
                End Try
                g.Dispose() : MyFontInfoBold.Dispose() : MyFontInfo.Dispose()
                Exit Sub
            Case 10
                Try
                    If DesignSections(nSectionCur).Stages(0).IsCalculated And DesignSections(nSectionCur).Stages(0).CostIsCalculated Then
                        ' Cost tables get the form itself, are placed at 20,20, and use the
                        ' current stage's Cost_S.
                        Draw_ExcavationCostTable(Me, nStage, DesignSections(nSectionCur).Stages(nStage).Cost_S, DEEP_COST(0), 20, 20, DesignSections(nSectionCur).ProjectInfo)
                    End If
                Catch ex As Exception
                End Try
                g.Dispose() : MyFontInfoBold.Dispose() : MyFontInfo.Dispose()
                Exit Sub
            Case 11
                Try
                    If DesignSections(nSectionCur).Stages(0).IsCalculated And DesignSections(nSectionCur).Stages(0).CostIsCalculated Then
                        Draw_WallCostTable(Me, nStage, DesignSections(nSectionCur).Stages(nStage).Cost_S, DEEP_COST(0), DesignSections(nSectionCur).MyWall(0), 20, 20, DesignSections(nSectionCur).ProjectInfo)
                    End If
                Catch ex As Exception
                End Try
            Case 12
                Try
                    If DesignSections(nSectionCur).Stages(0).IsCalculated And DesignSections(nSectionCur).Stages(0).CostIsCalculated Then
                        Draw_SupportCostTable(Me, nStage, DesignSections(nSectionCur).Stages(nStage).Cost_S, DEEP_COST(0), 20, 20, DesignSections(nSectionCur).ProjectInfo)
                    End If
                Catch ex As Exception
                End Try
            Case 13
                Try
                    If DesignSections(nSectionCur).Stages(0).IsCalculated And DesignSections(nSectionCur).Stages(0).CostIsCalculated Then
                        Draw_DewateringCostTable(Me, nStage, DesignSections(nSectionCur).Stages(nStage).Cost_S, DesignSections(nSectionCur).Stages(nStage), DEEP_COST(0), 20, 20, DesignSections(nSectionCur).ProjectInfo)
                    End If
                Catch ex As Exception
                End Try
            Case 14
                Try
                    ' Unlike the other cost views, this call is not preceded by a check of the
                    ' calculated flags.
                    Draw_TotalCostGraph_vs_Time(Me, DesignSections(nSectionCur).Stages, ExpenseTrack, DEEP_COST(0), True)
                Catch ex As Exception
                End Try

            ' Draws the left-wall stages in red, then the right-wall stages in blue when
            ' UseRightWall is set. The third argument is True here and False in type 16, which is
            ' the only difference between the two types.
            Case 15
                Try
                    Dim gg As System.Drawing.Graphics = Me.CreateGraphics
                    Dim IXX, IYU, NewWidth, NewHeight As Integer
                    IXX = 60 : IYU = 40
                    ' The form size goes in and is read back after Draw_Clough. Assigning a
                    ' changed size raises Resize, which redraws once more.
                    NewWidth = Me.Width : NewHeight = Me.Height
                    Draw_Clough(gg, IXX, IYU, NewWidth, NewHeight, DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).ProjectInfo, True, , True, System.Drawing.Color.Red, DesignSections(nSectionCur).MyInfo, MyFontInfoBold, MyFontInfo)
                    Me.Height = NewHeight : Me.Width = NewWidth
                    If DesignSections(nSectionCur).UseRightWall Then
                        IXX = 60 : IYU = 40
                        ' Reset so the second chart starts from the same origin and the form size
                        ' as it stands after the first chart.
                        NewWidth = Me.Width : NewHeight = Me.Height
                        Draw_Clough(gg, IXX, IYU, NewWidth, NewHeight, DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).ProjectInfo, True, , False, System.Drawing.Color.Blue, DesignSections(nSectionCur).MyInfo, MyFontInfoBold, MyFontInfo)
                        Me.Height = NewHeight : Me.Width = NewWidth
                    End If
                    gg.Dispose()
                Catch ex As Exception
                End Try
            Case 16
                Try
                    Dim gg As System.Drawing.Graphics = Me.CreateGraphics
                    Dim IXX, IYU, NewWidth, NewHeight As Integer
                    IXX = 60 : IYU = 40
                    NewWidth = Me.Width : NewHeight = Me.Height
                    Draw_Clough(gg, IXX, IYU, NewWidth, NewHeight, DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).ProjectInfo, False, , True, System.Drawing.Color.Red, DesignSections(nSectionCur).MyInfo, MyFontInfoBold, MyFontInfo)
                    Me.Height = NewHeight : Me.Width = NewWidth
                    If DesignSections(nSectionCur).UseRightWall Then
                        IXX = 60 : IYU = 40
                        NewWidth = Me.Width : NewHeight = Me.Height
                        Draw_Clough(gg, IXX, IYU, NewWidth, NewHeight, DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).ProjectInfo, False, , False, System.Drawing.Color.Blue, DesignSections(nSectionCur).MyInfo, MyFontInfoBold, MyFontInfo)
                        Me.Height = NewHeight : Me.Width = NewWidth
                    End If
                    gg.Dispose()
                Catch ex As Exception
                End Try
            Case 17
                Dim gg As System.Drawing.Graphics = Me.CreateGraphics
                ' nWINDEX 0 shows the left wall's table. 1 shows the right wall's table only when
                ' UseRightWall is set. Any other value draws no table.
                If nWINDEX = 0 Then
                    DRAW_StatisticalSummaryTable(gg, DesignSections(nSectionCur).Stages, False, GeneralInfo.UnitSystem, 40, 20, "For Wall: " + DesignSections(nSectionCur).MyWall(0).Name, DesignSections(nSectionCur), MyFontInfoBold, MyFontInfo)
                End If
                If DesignSections(nSectionCur).UseRightWall And nWINDEX = 1 Then
                    DRAW_StatisticalSummaryTable(gg, DesignSections(nSectionCur).StagesR, False, GeneralInfo.UnitSystem, 40, 20, "For Wall: " + DesignSections(nSectionCur).MyWall(1).Name, DesignSections(nSectionCur), MyFontInfoBold, MyFontInfo)
                End If
                gg.Dispose()
            Case 18
                Dim gg As System.Drawing.Graphics = Me.CreateGraphics
                If nWINDEX = 0 Then
                    ' Same as type 17, but limited to stage nStage.
                    DRAW_StatisticalSummaryTableStage(nStage, gg, DesignSections(nSectionCur).Stages, False, GeneralInfo.UnitSystem, 40, 20, "For Wall: " + DesignSections(nSectionCur).MyWall(0).Name, DesignSections(nSectionCur), MyFontInfoBold, MyFontInfo)
                End If
                If DesignSections(nSectionCur).UseRightWall And nWINDEX = 1 Then
                    DRAW_StatisticalSummaryTableStage(nStage, gg, DesignSections(nSectionCur).StagesR, False, GeneralInfo.UnitSystem, 40, 20, "For Wall: " + DesignSections(nSectionCur).MyWall(1).Name, DesignSections(nSectionCur), MyFontInfoBold, MyFontInfo)
                End If
                gg.Dispose()
        End Select

        If MyGRtype <> 15 And MyGRtype <> 16 Then
            Try
                ' A section without a right wall always uses MyWall(0). Otherwise nWINDEX picks
                ' the wall, clamped at 0.
                If DesignSections(nSectionCur).UseRightWall = False Then
                    Draw_ResultGraph(g, DesignSections(nSectionCur).MyWall(0), nStage, MyGR, 40, 60, W, H, 120, 50, DesignSections(nSectionCur), MyFontMedium, MyFontMedium)
                Else
                    nWall = nWINDEX
                    If nWall < 0 Then nWall = 0
                    Draw_ResultGraph(g, DesignSections(nSectionCur).MyWall(nWall), nStage, MyGR, 40, 60, W, H, 120, 50, DesignSections(nSectionCur), MyFontMedium, MyFontMedium)
                End If
            Catch ex As Exception
            End Try
        End If
        g.Dispose() : MyFontInfoBold.Dispose() : MyFontInfo.Dispose()
    End Sub


    ''' <summary>
    ''' Printer version of Call_routines123. It draws on the page's Graphics, which is not disposed
    ''' here because the print system owns it, using the origin MyXo, MyYo given by
    ''' StartPrintReportGraph.
    ''' </summary>
    Private Sub Call_routines123P(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByVal MyXo As Integer, ByVal MyYo As Integer)
        Dim g As System.Drawing.Graphics = ev.Graphics
        Dim nWall As Integer = 0     ' this number indicates the wall array number
        g.Clear(Drawing.Color.White)
        Dim nStage As Integer = DesignSections(nSectionCur).StageCur
        Dim MyFontInfoBold As New Drawing.Font("Times New Roman", 10, System.Drawing.FontStyle.Bold)
        Dim MyFontInfo As New Drawing.Font("Times New Roman", 10, System.Drawing.FontStyle.Regular)
        Select Case MyGRtype
            Case 8
                Try
                    If DesignSections(nSectionCur).Stages(0).IsCalculated And DesignSections(nSectionCur).Stages(0).CostIsCalculated Then
                        Draw_TotalCostGraph_vs_STageP(ev, MyWidth, MyHeight, DesignSections(nSectionCur).Stages, DEEP_COST(0), MyXo, MyYo)
                    End If
                Catch ex As Exception
                End Try
                ' Types 8 and 10 end here, so no result graph is printed for them, as on screen.
                Exit Sub
            Case 10
                Try
                    If DesignSections(nSectionCur).Stages(0).IsCalculated And DesignSections(nSectionCur).Stages(0).CostIsCalculated Then
                        Draw_ExcavationCostTableP(ev, 10, MyWidth, MyHeight, nStage, DesignSections(nSectionCur).Stages(nStage).Cost_S, DEEP_COST(0), MyXo, MyYo, DesignSections(nSectionCur).ProjectInfo)
                    End If
                Catch ex As Exception
                End Try
                Exit Sub
            Case 11
                Try
                    If DesignSections(nSectionCur).Stages(0).IsCalculated And DesignSections(nSectionCur).Stages(0).CostIsCalculated Then
                        Draw_WallCostTableP(ev, 10, MyWidth, MyHeight, nStage, DesignSections(nSectionCur).Stages(nStage).Cost_S, DEEP_COST(0), DesignSections(nSectionCur).MyWall(0), MyXo, MyYo, DesignSections(nSectionCur).ProjectInfo)
                    End If
                Catch ex As Exception
                End Try
            Case 12
                Try
                    If DesignSections(nSectionCur).Stages(0).IsCalculated And DesignSections(nSectionCur).Stages(0).CostIsCalculated Then
                        Draw_SupportCostTableP(ev, 10, MyWidth, MyHeight, nStage, DesignSections(nSectionCur).Stages(nStage).Cost_S, DEEP_COST(0), MyXo, MyYo, DesignSections(nSectionCur).ProjectInfo)
                    End If
                Catch ex As Exception
                End Try
            Case 13
                Try
                    If DesignSections(nSectionCur).Stages(0).IsCalculated And DesignSections(nSectionCur).Stages(0).CostIsCalculated Then
                        Draw_DewateringCostTableP(ev, 10, MyWidth, MyHeight, nStage, DesignSections(nSectionCur).Stages(nStage).Cost_S, DesignSections(nSectionCur).Stages(nStage), DEEP_COST(0), MyXo, MyYo, DesignSections(nSectionCur).ProjectInfo)
                    End If
                Catch ex As Exception
                End Try
            Case 14
                Try
                    Draw_TotalCostGraph_vs_TimeP(ev, MyWidth, MyHeight, DesignSections(nSectionCur).Stages, ExpenseTrack, DEEP_COST(0), True, MyXo, MyYo)
                Catch ex As Exception
                End Try
            Case 15
                Try
                    Dim gg As System.Drawing.Graphics = g
                    Dim IXX, IYU, NewWidth, NewHeight As Integer
                    IXX = 60 : IYU = 40
                    ' Clough charts print at a fixed 600 by 800 from 60,40, ignoring MyWidth,
                    ' MyHeight and the origin. Sizes handed back by Draw_Clough are not used on
                    ' paper.
                    NewWidth = 600 : NewHeight = 800
                    Draw_Clough(gg, IXX, IYU, NewWidth, NewHeight, DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).ProjectInfo, True, , True, System.Drawing.Color.Red, DesignSections(nSectionCur).MyInfo, MyFontInfoBold, MyFontInfo)

                    If DesignSections(nSectionCur).UseRightWall Then
                        IXX = 60 : IYU = 40
                        NewWidth = 600 : NewHeight = 800
                        Draw_Clough(gg, IXX, IYU, NewWidth, NewHeight, DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).ProjectInfo, True, , False, System.Drawing.Color.Blue, DesignSections(nSectionCur).MyInfo, MyFontInfoBold, MyFontInfo)
                    End If
                Catch ex As Exception
                End Try
            Case 16
                Try
                    Dim gg As System.Drawing.Graphics = g
                    Dim IXX, IYU, NewWidth, NewHeight As Integer
                    IXX = 60 : IYU = 40
                    NewWidth = 600 : NewHeight = 800
                    Draw_Clough(gg, IXX, IYU, NewWidth, NewHeight, DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).ProjectInfo, False, , True, System.Drawing.Color.Red, DesignSections(nSectionCur).MyInfo, MyFontInfoBold, MyFontInfo)

                    If DesignSections(nSectionCur).UseRightWall Then
                        IXX = 60 : IYU = 40
                        NewWidth = 600 : NewHeight = 800
                        Draw_Clough(gg, IXX, IYU, NewWidth, NewHeight, DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).ProjectInfo, False, , False, System.Drawing.Color.Blue, DesignSections(nSectionCur).MyInfo, MyFontInfoBold, MyFontInfo)
                    End If
                Catch ex As Exception
                End Try
            Case 17
                Dim gg As System.Drawing.Graphics = g
                If nWINDEX = 0 Then
                    ' Summary tables start at 60,40 on paper instead of 40,20 on screen.
                    DRAW_StatisticalSummaryTable(gg, DesignSections(nSectionCur).Stages, False, GeneralInfo.UnitSystem, 60, 40, "For Wall: " + DesignSections(nSectionCur).MyWall(0).Name, DesignSections(nSectionCur), MyFontInfoBold, MyFontInfo)
                End If
                If DesignSections(nSectionCur).UseRightWall And nWINDEX = 1 Then
                    DRAW_StatisticalSummaryTable(gg, DesignSections(nSectionCur).StagesR, False, GeneralInfo.UnitSystem, 60, 40, "For Wall: " + DesignSections(nSectionCur).MyWall(1).Name, DesignSections(nSectionCur), MyFontInfoBold, MyFontInfo)
                End If
            Case 18
                Dim gg As System.Drawing.Graphics = g
                If nWINDEX = 0 Then
                    DRAW_StatisticalSummaryTableStage(nStage, gg, DesignSections(nSectionCur).Stages, False, GeneralInfo.UnitSystem, 60, 40, "For Wall: " + DesignSections(nSectionCur).MyWall(0).Name, DesignSections(nSectionCur), MyFontInfoBold, MyFontInfo)
                End If

                If DesignSections(nSectionCur).UseRightWall And nWINDEX = 1 Then
                    DRAW_StatisticalSummaryTableStage(nStage, gg, DesignSections(nSectionCur).StagesR, False, GeneralInfo.UnitSystem, 60, 40, "For Wall: " + DesignSections(nSectionCur).MyWall(1).Name, DesignSections(nSectionCur), MyFontInfoBold, MyFontInfo)
                End If
        End Select
        If MyGRtype <> 15 And MyGRtype <> 16 Then
            Try
                If DesignSections(nSectionCur).UseRightWall = False Then
                    ' The result graph prints at a fixed 650 by 800 from MyXo, MyYo; MyWidth and
                    ' MyHeight are not used for it.
                    Draw_ResultGraphP(ev, DesignSections(nSectionCur).MyWall(0), nStage, MyGR, MyXo, MyYo, 650, 800, DesignSections(nSectionCur))
                Else
                    nWall = nWINDEX
                    If nWall < 0 Then nWall = 0
                    Draw_ResultGraphP(ev, DesignSections(nSectionCur).MyWall(nWall), nStage, MyGR, MyXo, MyYo, 650, 800, DesignSections(nSectionCur))
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' e.X and e.Y are client coordinates, and Show takes a point relative to Me, so the menu opens
    ''' at the pointer.
    ''' </summary>
    Public Sub Me_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Dim p As Drawing.Point
        p.X = e.X
        p.Y = e.Y
        If e.Button = Windows.Forms.MouseButtons.Right Then
            CNTM_1.Show(Me, p)
        End If
    End Sub

    ''' <summary>
    ''' Print goes to the default printer without a dialog and runs synchronously, so the document
    ''' is disposed only after printing finishes.
    ''' </summary>
    Private Sub MNU_Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNU_Print.Click
        Dim PrintRepD As New System.Drawing.Printing.PrintDocument
        AddHandler PrintRepD.PrintPage, AddressOf Me.StartPrintReportGraph
        PrintRepD.Print()
        PrintRepD.Dispose()
    End Sub
    ''' <summary>
    ''' Prints a single page in this order: the diagram from y = 260, the header at 60,60, then the
    ''' stage line at 60,180. The header and stage text come after Call_routines123P's Clear, so the
    ''' Clear cannot erase them.
    ''' </summary>
    Public Sub StartPrintReportGraph(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        ' This local MyGR shadows the field. The GlobalXY assigned to it stays local, and
        ' Call_routines123P draws with the field MyGR.
        Dim MyGR As New MODgraphs.GraphSetting
        MyGR = New MODgraphs.GraphSetting
        Dim nWall As Integer = 0
        Dim MyString As String
        Dim redBrush As New SolidBrush(Color.Black)
        Dim myFont As New Font("Arial", 12, FontStyle.Underline)
        Dim myColor As New Pen(Color.Black)
        MyGR = DesignSections(nSectionCur).GlobalXY
        Call_routines123P(ev, 800, 1100, 60, 260)
        PrintHeader(GeneralInfo, 60, 60, ev, CurrentPrintPage)

        ' Shows the current stage against the upper bound of Stages; StageCur 2 with Stages(0 to
        ' 5) prints "Stage : 2/ 5".
        MyString = "Stage : " & DesignSections(nSectionCur).StageCur & "/ " & DesignSections(nSectionCur).Stages.GetUpperBound(0)
        ev.Graphics.DrawString(MyString, myFont, redBrush, 60, 180)

        Dim MyFont1 As New Drawing.Font("Arial", 8, Drawing.FontStyle.Regular)
        MyString = MyProjectFilename & vbCrLf
        MyString = Now
        ' Ends the print job after this one page.
        ev.HasMorePages = False
        redBrush.Dispose() : myFont.Dispose() : myColor.Dispose() : MyFont1.Dispose()
    End Sub
    ''' <summary>
    ''' Called first in both constructors. It localizes the form, then each item in CNTM_1.MenuItems
    ''' using the form's Name.
    ''' </summary>
    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
        For Each mnu As System.Windows.Forms.MenuItem In CNTM_1.MenuItems
            MOD_Localization.InitMenuItem(mnu, Me.Name)
        Next
    End Sub

End Class
