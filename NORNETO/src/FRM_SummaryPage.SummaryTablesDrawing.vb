' Draws summary tables for the current design section straight onto the form's own surface, and
' keeps the summary page's tabs, lists and result grids in step with the user's choices.
' DrawMyTables1 stacks its blocks downward: a general results table, one basal/Clough summary per
' wall, a retaining-wall block and a support-reaction table, with a running vertical offset
' deciding where each block starts. The toggle handler shows one page from tabPages, chosen by the
' button's Tag, and sets whether the design-section and wall lists are visible. Picking a design
' section sets the shared nSectionCur, clamps nWall to that section's walls and refills every
' result grid through GlobalResultSummary. Each grid fill has its own Try, so one failing grid
' does not stop the others.
Imports DeepEX.Modules
Imports DeepExCloud
Imports System.Drawing.Printing
Imports Elegant.Ui
Imports correlationControl.clsCorrelation
Imports NORNETO.MODprojectInfo
Imports NORNETO.MODborings
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MOD_GWTlevels
Imports NORNETO.MODlayers
Imports NORNETO.MOD_AnchorDetails
Imports NORNETO.MOD_Reports
Imports NORNETO.MOD_GlobalResults
Imports NORNETO.MODgraphs
Imports NORNETO.MOD_UnitSystem
Imports NORNETO.clsErrorCodes
Imports NORNETO.MOD_ExcavationProfiles
Imports NORNETO.MOD_basalFS
Imports NORNETO.MOD2dSliceIni
Imports NORNETO.MOD_WallSoil
Imports NORNETO.ModHint

Imports NORNETO.MOD_RT_WALL


Partial Public Class FRM_SummaryPage
    Inherits System.Windows.Forms.Form

#Region "Summary Page for DS"


    ''' <summary>
    ''' Draws only when the section at nSectionCur is calculated; otherwise the form is disposed. SP
    ''' supplies one table row per support. Errors inside the drawing are swallowed, except errors
    ''' from the final table call, which are shown in a message box.
    ''' </summary>
    Private Sub DrawMyTables1(ByRef SP() As Support, ByRef MyFontTitle As System.Drawing.Font, ByVal MyFontCells As Font)
        ' Grid of cell strings indexed (column, row): columns 0 to 9 are the support fields, rows
        ' 0 and 1 are the title and unit headers, and row 2+j holds support j.
        Dim myData(,) As String

        Dim j, nHeightText As Integer

        Dim nPlot As Integer

        Dim nError As Integer

        Dim nLen As Integer

        ' Draws on the form's client area, not on a printer page; the Finally block disposes it on
        ' every path.
        Dim g1 As Graphics = Me.CreateGraphics()
        Try

            If DesignSections(nSectionCur).IsCalculated Then

                MOD_Reports.Print_GenSummaryTableGR(g1, DesignSections(nSectionCur).Stages,
                                         DesignSections(nSectionCur).MyWall, DesignSections(nSectionCur).ReqWall,
                                         20, 10, DesignSections(nSectionCur), MyFontTitle, MyFontCells)

                Try

                    ' Sets the first y position below the general table, which is drawn at
                    ' (20,10). Two walls of different types add 25, so the next block starts at
                    ' 125 instead of 100.
                    nHeightText = 100
                    ' An upper bound above 0 means a second wall exists, which guards the
                    ' MyWall(1) read below.
                    If DesignSections(nSectionCur).MyWall.GetUpperBound(0) > 0 Then
                        If Not DesignSections(nSectionCur).MyWall(0).WallType = DesignSections(nSectionCur).MyWall(1).WallType Then
                            nHeightText = nHeightText + 25
                        End If
                    End If

                    ' The empty Then branch skips the basal summary for a left wall of the
                    ' wt_Ext_ADWALLRetain_tag type. In the single-wall case that wall gets the
                    ' retaining-wall block further down instead.
                    If DesignSections(nSectionCur).MyWall(0).WallType = e_WallType.wt_Ext_ADWALLRetain_tag Then
                    Else


                        nLen = DesignSections(nSectionCur).Stages.GetUpperBound(0)
                        ' Finds the first stage with basal FS or Clough results and draws one
                        ' summary for the whole stage array. Exit For keeps it to a single
                        ' summary, and the offset then moves down 90 for the next block.
                        For j = 0 To nLen
                            Try
                                If DesignSections(nSectionCur).Stages(j).FS_BasalIsCalculated Or DesignSections(nSectionCur).Stages(j).Clough_IsCalculated Then
                                    nPlot = 20
                                    DrawBasalFSsummary(g1, nPlot, nHeightText,
                                         DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).ProjectInfo,
                                         " Wall: " & DesignSections(nSectionCur).MyWall(0).Name, MyFontTitle, MyFontCells)
                                    nHeightText = nHeightText + 90
                                    Exit For
                                End If
                            Catch ex As Exception

                            End Try
                        Next

                        'end IF NOT EXTENDED WALL
                    End If


                    ' The right-wall summary uses StagesR and MyWall(1).Name. It is drawn only
                    ' when the section uses a right wall and a second wall exists.
                    If DesignSections(nSectionCur).UseRightWall And DesignSections(nSectionCur).MyWall.GetUpperBound(0) > 0 Then
                        If DesignSections(nSectionCur).MyWall(1).WallType = e_WallType.wt_Ext_ADWALLRetain_tag Then
                        Else
                            nLen = DesignSections(nSectionCur).StagesR.GetUpperBound(0)
                            For j = 0 To nLen
                                Try
                                    If DesignSections(nSectionCur).StagesR(j).FS_BasalIsCalculated Or DesignSections(nSectionCur).StagesR(j).Clough_IsCalculated Then
                                        nPlot = 20
                                        DrawBasalFSsummary(g1, nPlot, nHeightText,
                                             DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).ProjectInfo,
                                             " Wall: " & DesignSections(nSectionCur).MyWall(1).Name, MyFontTitle, MyFontCells)
                                        nHeightText = nHeightText + 90
                                        Exit For
                                    End If
                                Catch ex As Exception

                                End Try
                            Next
                        End If 'not UseRTwall

                        'end of Right Wall
                    End If
                    ' The retaining-wall block for RT_Wal(0) fills a 600 by 400 area at the
                    ' current offset. The offset then moves down 420, the block's 400 height plus
                    ' 20.
                    If Not DesignSections(nSectionCur).UseRightWall And DesignSections(nSectionCur).MyWall(0).WallType = e_WallType.wt_Ext_ADWALLRetain_tag Then
                        DrawRTwallData(g1, DesignSections(nSectionCur).RT_Wal(0), 20, nHeightText,
                        600, 400, MyFontTitle, MyFontCells)
                        nHeightText = nHeightText + 420
                    End If

                    Try
                        ' nError is reused here as the last support index. ReDim Preserve on the
                        ' unallocated array simply allocates it. With 3 supports the upper bound
                        ' is 2, giving myData(9,4): header rows 0 and 1, then support rows 2 to 4.
                        ' An empty SP, or an exception, leaves nError at -1, and the table is
                        ' skipped.
                        nError = SP.GetUpperBound(0)
                        ReDim Preserve myData(9, 2 + nError)

                        For j = 0 To nError

                            myData(0, 2 + j) = CStr(j)
                            myData(1, 2 + j) = CStr(Math.Round(SP(j).Z, 2))
                            myData(2, 2 + j) = CStr(Math.Round(SP(j).X, 2))

                            ' Fills the wall column. A negative WallIndexEnd takes the name of
                            ' MyWall(WallIndex). Otherwise, WallIndex 0 with WallIndexEnd 1 gives
                            ' "Both walls", while equal indices such as 1 and 1 give
                            ' MyWall(1).Name if 1 is within the wall bounds, or a blank if not.
                            Select Case SP(j).WallIndexEnd
                                Case Is < 0
                                    myData(3, 2 + j) = " " & DesignSections(nSectionCur).MyWall(SP(j).WallIndex).Name

                                Case Is >= 0
                                    If SP(j).WallIndex >= 0 And Not SP(j).WallIndex = SP(j).WallIndexEnd Then
                                        myData(3, 2 + j) = "Both walls"
                                    Else
                                        If SP(j).WallIndex >= 0 And SP(j).WallIndex <= DesignSections(nSectionCur).MyWall.GetUpperBound(0) Then
                                            myData(3, 2 + j) = " " & DesignSections(nSectionCur).MyWall(SP(j).WallIndex).Name
                                        Else
                                            myData(3, 2 + j) = " "
                                        End If

                                    End If
                            End Select

                            ' Numeric fields are rounded to 2 decimals before conversion, so
                            ' 3.14159 shows as 3.14.
                            myData(4, 2 + j) = CStr(Math.Round(SP(j).Angle, 2))
                            myData(5, 2 + j) = CStr(Math.Round(SP(j).S, 2))
                            myData(6, 2 + j) = CStr(Math.Round(SP(j).Lfree, 2))
                            myData(7, 2 + j) = CStr(Math.Round(SP(j).Lfix, 2))
                            myData(8, 2 + j) = CStr(Math.Round(SP(j).Rmax, 2))

                            myData(9, 2 + j) = CStr(Math.Round(SP(j).Rmin, 2))


                        Next


                        myData(0, 0) = "Support"
                        myData(1, 0) = "Elevation"
                        myData(2, 0) = " X "
                        myData(3, 0) = "Supports"
                        myData(4, 0) = "Angle"
                        myData(5, 0) = "Spacing"
                        myData(6, 0) = "Free length"
                        myData(7, 0) = "Fixed length"
                        myData(8, 0) = "Max Reaction"
                        myData(9, 0) = "Min Reaction"


                        ' Second header row of units. English units use fixed ft and kips, and any
                        ' system at or above US_SI1 uses GeneralInfo.UnitL for lengths and UnitF
                        ' for forces. Any other value leaves row 1 empty, and the angle is always
                        ' in degrees.
                        Select Case DesignSections(nSectionCur).ProjectInfo.UnitSystem
                            Case e_UnitSystem.US_ENGLISH
                                myData(0, 1) = "Number"
                                myData(1, 1) = "(ft)"
                                myData(2, 1) = "(ft)"
                                myData(3, 1) = "Wall #"
                                myData(4, 1) = "(deg.)"
                                myData(5, 1) = "(ft)"
                                myData(6, 1) = "(ft)"
                                myData(7, 1) = "(ft)"
                                myData(8, 1) = "(kips)"
                                myData(9, 1) = "(kips)"

                            Case Is >= e_UnitSystem.US_SI1

                                myData(0, 1) = "Number"
                                myData(1, 1) = "(" & MODprojectInfo.GeneralInfo.UnitL & ")"
                                myData(2, 1) = "(" & MODprojectInfo.GeneralInfo.UnitL & ")"
                                myData(3, 1) = "Wall #"
                                myData(4, 1) = "(deg.)"
                                myData(5, 1) = "(" & MODprojectInfo.GeneralInfo.UnitL & ")"
                                myData(6, 1) = "(" & MODprojectInfo.GeneralInfo.UnitL & ")"
                                myData(7, 1) = "(" & MODprojectInfo.GeneralInfo.UnitL & ")"
                                myData(8, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                                myData(9, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"

                        End Select


                    Catch ex As Exception
                        ' Marks the support data as unusable so the table call below is skipped.
                        nError = -1
                    End Try

                    Try
                        ' Draws only when at least one support row was built. The table is placed
                        ' at x 20 at the current offset, after every optional block above.
                        If nError >= 0 Then
                            DrawTableGR(g1, True, 2, 2 + nError,
                                1, 20, nHeightText, myData, True, "Summary of Support Reactions", 10, 700,
                                MyFontTitle, MyFontCells)
                        End If
                    Catch ex As Exception
                        ' This is the only failure in the method reported to the user; all the
                        ' others are swallowed silently.
                        MsgBox(ex.ToString, , "DEEP: ERROR PRINTING SUPPORT TABLE")
                    End Try

                Catch ex As Exception
                End Try
            Else
                ' An uncalculated section gets no drawing and the form is disposed; the Finally
                ' block still disposes g1.
                MyBase.Dispose()
            End If

        Catch ex As Exception

        Finally
            g1.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Draws one combined table over every entry in DesignSections at (20,20) on a fresh form
    ''' Graphics. Errors are swallowed and the Graphics is disposed in Finally.
    ''' </summary>
    Private Sub DrawAllDSTable(ByVal MyFontTitle As System.Drawing.Font, ByVal MyFontCells As Font)
        Dim g = Me.CreateGraphics
        Try


            MOD_Reports.Print_GenSummaryTableAllDS_GR(g, 20, 20, DesignSections, MyFontTitle, MyFontCells)
        Catch ex As Exception

        Finally
            g.Dispose()
        End Try
    End Sub
#End Region



    ''' <summary>
    ''' Returns Cancel and hides rather than closes, so the same form instance and its grids can be
    ''' shown again.
    ''' </summary>
    Private Sub BTN1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()

    End Sub


    ''' <summary>
    ''' One handler for every page toggle, reacting only when a button becomes pressed; releasing a
    ''' button does nothing. sender is read late-bound: its Pressed value and its tag, an index into
    ''' tabPages.
    ''' </summary>
    Private Sub TOG_SUMMARY_PressedChanged(sender As Object, e As EventArgs) Handles TOG_SUMMARY.PressedChanged, TOG_Supports.PressedChanged, TOG_WallM.PressedChanged, TOG_wallV.PressedChanged, TOG_SupportRvsStage.PressedChanged, TOG_SupportRvsStageEach.PressedChanged, TOG_ToeFSvsStage.PressedChanged, TOG_SupportCheckVsStageDS.PressedChanged, TOG_ToeFS_ResistDrive.PressedChanged, TOG_SummaryDSview.PressedChanged, TOG_SummaryExtendedDS.PressedChanged, TOG_ExtendedOneDS.PressedChanged, TOG_KaKpDS.PressedChanged, TOG_Reinforcement.PressedChanged, TOG_Lagging.PressedChanged, TOG_Basal.PressedChanged, TOG_Cracking.PressedChanged, TOG_RT_Wall.PressedChanged, TOG_SlopeOneDS.PressedChanged, TOG_WaleBeamsOneDS.PressedChanged, TOG_SoilNailsOneDS.PressedChanged, ToggleButton2.PressedChanged, ToggleButton1.PressedChanged
        Dim nPage As Integer
        Try
            If sender.Pressed = True Then
                nPage = sender.tag
                ' The tab control is cleared first so it holds exactly the chosen page at position
                ' 0.
                TabControl1.TabPages.Clear()
                TabControl1.TabPages.Add(tabPages(nPage))
                Dim Selected As Boolean
                ' The page's Tag is a Boolean that shows or hides the design-section list. The
                ' wall list starts from the same flag, and the page checks below then override it.
                Selected = TabControl1.TabPages(0).Tag
                Label1.Visible = Selected
                listDesignSections.Visible = Selected

                ' Pages 5, 7, 20, 21 and 22 always hide the wall list, and page 12 always shows
                ' it, whatever the page Tag says.
                If nPage = 5 Then 'cloughdavis not allowed for right wall  DESIGN SECTION
                    Selected = False
                End If

                If nPage = 7 Then 'ToeFS vs stage  not allowed for right wall  DESIGN SECTION
                    Selected = False
                End If

                If nPage = 12 Then
                    Selected = True
                End If


                If nPage = 20 Then 'Lengths not allowed for right wall  DESIGN SECTION
                    Selected = False
                End If

                If nPage = 21 Then 'BasalFS  not allowed for right wall  DESIGN SECTION
                    Selected = False
                End If

                If nPage = 22 Then 'KaKp  not allowed for right wall  DESIGN SECTION
                    Selected = False
                End If



                ' Applies the final flag to the wall list and its label together so they always
                ' match.
                Label2.Visible = Selected
                listWalls.Visible = Selected

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs the same visibility logic when the selected tab changes. Here index is a position in
    ''' TabControl1.TabPages, not a tabPages number as in the toggle handler.
    ''' </summary>
    Private Sub TAB_PAGES_SelectedTabChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        Try
            Dim index As Integer = TabControl1.SelectedIndex

            ' SelectedIndex is -1 when no tab is selected, so nothing changes in that case.
            If index >= 0 Then
                Label1.Visible = TabControl1.TabPages(index).Tag
                listDesignSections.Visible = TabControl1.TabPages(index).Tag

                Dim Selected As Boolean
                Selected = TabControl1.TabPages(index).Tag

                ' At positions 5, 7 and 12 the wall list is hidden even when the page Tag is True.
                If index = 5 Then 'cloughdavis not allowed for right wall  DESIGN SECTION
                    Selected = False
                End If

                If index = 7 Then 'cloughdavis not allowed for right wall  DESIGN SECTION
                    Selected = False
                End If

                If index = 12 Then 'total wall  not allowed for right wall  DESIGN SECTION
                    Selected = False
                End If

                Label2.Visible = Selected
                listWalls.Visible = Selected
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Runs when a design-section choice is committed in the list. It sets the shared nSectionCur,
    ''' rebuilds the wall list and refills each result grid for that section and the current wall.
    ''' </summary>
    Private Sub listDS_ItemChanged(sender As Object, e As EventArgs) Handles listDesignSections.SelectionChangeCommitted
        Dim j As Integer

        ' Read once, then passed to the extended, reinforcement, lagging and cracking grid fillers
        ' so they all use the same layout.
        Dim LayoutOption As Boolean = CHK_ReportWallElements.Checked

        Try
            ' nSectionCur is shared state that the drawing methods and the diagrams form also use.
            nSectionCur = listDesignSections.SelectedIndex

            Try
                listWalls.Items.Clear()
                ' Each wall appears as "index: name", so list positions match wall indices.
                For j = 0 To DesignSections(nSectionCur).MyWall.GetUpperBound(0)
                    listWalls.Items.Add(CStr(j) & ": " & DesignSections(nSectionCur).MyWall(j).Name)
                Next
            Catch ex As Exception

            End Try
            Try
                ' Rows and columns are cleared so the filler starts from an empty grid. It is the
                ' same filler used for DGV_SupportsEach further down, but with its last flag True
                ' instead of False.
                DGV_SupportDS.Rows.Clear()
                DGV_SupportDS.Columns.Clear()
                MOD_GlobalResults.GlobalResultSummary.PassResultsToGridSupportsVsStageDS(
                    MOD_GlobalResults.GlobalResultSummary, DGV_SupportDS, DesignSections(nSectionCur), True)
            Catch ex As Exception

            End Try

            Try
                DGV_SupportCheckVsStage.Rows.Clear()
                DGV_SupportCheckVsStage.Columns.Clear()
                MOD_GlobalResults.GlobalResultSummary.PassResultsToGridSupportCheckVsStageDS(
                    MOD_GlobalResults.GlobalResultSummary, DGV_SupportCheckVsStage, DesignSections(nSectionCur), False)
            Catch ex As Exception

            End Try

            ' Clamps nWall into 0 to the last wall index, since it may come from a section with
            ' more walls. For example, nWall 1 with a one-wall section becomes 0.
            nWall = Math.Max(nWall, 0)
            nWall = Math.Min(nWall, DesignSections(nSectionCur).MyWall.GetUpperBound(0))

            Try
                DGV_ExtendedOneDS.Rows.Clear()
                MOD_GlobalResults.GlobalResultSummary.PassResultsToGridAllDesignSectionsExtendedViewOneDS(
                    MOD_GlobalResults.GlobalResultSummary,
                    DGV_ExtendedOneDS, DesignSections(nSectionCur), False, LayoutOption, nWall)
            Catch ex As Exception

            End Try
            ' The toe FS and retaining-wall grids read Stages for wall 0 and StagesR for wall 1;
            ' any other nWall leaves them unchanged.
            If nWall = 0 Then
                Try
                    DGV_ToeFSvsStage.Rows.Clear()
                    MOD_GlobalResults.GlobalResultSummary.PassToeFSResultsToGrid(
                        DGV_ToeFSvsStage, DesignSections(nSectionCur).Stages)
                Catch ex As Exception

                End Try

                Try
                    DGV_ToeFSResistDrive.Rows.Clear()
                    MOD_GlobalResults.GlobalResultSummary.PassToeFSResultsResistDriveToGrid(
                        DGV_ToeFSResistDrive, DesignSections(nSectionCur).Stages)
                Catch ex As Exception

                End Try

                Try
                    ' The retaining-wall toggle is shown only when this wall uses a retaining
                    ' wall, so its page cannot be opened without data.
                    If DesignSections(nSectionCur).UseRT_Wall(nWall) Then
                        DGV_RT_Wall.Rows.Clear()
                        MOD_GlobalResults.GlobalResultSummary.PassResultsToGridRetainingWall(
                            DGV_RT_Wall, DesignSections(nSectionCur).RT_Wal(nWall), DesignSections(nSectionCur).Stages)
                        TOG_RT_Wall.Visible = True
                    Else
                        TOG_RT_Wall.Visible = False
                    End If

                Catch ex As Exception

                End Try
            ElseIf nWall = 1 Then
                Try
                    DGV_ToeFSvsStage.Rows.Clear()
                    MOD_GlobalResults.GlobalResultSummary.PassToeFSResultsToGrid(DGV_ToeFSvsStage, DesignSections(nSectionCur).StagesR)
                Catch ex As Exception

                End Try
                Try
                    DGV_ToeFSResistDrive.Rows.Clear()
                    MOD_GlobalResults.GlobalResultSummary.PassToeFSResultsResistDriveToGrid(
                        DGV_ToeFSResistDrive, DesignSections(nSectionCur).StagesR)
                Catch ex As Exception

                End Try
                Try
                    ' Same as the wall-0 branch, but the grid is filled from StagesR and
                    ' RT_Wal(1).
                    If DesignSections(nSectionCur).UseRT_Wall(nWall) Then
                        DGV_RT_Wall.Rows.Clear()
                        MOD_GlobalResults.GlobalResultSummary.PassResultsToGridRetainingWall(
                            DGV_RT_Wall, DesignSections(nSectionCur).RT_Wal(nWall), DesignSections(nSectionCur).StagesR)
                        TOG_RT_Wall.Visible = True
                    Else
                        TOG_RT_Wall.Visible = False
                    End If

                Catch ex As Exception

                End Try

            End If
            Try
                ' The Ka/Kp grids also need the section's boring, looked up through BoringIndex in
                ' Borings.
                MOD_GlobalResults.GlobalResultSummary.PassResultsToGridKaKpOneDSOneWall(
                    DGV_KpDown, DGV_KaUP, DesignSections(nSectionCur), False, nWall, Borings(DesignSections(nSectionCur).BoringIndex))
            Catch ex As Exception

            End Try

            Try
                DGV_SupportsEach.Rows.Clear()
                DGV_SupportsEach.Columns.Clear()
                MOD_GlobalResults.GlobalResultSummary.PassResultsToGridSupportsVsStageDS(
                    MOD_GlobalResults.GlobalResultSummary, DGV_SupportsEach, DesignSections(nSectionCur), False)
            Catch ex As Exception

            End Try
            Try
                DGV_Reinforcement.Rows.Clear()
                MOD_GlobalResults.GlobalResultSummary.PassResultsToGridOneWallShearReinforcement(
                    DGV_Reinforcement, DesignSections(nSectionCur).MyWall(nWall), GeneralInfo, LayoutOption, nWall, DesignSections(nSectionCur).WallElements)
            Catch ex As Exception

            End Try

            Try
                MOD_GlobalResults.GlobalResultSummary.PassResultsToGridOneWallLagging(DGV_Lag,
                DesignSections(nSectionCur).MyWall(nWall), GeneralInfo, False, LayoutOption, DesignSections(nSectionCur), nWall)
            Catch ex As Exception

            End Try

            Try
                ' The basal grid always reads the left-wall Stages, whatever nWall is.
                MOD_GlobalResults.GlobalResultSummary.PassResultsToGridSettlementBasal(DGV_BasalFS,
                DesignSections(nSectionCur).Stages, GeneralInfo)
            Catch ex As Exception

            End Try

            Try
                MOD_GlobalResults.GlobalResultSummary.PassResultsToGridOneWallCracking(DGV_Cracking,
                DesignSections(nSectionCur).MyWall(nWall), DesignSections(nSectionCur), False, nWall, LayoutOption)
            Catch ex As Exception

            End Try
            Try
                MOD_GlobalResults.GlobalResultSummary.PassResultsToGridSlopeVsStageDS(DGR_SlopeOne, DesignSections(nSectionCur), False)
            Catch ex As Exception

            End Try

            Try
                MOD_GlobalResults.GlobalResultSummary.PassWaleBeamResultsOneDS(DesignSections(nSectionCur), DGV_WalesOneDS, False)
            Catch ex As Exception

            End Try

            Try
                MOD_GlobalResults.GlobalResultSummary.PassSoilNailresultsOneDScriticalStage(DesignSections(nSectionCur),
                DGR_SoilNailsOneDS, False)
            Catch ex As Exception

            End Try


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each time this toggle becomes pressed, a new non-modal diagrams window opens for the section
    ''' at nSectionCur; earlier windows stay open.
    ''' </summary>
    Private Sub TOG_LaunchDiagrams_PressedChanged(sender As Object, e As EventArgs) Handles TOG_LaunchDiagrams.PressedChanged
        If sender.Pressed Then
            Dim frmDiagr As New FRM_Diagrams(nSectionCur)
            frmDiagr.Show()
            frmDiagr.Focus()
        End If
    End Sub
End Class
