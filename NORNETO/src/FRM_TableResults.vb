''' <summary>
''' Shows a design section's wall, support, slope-slice, wall-element and envelope results in five
''' read-only grids, and works out soil, surcharge, water and earthquake forces between two
''' user-chosen elevations on either side of the wall. The display constructor and each combo or
''' checkbox change read the chosen section, wall and stage indexes, clamp them to the section's
''' arrays, and pass them to UpdateTableW1. UpdateTableW1 rebuilds every grid from two-dimensional
''' string tables made by the generator routines. Each grid carries a numeric Tag, which the
''' right-click handler hands to the context menu so the copy command knows which grid to put on the
''' clipboard. The second constructor only records the form and its menu items into an XML document
''' for localization and fills no grids.
''' </summary>
Public Class FRM_TableResults

    ''' <summary>
    ''' Builds the form only to describe it: after localizing, it adds the form's entry to xDoc
    ''' under node, then adds each context menu item beneath the element that AddControlFormToXml
    ''' returns.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        Me.InitializeComponent()
        Call InitFormLocale()
        Dim xPath As Xml.XmlElement = AddControlFormToXml(Me, xDoc, node)

        For Each itm As ToolStripMenuItem In CNTM_Right.Items
            RecurseToolMenuItemItemXml(itm, xDoc, xPath)
        Next
    End Sub


    ''' <summary>
    ''' nDS indexes DesignSections, nW indexes that section's MyWall and iST its Stages. The wall
    ''' and stage captions are set outside any Try, so all three must be valid indexes or the
    ''' constructor throws.
    ''' </summary>
    Public Sub New(nDS As Integer, nW As Integer, iST As Integer)

        ' This call is required by the designer.
        Me.InitializeComponent()

        Call InitFormLocale()

        ' Add any initialization after the InitializeComponent() call.
        Dim i, k As Integer
        ' Items are added in array order as "index: name", for example "2: " followed by the
        ' section name, so a combo's SelectedIndex equals the section's array index.
        For i = 0 To DesignSections.GetUpperBound(0)
            CBX_DS.Items.Add(i & ": " & DesignSections(i).Name)
        Next

        ' These Tag values, 1 to 5, are copied by DGR_Rclick onto the copy menu item and chosen
        ' between in CopyTableToolStripMenuItem_Click.
        DGR.Tag = 1 'to identify later during copy table
        DGR_Supports.Tag = 2
        DGR_SliceResults.Tag = 3
        DGR_WE.Tag = 4
        DGRenvelope.Tag = 5

        CBX_Wall.Text = nW & ": " & DesignSections(nDS).MyWall(nW).Name
        CBX_StageN.Text = iST & ": " & DesignSections(nDS).Stages(iST).Name

        ' Wall 0 takes its active top and bottom from Stages and any other wall from StagesR. The
        ' same pair pre-fills both the left and the right elevation ranges used by the force
        ' buttons.
        If nW = 0 Then
            Txt_FirstLeft.Text = DesignSections(nDS).Stages(iST).WallTopActive
            Txt_SecLeft.Text = DesignSections(nDS).Stages(iST).WallBottomActive
            Txt_FirstRight.Text = DesignSections(nDS).Stages(iST).WallTopActive
            Txt_SecRight.Text = DesignSections(nDS).Stages(iST).WallBottomActive
        Else
            Txt_FirstLeft.Text = DesignSections(nDS).StagesR(iST).WallTopActive
            Txt_SecLeft.Text = DesignSections(nDS).StagesR(iST).WallBottomActive
            Txt_FirstRight.Text = DesignSections(nDS).StagesR(iST).WallTopActive
            Txt_SecRight.Text = DesignSections(nDS).StagesR(iST).WallBottomActive
        End If

        'FROM BASEUNIT

        LAB_L1.Text = generalInfo.UnitL
        LAB_L2.Text = generalInfo.UnitL
        LAB_L3.Text = generalInfo.UnitL
        LAB_L4.Text = generalInfo.UnitL

        ' Force labels read as force per length, for example "kN/m" when UnitF is "kN" and UnitL
        ' is "m".
        LAB_F1.Text = generalInfo.UnitF & "/" & generalInfo.UnitL
        LAB_F2.Text = generalInfo.UnitF & "/" & generalInfo.UnitL
        LAB_F3.Text = generalInfo.UnitF & "/" & generalInfo.UnitL
        LAB_F4.Text = generalInfo.UnitF & "/" & generalInfo.UnitL
        LAB_F5.Text = generalInfo.UnitF & "/" & generalInfo.UnitL
        LAB_F6.Text = generalInfo.UnitF & "/" & generalInfo.UnitL
        LAB_F7.Text = generalInfo.UnitF & "/" & generalInfo.UnitL
        LAB_F8.Text = generalInfo.UnitF & "/" & generalInfo.UnitL

        ' Any failure while hiding the release-only tab is ignored so that construction can
        ' continue.
        Try
            If VersionRelease Then
                TabControl1.TabPages.Remove(TabPage3)
            End If
        Catch ex As Exception

        End Try
        Try
            ' Fills the grids once for the requested indexes. Setting CBX_DS.SelectedIndex then
            ' raises CBX_DS_SelectedIndexChanged, which refills the wall, stage and wall-element
            ' lists for that section. An exception here skips the remaining selections but leaves
            ' the form usable.
            Call UpdateTableW1(DesignSections(nDS), nW, iST, MyReports(0))
            CBX_DS.SelectedIndex = nDS
            ' Selecting the wall and stage afterwards rebuilds the tables for the requested ones.
            CBX_Wall.SelectedIndex = nW
            CBX_StageN.SelectedIndex = iST
        Catch ex As Exception
        End Try

        'Remove other result types when only performing trench cutting
        If EnableOnlyTrench = True Then
            'Only show wall results
            TabControl1.TabPages.Remove(TabPage2)
            TabControl1.TabPages.Remove(TabPage3)
            TabControl1.TabPages.Remove(TabPage4)
            TabControl1.TabPages.Remove(TabEnvelope)
        End If
    End Sub

    Private Sub UpdateCBX()

    End Sub

    ''' <summary>
    ''' Rebuilds the grids from generator tables laid out as text(gridColumn, k). Entries k = 0 and
    ''' 1 form a two-line column header, and each k from 2 up becomes one grid row. Each table is
    ''' built inside its own Try, so a failing generator leaves only its own grid empty.
    ''' DGR_SliceResults and DGR_WE are cleared further down, next to where they are refilled.
    ''' </summary>
    Private Sub UpdateTableW1(ByRef DS As DesignSection, ByRef nW As Integer,
                              ByRef iST As Integer, ByRef myRep As PrintReport)

        ' text is reused for every table. Each generator call leaves its output in text, which is
        ' read immediately afterwards.
        Dim text(,) As String
        Dim row, col, ic, ir, colIndex As Integer
        Dim siaux, hname As String
        Dim a() As String

        ' Columns and rows are cleared in separate Try blocks so that a failure on one grid does
        ' not stop the others from being emptied.
        Try
            DGR.Columns.Clear()
        Catch ex As Exception
        End Try

        Try
            DGR.Rows.Clear()
        Catch ex As Exception
        End Try

        Try
            DGR_Supports.Columns.Clear()
        Catch ex As Exception
        End Try
        Try
            DGR_Supports.Rows.Clear()
        Catch ex As Exception
        End Try

        Try
            DGR_WE.Columns.Clear()
        Catch ex As Exception
        End Try

        Try
            DGRenvelope.Columns.Clear()
        Catch ex As Exception
        End Try
        Try
            DGRenvelope.Rows.Clear()
        Catch ex2 As Exception
        End Try

        ''''PERFORM WALL RESULTS
        Try
            ' Arguments are the wall, the stage, the output table, project info, the
            ' per-unit-length flag from CHK_PerUL, two fixed True flags and the stage's
            ' earthquake-use setting.
            Call GenerateWallResultsTable(DS.MyWall(nW), iST, text, DS.ProjectInfo, CHK_PerUL.Checked, True, True,
                                                              DS.Stages(iST).EQ_Use)
        Catch ex As Exception
        End Try
        Try
            ' Worked example: if text is sized (4, 6), then ir = 4 and ic = 6. Text rows 1 to 4
            ' become grid columns COL_0 to COL_3, text row 0 is not shown, and text columns 2 to 6
            ' become five grid rows. a therefore needs ir entries, indexed 0 to ir - 1.
            ir = text.GetUpperBound(0)
            ic = text.GetUpperBound(1)
            ReDim a(ir - 1)
            For row = 1 To ir
                ' A header entry that cannot be read gives a single-space header instead of
                ' aborting the whole table.
                Try
                    siaux = text(row, 0) & vbNewLine & text(row, 1)
                    If siaux = "" Then siaux = ""
                Catch ex As Exception
                    siaux = " "
                End Try
                colIndex = row - 1
                hname = "COL_" & colIndex
                DGR.Columns.Add(hname, siaux)
                DGR.Columns(colIndex).ReadOnly = True
                DGR.Columns(colIndex).Width = 50
                DGR.Columns(colIndex).SortMode = DataGridViewColumnSortMode.NotSortable
            Next row
            For col = 2 To ic
                For row = 1 To ir
                    ' Empty cells are replaced by a single space before the row is added.
                    If text(row, col) = "" Then text(row, col) = " "
                    a(row - 1) = text(row, col)
                Next row
                ' a is refilled for each row. Rows.Add copies its values into the new row's cells,
                ' so reusing the array does not change rows already added.
                DGR.Rows.Add(a)
            Next col
        Catch ex As Exception
        End Try

        ''''PERFORM ENVELOPE
        Try
            ' text is reset so that, if the envelope generator fails, GetUpperBound throws and the
            ' envelope grid stays empty instead of repeating the wall table.
            text = Nothing
            Call GenerateWallResultsEnvelopeTable(DS.MyWall(nW), iST, text, DS.ProjectInfo, CHK_PerUL.Checked, True, True)
        Catch ex As Exception
        End Try

        Try
            ir = text.GetUpperBound(0)
            ic = text.GetUpperBound(1)
            ' Unlike the other tables, the envelope keeps text row 0 as a grid column, so a has ir
            ' + 1 entries and the grid column index equals row. With ir = 9 there are 10 columns,
            ' and columns 8 and 9 are widened to 80.
            ReDim a(ir)
            For row = 0 To ir
                Try
                    siaux = text(row, 0) & vbNewLine & text(row, 1)
                    If siaux = "" Then siaux = ""
                Catch ex As Exception
                    siaux = " "
                End Try
                hname = "COL_" & colIndex
                DGRenvelope.Columns.Add(hname, siaux)
                DGRenvelope.Columns(row).ReadOnly = True
                DGRenvelope.Columns(row).Width = 50
                If row > 7 Then DGRenvelope.Columns(row).Width = 80
                DGRenvelope.Columns(row).SortMode = DataGridViewColumnSortMode.NotSortable

            Next row
            For col = 2 To ic
                For row = 0 To ir
                    If text(row, col) = "" Then text(row, col) = " "
                    a(row) = text(row, col)
                Next row
                DGRenvelope.Rows.Add(a)
            Next col

        Catch ex As Exception
        End Try

        'FF124 - add support tables 
        Try
            ' Resetting text to (0, 0) means a generator that adds nothing gives ir = 0. ReDim
            ' a(-1) then makes an empty array and both loops run zero times, so the supports grid
            ' stays empty.
            ReDim text(0, 0)
            Call GenerateSupportResultsTable(DS.Supports, DS, -1, text, CHK_PerUL.Checked)
            ir = text.GetUpperBound(0)
            ic = text.GetUpperBound(1)
            ReDim a(ir - 1)
            For row = 1 To ir
                Try
                    siaux = text(row, 0) & vbNewLine & text(row, 1)
                    If siaux = "" Then siaux = ""
                Catch ex As Exception
                    siaux = " "
                End Try
                colIndex = row - 1
                hname = "COL_" & colIndex
                DGR_Supports.Columns.Add(hname, siaux)
                DGR_Supports.Columns(colIndex).ReadOnly = True
                DGR_Supports.Columns(colIndex).Width = 50
                DGR_Supports.Columns(colIndex).SortMode = DataGridViewColumnSortMode.NotSortable
            Next row
            For col = 2 To ic
                For row = 1 To ir
                    If text(row, col) = "" Then text(row, col) = " "
                    a(row - 1) = text(row, col)
                Next row
                DGR_Supports.Rows.Add(a)
            Next col
        Catch

        End Try

        'FF126 - add table DGR_SliceResults content

        Try
            'Clear DGR_SliceResults columns and content
            DGR_SliceResults.Rows.Clear()
            ' Clearing happens whatever the stage, so a stage without slope-stability results
            ' shows an empty slice grid rather than another stage's slices.
            DGR_SliceResults.Columns.Clear()

            'Fill only if slope stability calculation has been performed
            If DS.Stages(iST).SlopeStabIsCalculated Then
                'Add generated table into DGR_SliceResults
                Call DS.Stages(iST).SlopeSur.GenerateSlopeSliceTable(text, DS.Stages(iST).SlopeSur, DS.Stages(iST).SLPcrit,
                                                                     iST, 0,
                                                                     DS.Stages(iST).SlopeSur.Slices.GetUpperBound(0), DS)
                ' The slice table covers every slice of the stage's slope surface, from index 0 to
                ' the upper bound of Slices, for its SLPcrit entry. It is unpacked with the same
                ' header-row convention as the wall table.
                ir = text.GetUpperBound(0)
                ic = text.GetUpperBound(1)

                ReDim a(ir - 1)
                For row = 1 To ir
                    Try
                        siaux = text(row, 0) & vbNewLine & text(row, 1)
                        If siaux = "" Then siaux = ""
                    Catch ex As Exception
                        siaux = " "
                    End Try
                    colIndex = row - 1
                    hname = "COL_" & colIndex
                    DGR_SliceResults.Columns.Add(hname, siaux)
                    DGR_SliceResults.Columns(colIndex).ReadOnly = True
                    DGR_SliceResults.Columns(colIndex).Width = 50
                    DGR_SliceResults.Columns(colIndex).SortMode = DataGridViewColumnSortMode.NotSortable
                Next row

                For col = 2 To ic
                    For row = 1 To ir
                        If text(row, col) = "" Then text(row, col) = " "
                        a(row - 1) = text(row, col)
                    Next row
                    DGR_SliceResults.Rows.Add(a)
                Next col
            End If

        Catch ex As Exception

        End Try

        '   Clear DGR_WE content
        Try
            ' Only the rows are cleared here; DGR_WE's columns were cleared at the top of the
            ' method.
            DGR_WE.Rows.Clear()
        Catch ex As Exception

        End Try

        Try
            'update DGR_WE content
            Dim iw = CBX_WallElement.SelectedIndex
            ' The wall element comes from CBX_WallElement. With nothing selected the index is -1,
            ' indexing WallElements throws, and the outer Catch leaves DGR_WE with no rows or
            ' columns.
            DS.WallElements(iw).GenerateResultsTable(DS.WallElements(iw), iST, text, DS.ProjectInfo,
                                                     CHK_PerUL.Checked, True, True, WallSections)
            Try
                ir = text.GetUpperBound(0)
                ic = text.GetUpperBound(1)

                ReDim a(ir - 1)
                For row = 1 To ir
                    Try
                        siaux = text(row, 0) & vbNewLine & text(row, 1)
                        If siaux = "" Then siaux = ""
                    Catch ex As Exception
                        siaux = " "
                    End Try
                    colIndex = row - 1
                    hname = "COL_" & colIndex
                    DGR_WE.Columns.Add(hname, siaux)
                    DGR_WE.Columns(colIndex).ReadOnly = True
                    DGR_WE.Columns(colIndex).Width = 50
                    DGR_WE.Columns(colIndex).SortMode = DataGridViewColumnSortMode.NotSortable
                Next row

                ' These elevation boxes are refreshed only when the wall-element table was built,
                ' using the same wall 0 or StagesR rule as the constructor. If no wall element is
                ' selected, the boxes keep their previous values.
                If nW = 0 Then
                    Txt_FirstLeft.Text = DS.Stages(iST).WallTopActive
                    Txt_SecLeft.Text = DS.Stages(iST).WallBottomActive
                    Txt_FirstRight.Text = DS.Stages(iST).WallTopActive
                    Txt_SecRight.Text = DS.Stages(iST).WallBottomActive
                Else
                    Txt_FirstLeft.Text = DS.StagesR(iST).WallTopActive
                    Txt_SecLeft.Text = DS.StagesR(iST).WallBottomActive
                    Txt_FirstRight.Text = DS.StagesR(iST).WallTopActive
                    Txt_SecRight.Text = DS.StagesR(iST).WallBottomActive
                End If


                For col = 2 To ic
                    For row = 1 To ir
                        If text(row, col) = "" Then text(row, col) = " "
                        a(row - 1) = text(row, col)
                    Next row
                    DGR_WE.Rows.Add(a)
                Next col
            Catch

            End Try

        Catch
        End Try


    End Sub

    ''' <summary>
    ''' Repopulates the wall, stage and wall-element lists for the newly chosen section, keeping the
    ''' previous selections where they still fit, then rebuilds all grids.
    ''' </summary>
    Private Sub CBX_DS_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CBX_DS.SelectedIndexChanged
        Dim i, iDS, iW, iST, k As Integer
        Try
            iDS = CBX_DS.SelectedIndex
            If iDS < 0 Then iDS = 0
            iW = CBX_Wall.SelectedIndex
            If iW < 0 Then iW = 0
            ' A wall index beyond the new section's walls falls back to 0.
            If iW > DesignSections(iDS).MyWall.GetUpperBound(0) Then iW = 0
            Try
                CBX_Wall.Items.Clear()
                For i = 0 To DesignSections(iDS).MyWall.GetUpperBound(0)
                    CBX_Wall.Items.Add(i & ": " & DesignSections(iDS).MyWall(i).Name)
                Next
            Catch
            End Try

            'stage
            iST = CBX_StageN.SelectedIndex
            If iST < 0 Then iST = 0
            ' A stage index beyond the new section's stages is clamped to the last stage. For
            ' example, stage 5 with stages 0 to 3 available becomes 3.
            If iST > DesignSections(iDS).Stages.GetUpperBound(0) Then iST =
    DesignSections(iDS).Stages.GetUpperBound(0)
            Try
                CBX_StageN.Items.Clear()
                For i = 0 To DesignSections(iDS).Stages.GetUpperBound(0)
                    CBX_StageN.Items.Add(i & ": " & DesignSections(iDS).Stages(i).Name)
                Next
            Catch
            End Try

            'end stage

            CBX_Wall.Text = iW & ": " & DesignSections(iDS).MyWall(iW).Name
            CBX_StageN.Text = iST & ": " & DesignSections(iDS).Stages(iST).Name

            Try
                ' The grids are rebuilt with the clamped indexes before the wall-element list is
                ' refilled.
                Call UpdateTableW1(DesignSections(iDS), iW, iST, MyReports(0))
            Catch
            End Try

            'update DGR_WE combobox
            Try
                ' If listing the wall elements fails, the Catch below hides the wall-element group
                ' and grid. They are shown only when the list is built successfully.
                CBX_WallElement.Items.Clear()
                For i = 0 To DesignSections(iDS).WallElements.GetUpperBound(0)
                    CBX_WallElement.Items.Add(i & ": " & DesignSections(iDS).WallElements(i).Name)
                Next
                GRB_WE.Visible = True
                DGR_WE.Visible = True
            Catch
                GRB_WE.Visible = False
                DGR_WE.Visible = False
            End Try

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the tab control tracking the form size with fixed offsets. For example, an 800 by 600
    ''' form gives a tab control 812 wide and 540 high.
    ''' </summary>
    Private Sub Me_Resize(sender As System.Object, e As System.EventArgs) Handles MyBase.Resize
        TabControl1.Height = Me.Height - 60
        TabControl1.Width = Me.Width + 12
    End Sub

    ''' <summary>
    ''' Re-reads all three combo selections, clamps them with the same rules as the section handler,
    ''' and rebuilds every grid without repopulating any list.
    ''' </summary>
    Private Sub CBX_Wall_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CBX_Wall.SelectedIndexChanged
        Dim iDS, iW, iST As Integer

        Try
            iDS = CBX_DS.SelectedIndex
            If iDS < 0 Then iDS = 0
            iW = CBX_Wall.SelectedIndex
            If iW < 0 Then iW = 0
            If iW > DesignSections(iDS).MyWall.GetUpperBound(0) Then iW = 0
            iST = CBX_StageN.SelectedIndex
            If iST < 0 Then iST = 0
            If iST > DesignSections(iDS).Stages.GetUpperBound(0) Then iST =
                DesignSections(iDS).Stages.GetUpperBound(0)
            Try
                Call UpdateTableW1(DesignSections(iDS), iW, iST, MyReports(0))
            Catch
            End Try
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Handles a stage change in the same way as the wall handler: it clamps the three indexes and
    ''' rebuilds all grids.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CBX_StageN.SelectedIndexChanged
        Dim iDS, iW, iST As Integer

        Try
            iDS = CBX_DS.SelectedIndex
            If iDS < 0 Then iDS = 0
            iW = CBX_Wall.SelectedIndex
            If iW < 0 Then iW = 0
            If iW > DesignSections(iDS).MyWall.GetUpperBound(0) Then iW = 0
            iST = CBX_StageN.SelectedIndex
            If iST < 0 Then iST = 0
            If iST > DesignSections(iDS).Stages.GetUpperBound(0) Then iST =
                DesignSections(iDS).Stages.GetUpperBound(0)
            Try
                Call UpdateTableW1(DesignSections(iDS), iW, iST, MyReports(0))
            Catch
            End Try
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' sender is the menu item, whose Tag was set by DGR_Rclick to the clicked grid's Tag. If no
    ''' grid has been right-clicked, the Tag is Nothing, CInt gives 0, and no case runs.
    ''' GetClipboardContent takes the grid's selected cells, and passing True to SetDataObject keeps
    ''' the data on the clipboard after the application exits.
    ''' </summary>
    Private Sub CopyTableToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CopyTableToolStripMenuItem.Click
        Dim icount, irows, i, j, ic As Integer
        Dim text(,) As String

        Try
            Select Case CInt(sender.Tag)
                Case 1
                    icount = DGR.Columns.Count - 1
                    irows = DGR.Rows.Count
                    ReDim text(icount, irows)
                    For ic = 0 To icount
                        text(ic, 0) = DGR.Columns(ic).HeaderText
                        For j = 0 To irows - 1
                            i = j + 1
                            text(ic, i) = DGR(ic, j).ToString
                        Next
                    Next

                    Clipboard.SetDataObject(DGR.GetClipboardContent(), True)
                Case 2
                    icount = DGR_Supports.Columns.Count - 1
                    irows = DGR_Supports.Rows.Count
                    ReDim text(icount, irows)
                    For ic = 0 To icount
                        text(ic, 0) = DGR_Supports.Columns(ic).HeaderText
                        For j = 0 To irows - 1
                            i = j + 1
                            text(ic, i) = DGR_Supports(ic, j).ToString
                        Next
                    Next
                    Clipboard.SetDataObject(DGR_Supports.GetClipboardContent(), True)
                Case 3
                    Clipboard.SetDataObject(DGR_SliceResults.GetClipboardContent(), True)
                Case 4
                    Clipboard.SetDataObject(DGR_WE.GetClipboardContent(), True)
                Case 5
                    Clipboard.SetDataObject(DGRenvelope.GetClipboardContent(), True)
            End Select


        Catch
        End Try

    End Sub

    ''' <summary>
    ''' One handler serves all five grids. It passes the grid's Tag on to the copy menu item and
    ''' opens the menu relative to the form. e.Location is relative to the grid, so it is moved 80
    ''' pixels down. For example, a click at (100, 20) opens the menu at (100, 100) on the form.
    ''' </summary>
    Private Sub DGR_Rclick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles _
        DGR_WE.MouseClick, DGR_SliceResults.Click, DGR_Supports.MouseClick, DGR.MouseClick, DGRenvelope.Click
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim p As Point = e.Location
            p.Y = p.Y + 80
            CopyTableToolStripMenuItem.Tag = sender.tag
            CNTM_Right.Show(Me, p)
        End If
    End Sub

    ''' <summary>
    ''' The per-unit-length flag is passed to the generators, so toggling it rebuilds every grid
    ''' with clamped indexes.
    ''' </summary>
    Private Sub CHK_PerUL_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CHK_PerUL.CheckedChanged
        Dim iW, iST, iDS As Integer
        Try
            iDS = CBX_DS.SelectedIndex
            If iDS < 0 Then iDS = 0
            iW = CBX_Wall.SelectedIndex
            If iW < 0 Then iW = 0
            If iW > DesignSections(iDS).MyWall.GetUpperBound(0) Then iW = 0

            iST = CBX_StageN.SelectedIndex
            If iST < 0 Then iST = 0
            If iST > DesignSections(iDS).Stages.GetUpperBound(0) Then iST =
    DesignSections(iDS).Stages.GetUpperBound(0)
            Try
                Call UpdateTableW1(DesignSections(iDS), iW, iST, MyReports(0))
            Catch
            End Try
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Localizes the form's own controls first, then each context menu item using the form's name.
    ''' </summary>
    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
        For Each itm As ToolStripMenuItem In CNTM_Right.Items
            InitToolMenuItem(itm, Me.Name)
        Next
    End Sub

    ''' <summary>
    ''' Exits when no wall element is selected, which is the case just after the list is cleared.
    ''' Otherwise it rebuilds all grids, and the wall-element index is read again inside
    ''' UpdateTableW1.
    ''' </summary>
    Private Sub CBX_WallElement_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CBX_WallElement.SelectedIndexChanged
        Dim iDS, iW, iST, iWE As Integer

        Try
            iDS = CBX_DS.SelectedIndex
            If iDS < 0 Then iDS = 0
            iW = CBX_Wall.SelectedIndex
            If iW < 0 Then iW = 0
            iWE = CBX_WallElement.SelectedIndex
            If iWE < 0 Then Exit Sub
            iST = CBX_StageN.SelectedIndex
            If iST < 0 Then iST = 0
            If iST > DesignSections(iDS).Stages.GetUpperBound(0) Then iST =
                DesignSections(iDS).Stages.GetUpperBound(0)

            Try
                Call UpdateTableW1(DesignSections(iDS), iW, iST, MyReports(0))
            Catch
            End Try
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Converts the two left-side elevations to wall indexes with Find_iAtEL. It then computes the
    ''' four side-0 forces between those indexes and shows each rounded to two decimals. On Error
    ''' sends any failure, such as a non-numeric elevation or a stage index of -1, to ER1, ending
    ''' the handler.
    ''' </summary>
    Private Sub Btn_CalcLeft_Click(sender As System.Object, e As System.EventArgs) Handles Btn_CalcLeft.Click
        Dim idStage, R1, R2, iW, iDS As Integer
        Dim i1, i2 As Double
        Dim fact As Double
        On Error GoTo ER1

        iDS = CBX_DS.SelectedIndex
        If iDS < 0 Then iDS = 0
        iW = CBX_Wall.SelectedIndex
        If iW < 0 Then iW = 0
        idStage = CBX_StageN.SelectedIndex
        ' CDbl parses using the current culture. Text that will not convert jumps to ER1 before
        ' the outputs are reset, so the previous results stay on screen.
        i1 = CDbl(Txt_FirstLeft.Text)
        i2 = CDbl(Txt_SecLeft.Text)
        R1 = Find_iAtEL(DesignSections(iDS).MyWall(iW), i1)
        R2 = Find_iAtEL(DesignSections(iDS).MyWall(iW), i2)
        ' fact is the active wall bottom for the stage: taken from Stages for wall 0 and from
        ' StagesR for any other wall.
        If iW = 0 Then
            fact = DesignSections(iDS).Stages(idStage).WallBottomActive
        Else
            fact = DesignSections(iDS).StagesR(idStage).WallBottomActive
        End If

        ' The outputs are set to "N/C" before calculating, so if a force calculation fails
        ' partway, the boxes not yet reached show "N/C" rather than stale values.
        Me.Txt_Soil1.Text = "N/C"
        Me.Txt_Surch1.Text = "N/C"
        Me.Txt_Water1.Text = "N/C"
        Me.Txt_EQ1.Text = "N/C"


        Me.Txt_Soil1.Text = Math.Round(SoilForceOnWallSide(DesignSections(iDS).MyWall(iW),
                            idStage, R1, R2, False, 0, False, fact), 2)
        Me.Txt_Surch1.Text = Math.Round(SurchargeForceOnWallSide(DesignSections(iDS).MyWall(iW),
                             idStage, R1, R2, False, 0, False, fact), 2)
        Me.Txt_Water1.Text = Math.Round(WaterForceOnWallSide(DesignSections(iDS).MyWall(iW),
                             idStage, R1, R2, False, 0, False, fact), 2)
        Me.Txt_EQ1.Text = Math.Round(EQForceOnWallSide(DesignSections(iDS).MyWall(iW), idStage,
                          R1, R2, False, 0, False, fact), 2)

ER1:
    End Sub

    ''' <summary>
    ''' Mirrors the left-side calculation, using the right-side elevation boxes and side 1.
    ''' </summary>
    Private Sub Btn_CalcRight_Click(sender As System.Object, e As System.EventArgs) Handles Btn_CalcRight.Click
        Dim idStage, R1, R2, iW, iDS As Integer
        Dim fact, i1, i2 As Double
        On Error GoTo ER1

        ' The elevations are parsed before any combo is read, so invalid text leaves the previous
        ' right-side results unchanged.
        i1 = CDbl(Txt_FirstRight.Text)
        i2 = CDbl(Txt_SecRight.Text)

        iDS = CBX_DS.SelectedIndex
        If iDS < 0 Then iDS = 0
        iW = CBX_Wall.SelectedIndex
        If iW < 0 Then iW = 0

        idStage = CBX_StageN.SelectedIndex

        ' Both elevations are converted to indexes on the selected wall. As on the left side, the
        ' stage index is not clamped, and an invalid stage ends the handler at ER1.
        R1 = Find_iAtEL(DesignSections(iDS).MyWall(iW), i1)
        R2 = Find_iAtEL(DesignSections(iDS).MyWall(iW), i2)
        If iW = 0 Then
            fact = DesignSections(iDS).Stages(idStage).WallBottomActive
        Else
            fact = DesignSections(iDS).StagesR(idStage).WallBottomActive
        End If

        'stage loose on the right
        Me.Txt_Soil2.Text = "N/C"
        Me.Txt_Surch2.Text = "N/C"
        Me.Txt_Water2.Text = "N/C"
        Me.Txt_EQ2.Text = "N/C"

        ' The sixth argument 1 selects the right side, and fact is the active wall bottom, as on
        ' the left side.
        Me.Txt_Soil2.Text = Math.Round(SoilForceOnWallSide(DesignSections(iDS).MyWall(iW), idStage, R1, R2, False, 1, False, fact),
                            2)
        Me.Txt_Surch2.Text = Math.Round(SurchargeForceOnWallSide(DesignSections(iDS).MyWall(iW), idStage,
                             R1, R2, False, 1, False, fact), 2)
        Me.Txt_Water2.Text = Math.Round(WaterForceOnWallSide(DesignSections(iDS).MyWall(iW), idStage, R1, R2,
                            False, 1, False, fact), 2)
        Me.Txt_EQ2.Text = Math.Round(EQForceOnWallSide(DesignSections(iDS).MyWall(iW), idStage, R1, R2, False,
                          1, False, fact), 2)
ER1:
    End Sub
End Class
