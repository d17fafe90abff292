' Edits the surcharges of one design section, stage by stage, through an eleven-column grid bound
' by hand to the global DesignSections array. The data constructor picks the section, adds unit
' suffixes to the column headers, fills the stage list and shows the form modally. Choosing a
' stage refills the grid for that stage. Each validated cell is written back to
' DesignSections(nSectionCur).Surcharges(row), and a rejected entry is overwritten with the stored
' value. OK assigns wall indexes, recomputes surface surcharges, refreshes bitmaps and links, then
' closes the dialog.
Option Strict Off
Option Explicit On
Imports System.Xml
Public Class FRM_Surcharges_Man
    ''' <summary>
    ''' Index into DesignSections of the section being edited, after it has been replaced by
    ''' GetMyDSparent. Every handler reads and writes DesignSections(nSectionCur), so it must be set
    ''' before the list or the grid is filled.
    ''' </summary>
    Dim nSectionCur As Integer

    ''' <summary>
    ''' Loads no section data and never shows the form: it only passes the form, the document and
    ''' the element to AddControlFormToXml. nSectionCur stays 0 on this path.
    ''' </summary>
    Public Sub New(ByRef xDoc As XmlDocument, ByRef node As XmlElement)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)
    End Sub
    ''' <summary>
    ''' n is the stage to preselect and nSectionCur1 the requested section. The order matters:
    ''' nSectionCur must be resolved before DGR_Units and UpdateStageList read it. ShowDialog blocks
    ''' inside the constructor until OK sets DialogResult or the form is closed.
    ''' </summary>
    Public Sub New(ByVal n As Integer, ByRef nSectionCur1 As Integer)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()
        nSectionCur = nSectionCur1

        ' Edits go to the section GetMyDSparent returns for the requested index, not necessarily
        ' to nSectionCur1 itself.
        nSectionCur = GetMyDSparent(DesignSections, nSectionCur)
        ' Suffixes are appended to the current header text, so this runs once per form instance,
        ' here.
        DGR_Units(DesignSections(nSectionCur).ProjectInfo.UnitSystem)
        ' Setting the selected index raises LST_ST_SelectedIndexChanged, and that is what first
        ' fills the grid.
        UpdateStageList(n)
        Me.ShowDialog()
    End Sub
    ''' <summary>
    ''' Adds one entry per element of Stages. For example, upper bound 2 gives "Stage 0", "Stage 1"
    ''' and "Stage 2", so a list index equals a stage index. The grid handlers use the list index
    ''' directly as the stage subscript l. A preselect index that is out of range is ignored and
    ''' leaves nothing selected.
    ''' </summary>
    Private Sub UpdateStageList(ByVal n1 As Integer)
        Dim u As Integer = 0
        Dim i As Integer
        u = DesignSections(nSectionCur).Stages.GetUpperBound(0)
        For i = 0 To u
            LST_ST.Items.Add("Stage " & i)
        Next i  ' NOTE ON STAGES
        ' we only update the listbox with the index of stages
        ' however: we only see the indexes in the listbox, not the names

        Try : LST_ST.SelectedIndex = n1 : Catch ex As Exception : End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the grid for stage nS with one row per surcharge, row j matching Surcharges(j).
    ''' Columns: 0 active in stage nS, 1 on wall, 2 on surface, 3 and 4 the start X and Z, 5 and 6
    ''' the end X and Z, 7 to 10 qX start, qZ start, qX end, qZ end. The flags and X are the same
    ''' for every stage, while active, Z and the loads are per stage. Any exception, including a
    ''' Nothing array, is swallowed and leaves the grid as far as it got.
    ''' </summary>
    Private Sub UpdateDGR(ByRef S() As Surcharge, ByRef DT As DataGridView, ByVal nS As Integer)
        Try
            DT.Rows.Clear()
            Dim j As Integer
            Dim n As Integer = S.GetUpperBound(0)
            ' An empty array has upper bound -1, so the grid is left cleared with no rows.
            If n < 0 Then Exit Sub
            ' Adds n + 1 rows in one call. For example, upper bound 2 adds rows 0 to 2, which
            ' keeps grid rows and surcharge indexes aligned for editing and deleting.
            DT.Rows.Add(n + 1)
            For j = 0 To n
                DT.Item(0, j).Value = S(j).IsActive(nS)
                DT.Item(1, j).Value = S(j).IsOnWall
                DT.Item(2, j).Value = S(j).IsSurface
                DT.Item(3, j).Value = S(j).X(0)
                DT.Item(4, j).Value = S(j).Z(0, nS)
                DT.Item(5, j).Value = S(j).X(1)
                DT.Item(6, j).Value = S(j).Z(1, nS)
                DT.Item(7, j).Value = S(j).qX(0, nS)
                DT.Item(8, j).Value = S(j).qZ(0, nS)
                DT.Item(9, j).Value = S(j).qX(1, nS)
                DT.Item(10, j).Value = S(j).qZ(1, nS)
            Next j
        Catch ex As Exception : End Try
    End Sub

    Private Sub LST_ST_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LST_ST.SelectedIndexChanged
        Dim n As Integer = LST_ST.SelectedIndex
        ' The index is -1 while nothing is selected, and stage -1 has no data to show.
        If n < 0 Then Exit Sub
        Try : UpdateDGR(DesignSections(nSectionCur).Surcharges, DGR, n) : Catch ex As Exception : End Try
    End Sub

    ''' <summary>
    ''' Having a handler at all stops the grid from showing its default error dialog when a cell
    ''' value cannot be parsed or formatted. Bad input is then left to CellValidated to restore.
    ''' </summary>
    Private Sub DGR_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGR.DataError
    End Sub
    ''' <summary>
    ''' A unit system of 1 gives feet and ksf, and 2 gives metres and kPa. Any other value appends a
    ''' single space. Columns 3 to 6 are coordinates and take the length unit, and columns 7 to 10
    ''' are loads and take the pressure unit.
    ''' </summary>
    Private Sub DGR_Units(ByVal myU As Integer)
        Dim SS As String = " "
        Dim sX As String = " "
        Select Case myU
            Case 1 ' American system
                SS = " (ksf)"
                sX = " (ft)"
            Case 2 ' si
                SS = " (kPa)"
                sX = " (m)"
        End Select

        DGR.Columns(3).HeaderText = DGR.Columns(3).HeaderText & sX
        DGR.Columns(4).HeaderText = DGR.Columns(4).HeaderText & sX
        DGR.Columns(5).HeaderText = DGR.Columns(5).HeaderText & sX
        DGR.Columns(6).HeaderText = DGR.Columns(6).HeaderText & sX
        DGR.Columns(7).HeaderText = DGR.Columns(7).HeaderText & SS
        DGR.Columns(8).HeaderText = DGR.Columns(8).HeaderText & SS
        DGR.Columns(9).HeaderText = DGR.Columns(9).HeaderText & SS
        DGR.Columns(10).HeaderText = DGR.Columns(10).HeaderText & SS
    End Sub

    ''' <summary>
    ''' Writes the edited cell back to the model. Column, row and stage come from the grid's current
    ''' cell and the list selection, not from e. Each coordinate and load case has its own Try,
    ''' whose Catch puts the stored model value back into the cell, so a conversion failure or a
    ''' deliberate Throw New Exception both undo the edit. Anything else is swallowed by the outer
    ''' Try.
    ''' </summary>
    Private Sub DGR_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGR.CellValidated
        Dim sKey As String
        Dim j As Integer, u As Integer
        Dim Y As Double, v As Double
        Dim S As String
        Dim dX As Double, dY As Double, Z0 As Double, Z1 As Double
        Dim u2 As Integer

        Dim n As Integer = DGR.CurrentCell.ColumnIndex
        Dim m As Integer = DGR.CurrentCell.RowIndex
        Dim m1 As Integer = DGR.Rows.Count - 1
        Dim l As Integer = LST_ST.SelectedIndex

        Try
            sKey = DGR.Item(n, m).Value
            Select Case n
                Case 0 ' Is Active
                    ' The active flag is kept separately for each stage, so this only changes
                    ' stage l.
                    DesignSections(nSectionCur).Surcharges(m).IsActive(l) = CBool(DGR.Item(n, m).Value)
                Case 1 ' is on a wall
                    ' A value of 1 turns the surcharge into a wall load. If it was a surface load,
                    ' it becomes a vertical line on the wall: both X at the wall X, Z from Top
                    ' down to Top - L, horizontal load 1 and vertical load 0 in every stage. For
                    ' example, Top 0 and L 10 give Z from 0 to -10. A value of 0 only clears the
                    ' flag.
                    j = CInt(DGR.Item(n, m).Value)
                    Select Case j
                        Case 0
                        Case 1
                            If DesignSections(nSectionCur).Surcharges(m).IsSurface Then
                                DesignSections(nSectionCur).Surcharges(m).IsSurface = False
                                ' The grid row is updated by hand because no refill follows the
                                ' edit.
                                DGR.Item(2, m).Value = 0
                                DGR.Item(3, m).Value = DesignSections(nSectionCur).MyWall(0).X
                                DGR.Item(5, m).Value = DesignSections(nSectionCur).MyWall(0).X
                                DGR.Item(4, m).Value = DesignSections(nSectionCur).MyWall(0).Top
                                DGR.Item(6, m).Value = DesignSections(nSectionCur).MyWall(0).Top - DesignSections(nSectionCur).MyWall(0).L
                                DGR.Item(7, m).Value = 1
                                DGR.Item(9, m).Value = 1
                                DGR.Item(8, m).Value = 0
                                DGR.Item(10, m).Value = 0
                                DesignSections(nSectionCur).Surcharges(m).X(0) = DesignSections(nSectionCur).MyWall(0).X
                                DesignSections(nSectionCur).Surcharges(m).X(1) = DesignSections(nSectionCur).MyWall(0).X
                                u2 = DesignSections(nSectionCur).Surcharges(0).IsActive.GetUpperBound(0)
                                For u = 0 To u2
                                    DesignSections(nSectionCur).Surcharges(m).Z(0, u) = DesignSections(nSectionCur).MyWall(0).Top
                                    DesignSections(nSectionCur).Surcharges(m).Z(1, u) = DesignSections(nSectionCur).MyWall(0).Top - DesignSections(nSectionCur).MyWall(0).L
                                    DesignSections(nSectionCur).Surcharges(m).qZ(0, u) = 0
                                    DesignSections(nSectionCur).Surcharges(m).qZ(1, u) = 0
                                    DesignSections(nSectionCur).Surcharges(m).qX(0, u) = 1
                                    DesignSections(nSectionCur).Surcharges(m).qX(1, u) = 1
                                Next
                            Else
                            End If
                    End Select
                    ' Stored whatever j was, so the flag always matches the checkbox even when no
                    ' geometry changed.
                    DesignSections(nSectionCur).Surcharges(m).IsOnWall = CInt(j)
                Case 2 ' is on surface
                    ' The mirror of column 1. Switching a wall load to a surface load spans it
                    ' from MyInfo.Left to the wall X. Each stage's Z is taken from Y_Surface at
                    ' those X values, and the load becomes purely vertical (qX 0, qZ 1).
                    j = CInt(DGR.Item(n, m).Value)
                    Select Case j
                        Case 0
                        Case 1
                            If DesignSections(nSectionCur).Surcharges(m).IsOnWall Then
                                DesignSections(nSectionCur).Surcharges(m).IsOnWall = False
                                DGR.Item(1, m).Value = 0
                                DesignSections(nSectionCur).Surcharges(m).X(0) = DesignSections(nSectionCur).MyInfo.Left
                                DesignSections(nSectionCur).Surcharges(m).X(1) = DesignSections(nSectionCur).MyWall(0).X
                                u2 = DesignSections(nSectionCur).Surcharges(m).IsActive.GetUpperBound(0)
                                For u = 0 To u2
                                    DesignSections(nSectionCur).Surcharges(m).Z(0, u) = Y_Surface(u, DesignSections(nSectionCur).MyInfo.Left, DesignSections(nSectionCur).Stages(u), DesignSections(nSectionCur).MyWall(0))
                                    DesignSections(nSectionCur).Surcharges(m).Z(1, u) = Y_Surface(u, DesignSections(nSectionCur).MyWall(0).X, DesignSections(nSectionCur).Stages(u), DesignSections(nSectionCur).MyWall(0))
                                    DesignSections(nSectionCur).Surcharges(m).qX(0, u) = 0
                                    DesignSections(nSectionCur).Surcharges(m).qZ(0, u) = 1
                                    DesignSections(nSectionCur).Surcharges(m).qX(1, u) = 0
                                    DesignSections(nSectionCur).Surcharges(m).qZ(1, u) = 1
                                Next

                                ' Refreshed after the loop so the row shows the new values for the
                                ' selected stage l only.
                                DGR.Item(3, m).Value = DesignSections(nSectionCur).Surcharges(m).X(0)
                                DGR.Item(4, m).Value = DesignSections(nSectionCur).Surcharges(m).Z(0, l)
                                DGR.Item(5, m).Value = DesignSections(nSectionCur).Surcharges(m).X(1)
                                DGR.Item(6, m).Value = DesignSections(nSectionCur).Surcharges(m).Z(1, l)
                                DGR.Item(7, m).Value = DesignSections(nSectionCur).Surcharges(m).qX(0, l)
                                DGR.Item(8, m).Value = DesignSections(nSectionCur).Surcharges(m).qZ(0, l)
                                DGR.Item(9, m).Value = DesignSections(nSectionCur).Surcharges(m).qX(1, l)
                                DGR.Item(10, m).Value = DesignSections(nSectionCur).Surcharges(m).qZ(1, l)
                            End If
                    End Select
                    DesignSections(nSectionCur).Surcharges(m).IsSurface = CInt(j)
                ' Start X. A surface load whose start equals its end is rejected, and a wall load
                ' always snaps to the wall X. Any other value strictly inside the wall thickness
                ' (X, X + W) is rejected. When the edit moves the load across the wall, IsAtLeft
                ' and the end X are adjusted before the new start X is stored.
                Case 3
                    Try
                        Y = DGR.Item(3, m).Value
                        If Y = DesignSections(nSectionCur).Surcharges(m).X(1) Then
                            If DesignSections(nSectionCur).Surcharges(m).IsSurface = True Then Throw New Exception
                        End If
                        If DesignSections(nSectionCur).Surcharges(m).IsOnWall Then
                            Y = DesignSections(nSectionCur).MyWall(0).X
                        Else
                            If Y > DesignSections(nSectionCur).MyWall(0).X And Y < DesignSections(nSectionCur).MyWall(0).X + DesignSections(nSectionCur).MyWall(0).W Then
                                Throw New Exception
                            Else
                                ' Crossing from left to right. For example, with wall X 0 and W 1,
                                ' start -5 and end 0, entering 3 sets IsAtLeft to False and pushes
                                ' the end to 4, giving a load from 3 to 4.
                                If DesignSections(nSectionCur).Surcharges(m).X(0) <= DesignSections(nSectionCur).MyWall(0).X And Y > DesignSections(nSectionCur).MyWall(0).X Then
                                    DesignSections(nSectionCur).Surcharges(m).IsAtLeft = False
                                    If DesignSections(nSectionCur).Surcharges(m).X(1) <= DesignSections(nSectionCur).MyWall(0).X Then
                                        DesignSections(nSectionCur).Surcharges(m).X(1) = Y + 1
                                    Else
                                        If DesignSections(nSectionCur).Surcharges(m).X(1) = Y Then DesignSections(nSectionCur).Surcharges(m).X(1) = Y + 1
                                    End If
                                    If DesignSections(nSectionCur).Surcharges(m).IsSurface Then
                                        ' This runs before X(0) is stored at the end of the case,
                                        ' so it sees the adjusted X(1) and the previous X(0).
                                        AdjustSurfaceSurcharge(DesignSections(nSectionCur).Surcharges(m), DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).MyWall, DesignSections(nSectionCur))
                                    End If
                                Else
                                    ' Crossing from right to left: the end is pinned to the wall
                                    ' face, so the load runs from Y to the wall X.
                                    If DesignSections(nSectionCur).Surcharges(m).X(0) >= DesignSections(nSectionCur).MyWall(0).X + DesignSections(nSectionCur).MyWall(0).W And Y <= DesignSections(nSectionCur).MyWall(0).X Then
                                        DesignSections(nSectionCur).Surcharges(m).IsAtLeft = True
                                        DesignSections(nSectionCur).Surcharges(m).X(1) = DesignSections(nSectionCur).MyWall(0).X
                                        If DesignSections(nSectionCur).Surcharges(m).IsSurface Then
                                            AdjustSurfaceSurcharge(DesignSections(nSectionCur).Surcharges(m), DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).MyWall, DesignSections(nSectionCur))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' Z and the end X are copied back to the grid because the branches above
                        ' may have changed them.
                        DesignSections(nSectionCur).Surcharges(m).X(0) = Y
                        DGR.Item(5, m).Value = DesignSections(nSectionCur).Surcharges(m).X(1)
                        DGR.Item(4, m).Value = DesignSections(nSectionCur).Surcharges(m).Z(0, l)
                        DGR.Item(6, m).Value = DesignSections(nSectionCur).Surcharges(m).Z(1, l)
                    Catch ex As Exception
                        DGR.Item(3, m).Value = DesignSections(nSectionCur).Surcharges(m).X(0)
                    End Try
                Case 4
                    Try
                        ' Start Z. A wall load must lie within [Top - L, Top] and must differ from
                        ' the end Z, and only an equal value gets a message box. For example, with
                        ' Top 0 and L 10, entering 2 or -11 is silently restored.
                        Y = DGR.Item(n, m).Value
                        If DesignSections(nSectionCur).Surcharges(m).IsOnWall Then
                            If Y > DesignSections(nSectionCur).MyWall(0).Top Then Throw New Exception
                            If Y < DesignSections(nSectionCur).MyWall(0).Top - DesignSections(nSectionCur).MyWall(0).L Then Throw New Exception
                            If Y = DesignSections(nSectionCur).Surcharges(m).Z(1, l) Then
                                S = "Y coordinates must be different" & vbCrLf
                                S = S & "Please enter a new value"
                                MsgBox(S, , "DEEP: Please enter another value")
                                Throw New Exception
                            End If
                        End If
                        ' For a surface load, the typed value is replaced by the ground level
                        ' Y_Surface gives at the start X for stage l, so it cannot be set freely.
                        If DesignSections(nSectionCur).Surcharges(m).IsSurface Then
                            Y = Y_Surface(l, DesignSections(nSectionCur).Surcharges(m).X(0), DesignSections(nSectionCur).Stages(l), DesignSections(nSectionCur).MyWall(0))
                            DGR.Item(n, m).Value = Y
                        End If
                        DesignSections(nSectionCur).Surcharges(m).Z(0, l) = Y
                    Catch
                        DGR.Item(n, m).Value = DesignSections(nSectionCur).Surcharges(m).Z(0, l)
                    End Try

                Case 5
                    Try
                        ' End X, mirroring column 3. Crossing to the right moves a start that lies
                        ' left of the wall to X + W. Crossing to the left sets the start to Y - 1.
                        ' For example, with wall X 0 and W 1, a load from 2 to 5 given end -3
                        ' becomes a load from -4 to -3 with IsAtLeft True.
                        Y = DGR.Item(n, m).Value
                        If Y = DesignSections(nSectionCur).Surcharges(m).X(0) Then
                            If DesignSections(nSectionCur).Surcharges(m).IsSurface = True Then Throw New Exception
                        End If
                        If DesignSections(nSectionCur).Surcharges(m).IsOnWall Then
                            Y = DesignSections(nSectionCur).MyWall(0).X
                        Else
                            If Y > DesignSections(nSectionCur).MyWall(0).X And Y < DesignSections(nSectionCur).MyWall(0).X + DesignSections(nSectionCur).MyWall(0).W Then
                                Throw New Exception
                            Else
                                If DesignSections(nSectionCur).Surcharges(m).X(1) <= DesignSections(nSectionCur).MyWall(0).X And Y > DesignSections(nSectionCur).MyWall(0).X Then
                                    DesignSections(nSectionCur).Surcharges(m).IsAtLeft = False
                                    If DesignSections(nSectionCur).Surcharges(m).X(0) <= DesignSections(nSectionCur).MyWall(0).X Then
                                        DesignSections(nSectionCur).Surcharges(m).X(0) = DesignSections(nSectionCur).MyWall(0).X + DesignSections(nSectionCur).MyWall(0).W
                                    Else
                                        If DesignSections(nSectionCur).Surcharges(m).X(0) = Y Then DesignSections(nSectionCur).Surcharges(m).X(0) = Y + 1
                                    End If
                                    If DesignSections(nSectionCur).Surcharges(m).IsSurface Then
                                        AdjustSurfaceSurcharge(DesignSections(nSectionCur).Surcharges(m), DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).MyWall, DesignSections(nSectionCur))
                                    End If
                                Else
                                    If DesignSections(nSectionCur).Surcharges(m).X(1) >= DesignSections(nSectionCur).MyWall(0).X + DesignSections(nSectionCur).MyWall(0).W And Y <= DesignSections(nSectionCur).MyWall(0).X Then
                                        DesignSections(nSectionCur).Surcharges(m).IsAtLeft = True
                                        DesignSections(nSectionCur).Surcharges(m).X(0) = Y - 1
                                        If DesignSections(nSectionCur).Surcharges(m).IsSurface Then
                                            AdjustSurfaceSurcharge(DesignSections(nSectionCur).Surcharges(m), DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).MyWall, DesignSections(nSectionCur))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        DesignSections(nSectionCur).Surcharges(m).X(1) = Y
                        DGR.Item(3, m).Value = DesignSections(nSectionCur).Surcharges(m).X(0)
                        DGR.Item(4, m).Value = DesignSections(nSectionCur).Surcharges(m).Z(0, l)
                        DGR.Item(6, m).Value = DesignSections(nSectionCur).Surcharges(m).Z(1, l)
                    Catch ex As Exception

                        DGR.Item(n, m).Value = DesignSections(nSectionCur).Surcharges(m).X(1)
                    End Try
                Case 6
                    Try
                        ' End Z, mirroring column 4: a wall load is checked against [Top - L, Top]
                        ' and against the start Z. A surface load takes Y_Surface at the end X for
                        ' stage l.
                        Y = DGR.Item(n, m).Value
                        If DesignSections(nSectionCur).Surcharges(m).IsOnWall Then
                            If Y > DesignSections(nSectionCur).MyWall(0).Top Then Throw New Exception
                            If Y < DesignSections(nSectionCur).MyWall(0).Top - DesignSections(nSectionCur).MyWall(0).L Then Throw New Exception
                            If Y = DesignSections(nSectionCur).Surcharges(m).Z(0, l) Then
                                S = "Y coordinates must be different" & vbCrLf
                                S = S & "Please enter a new value"
                                MsgBox(S, , "DEEP: Please enter another value")
                                Throw New Exception
                            End If
                        End If
                        If DesignSections(nSectionCur).Surcharges(m).IsSurface Then
                            Y = Y_Surface(l, DesignSections(nSectionCur).Surcharges(m).X(1), DesignSections(nSectionCur).Stages(l), DesignSections(nSectionCur).MyWall(0))
                            DGR.Item(n, m).Value = Y
                        End If
                        DesignSections(nSectionCur).Surcharges(m).Z(1, l) = Y
                    Catch
                        DGR.Item(n, m).Value = DesignSections(nSectionCur).Surcharges(m).Z(1, l)
                    End Try
                Case 7
                    Try
                        ' Columns 7 to 10 store the four load magnitudes for stage l only. Any
                        ' numeric value is accepted, and a value that fails conversion is restored
                        ' from the model.
                        Y = DGR.Item(n, m).Value
                        DesignSections(nSectionCur).Surcharges(m).qX(0, l) = Y
                    Catch
                        DGR.Item(n, m).Value = DesignSections(nSectionCur).Surcharges(m).qX(0, l)
                    End Try
                Case 8
                    Try
                        Y = DGR.Item(n, m).Value
                        DesignSections(nSectionCur).Surcharges(m).qZ(0, l) = Y
                    Catch
                        DGR.Item(n, m).Value = DesignSections(nSectionCur).Surcharges(m).qZ(0, l)
                    End Try
                Case 9
                    Try
                        Y = DGR.Item(n, m).Value
                        DesignSections(nSectionCur).Surcharges(m).qX(1, l) = Y
                    Catch
                        DGR.Item(n, m).Value = DesignSections(nSectionCur).Surcharges(m).qX(1, l)
                    End Try
                Case 10
                    Try
                        Y = DGR.Item(n, m).Value
                        DesignSections(nSectionCur).Surcharges(m).qZ(1, l) = Y
                    Catch
                        DGR.Item(n, m).Value = DesignSections(nSectionCur).Surcharges(m).qZ(1, l)
                    End Try
            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Only the model entry is erased here; the grid removes its own row after this event unless it
    ''' is cancelled. The erased index is the row being deleted.
    ''' </summary>
    Private Sub DGR_UserDeletingRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles DGR.UserDeletingRow
        Dim u As Integer, m1 As Integer
        Try
            u = e.Row.Index
            m1 = DGR.Rows.Count - 1
            ' Exceptions are swallowed and the event is not cancelled, so the grid row is still
            ' removed even if this erase throws.
            Erase_Surcharge(u, DesignSections(nSectionCur).Surcharges)
        Catch ex As Exception
        End Try
        Try
            m1 = DesignSections(nSectionCur).Surcharges.GetUpperBound(0)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Sets wall indexes with Surcharge_WallIndexes first, then gives right-wall loads index 1.
    ''' Next it recomputes every surface load, then refreshes bitmaps and links. Each model step
    ''' swallows its own exceptions, so a failure there still closes the dialog.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Dim u As Integer, v As Integer
        Try : Surcharge_WallIndexes(DesignSections(nSectionCur).Surcharges, DesignSections(nSectionCur).MyWall, DesignSections(nSectionCur).UseRightWall) : Catch ex As Exception : End Try
        If DesignSections(nSectionCur).UseRightWall Then
            Try
                v = DesignSections(nSectionCur).Surcharges.GetUpperBound(0)
                For u = 0 To v
                    ' When a right wall is used, a load that is not on the wall with start at or
                    ' beyond MyWall(1).X and end strictly beyond it gets WallIndex 1. For example,
                    ' with the right wall at 20, a load from 20 to 30 qualifies, while one from 15
                    ' to 30 keeps its earlier index.
                    If DesignSections(nSectionCur).Surcharges(u).IsOnWall = False Then
                        If DesignSections(nSectionCur).Surcharges(u).X(0) >= DesignSections(nSectionCur).MyWall(1).X And _
                            DesignSections(nSectionCur).Surcharges(u).X(1) > DesignSections(nSectionCur).MyWall(1).X Then
                            DesignSections(nSectionCur).Surcharges(u).WallIndex = 1
                        End If
                    End If
                Next u
            Catch ex As Exception
            End Try
        End If
        Try
            v = DesignSections(nSectionCur).Surcharges.GetUpperBound(0)
            For u = 0 To v
                ' Surface loads are recomputed for all stages because stage geometry may have
                ' changed since they were edited.
                If DesignSections(nSectionCur).Surcharges(u).IsSurface Then
                    AdjustSurfaceSurcharge(DesignSections(nSectionCur).Surcharges(u), DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).MyWall, DesignSections(nSectionCur))
                End If
            Next u
        Catch ex As Exception
        End Try

        UpdateBitmapsNow(DesignSections, False, nSectionCur)
        ExamineAllLinks(nSectionCur, DesignSections)
        ' DialogResult ends the modal ShowDialog started in the constructor; the caller
        ' disposes it.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Appends a wall load at index old upper bound + 1, or at 0 when the array is Nothing. It is a
    ''' vertical line on the wall face from Top to Top - L, with horizontal load 1 and vertical load
    ''' 0 in every stage. It starts inactive everywhere, then ActivateSurcharge is called for the
    ''' selected stage before the grid is refilled.
    ''' </summary>
    Private Sub BTN_Add_SurW_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Add_SurW.Click
        Dim u As Integer = 0
        Dim i As Integer

        Dim Xpts As Double, Zb As Double, Zt As Double, Xleft As Double, Xright As Double
        Dim qX As Double = 1
        Dim qX2 As Double = 0
        Dim m As Integer, nn As Integer
        Try : u = DesignSections(nSectionCur).Surcharges.GetUpperBound(0) : u += 1 : Catch ex As Exception : u = 0 : End Try
        ReDim Preserve DesignSections(nSectionCur).Surcharges(u)
        DesignSections(nSectionCur).Surcharges(u).Name = CStr(u)
        Xpts = Xright
        Xleft = DesignSections(nSectionCur).MyWall(0).X
        Xright = DesignSections(nSectionCur).MyWall(0).X
        Zt = DesignSections(nSectionCur).MyWall(0).Top
        Zb = DesignSections(nSectionCur).MyWall(0).Top - DesignSections(nSectionCur).MyWall(0).L
        ' Allocates the two X ends, 0 for the start and 1 for the end, on the new element.
        ReDim Preserve DesignSections(nSectionCur).Surcharges(u).X(1)
        DesignSections(nSectionCur).Surcharges(u).X(0) = Xleft
        DesignSections(nSectionCur).Surcharges(u).X(1) = Xright
        DesignSections(nSectionCur).Surcharges(u).IsAtLeft = True
        DesignSections(nSectionCur).Surcharges(u).IsSurface = False
        DesignSections(nSectionCur).Surcharges(u).IsElastic = True
        DesignSections(nSectionCur).Surcharges(u).IsOnWall = True
        DesignSections(nSectionCur).Surcharges(u).KeepBehindWall = False
        If DesignSections(nSectionCur).Surcharges(u).IsAtLeft Then
            ' Both ends equal the wall X here, so XkeepBack is always 0 for a new wall load.
            DesignSections(nSectionCur).Surcharges(u).XkeepBack = System.Math.Abs(DesignSections(nSectionCur).MyWall(0).X - Xright)
        Else
            DesignSections(nSectionCur).Surcharges(u).XkeepBack = System.Math.Abs(DesignSections(nSectionCur).MyWall(0).X - Xleft)
        End If

        nn = DesignSections(nSectionCur).Nstages
        ' Per-stage arrays get Nstages + 1 entries, subscripts 0 to Nstages. Only the last
        ' dimension of the 2-D arrays may change under ReDim Preserve.
        ReDim DesignSections(nSectionCur).Surcharges(u).IsActive(nn)
        ReDim Preserve DesignSections(nSectionCur).Surcharges(u).qX(1, nn)
        ReDim Preserve DesignSections(nSectionCur).Surcharges(u).qZ(1, nn)
        ReDim Preserve DesignSections(nSectionCur).Surcharges(u).Z(1, nn)
        For i = 0 To nn
            DesignSections(nSectionCur).Surcharges(u).Z(0, i) = Zt
            DesignSections(nSectionCur).Surcharges(u).Z(1, i) = Zb
            DesignSections(nSectionCur).Surcharges(u).qX(0, i) = qX
            DesignSections(nSectionCur).Surcharges(u).qX(1, i) = qX
            DesignSections(nSectionCur).Surcharges(u).qZ(0, i) = qX2
            DesignSections(nSectionCur).Surcharges(u).qZ(1, i) = qX2
            DesignSections(nSectionCur).Surcharges(u).IsActive(i) = False
        Next i
        m = LST_ST.SelectedIndex
        ' ActivateSurcharge gets the Stages upper bound as its limit, a separate value from the
        ' Nstages used to size the arrays above.
        nn = DesignSections(nSectionCur).Stages.GetUpperBound(0)
        ActivateSurcharge(DesignSections(nSectionCur).Surcharges(u), True, m, nn)
        Try : UpdateDGR(DesignSections(nSectionCur).Surcharges, DGR, LST_ST.SelectedIndex) : Catch ex As Exception : End Try
    End Sub

    ''' <summary>
    ''' Appends a surface load spanning from MyInfo.Left to the wall X, with a purely vertical load
    ''' of qZ 1. If the array is Nothing, GetUpperBound throws before the increment, so u stays 0. Z
    ''' is set for every stage from Y_Surface at the two ends, and the load is activated from the
    ''' selected stage as for wall loads.
    ''' </summary>
    Private Sub BTN_Add_SurS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Add_SurS.Click
        Dim u As Integer, i As Integer

        Dim Xleft As Double, Xright As Double
        Dim qX As Double = 0, qZ As Double = 1
        Dim m As Integer, nn As Integer
        Try : u = DesignSections(nSectionCur).Surcharges.GetUpperBound(0) : u += 1 : Catch ex As Exception : End Try
        ReDim Preserve DesignSections(nSectionCur).Surcharges(u)
        DesignSections(nSectionCur).Surcharges(u).Name = CStr(u)
        Xleft = DesignSections(nSectionCur).MyInfo.Left
        Xright = DesignSections(nSectionCur).MyWall(0).X
        ReDim Preserve DesignSections(nSectionCur).Surcharges(u).X(1)
        DesignSections(nSectionCur).Surcharges(u).X(0) = Xleft
        DesignSections(nSectionCur).Surcharges(u).X(1) = Xright
        ' The load lies left of the wall when its left end is at or before the wall X. XkeepBack
        ' is then measured from the right end, which here is the wall X.
        If Xleft <= DesignSections(nSectionCur).MyWall(0).X Then
            DesignSections(nSectionCur).Surcharges(u).IsAtLeft = True
        Else
            DesignSections(nSectionCur).Surcharges(u).IsAtLeft = False
        End If
        DesignSections(nSectionCur).Surcharges(u).IsSurface = True
        DesignSections(nSectionCur).Surcharges(u).IsElastic = True
        DesignSections(nSectionCur).Surcharges(u).IsOnWall = False
        DesignSections(nSectionCur).Surcharges(u).KeepBehindWall = False
        If DesignSections(nSectionCur).Surcharges(u).IsAtLeft Then
            DesignSections(nSectionCur).Surcharges(u).XkeepBack = System.Math.Abs(DesignSections(nSectionCur).MyWall(0).X - Xright)
        Else
            DesignSections(nSectionCur).Surcharges(u).XkeepBack = System.Math.Abs(DesignSections(nSectionCur).MyWall(0).X - Xleft)
        End If
        nn = DesignSections(nSectionCur).Nstages
        ReDim DesignSections(nSectionCur).Surcharges(u).IsActive(nn)
        ReDim Preserve DesignSections(nSectionCur).Surcharges(u).qX(1, nn)
        ReDim Preserve DesignSections(nSectionCur).Surcharges(u).qZ(1, nn)
        ReDim Preserve DesignSections(nSectionCur).Surcharges(u).Z(1, nn)
        For i = 0 To nn
            DesignSections(nSectionCur).Surcharges(u).qX(0, i) = qX
            DesignSections(nSectionCur).Surcharges(u).qX(1, i) = qX
            DesignSections(nSectionCur).Surcharges(u).qZ(0, i) = qZ
            DesignSections(nSectionCur).Surcharges(u).qZ(1, i) = qZ
            DesignSections(nSectionCur).Surcharges(u).IsActive(i) = False
            ' Runs for every stage before that stage's Z is written, so Z finally comes from
            ' Y_Surface regardless of what the adjustment set.
            AdjustSurfaceSurcharge(DesignSections(nSectionCur).Surcharges(u), DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).MyWall, DesignSections(nSectionCur))
            DesignSections(nSectionCur).Surcharges(u).Z(0, i) = Y_Surface(i, DesignSections(nSectionCur).Surcharges(u).X(0), DesignSections(nSectionCur).Stages(i), DesignSections(nSectionCur).MyWall(0))
            DesignSections(nSectionCur).Surcharges(u).Z(1, i) = Y_Surface(i, DesignSections(nSectionCur).Surcharges(u).X(1), DesignSections(nSectionCur).Stages(i), DesignSections(nSectionCur).MyWall(0))
        Next i
        m = LST_ST.SelectedIndex
        nn = DesignSections(nSectionCur).Stages.GetUpperBound(0)
        ActivateSurcharge(DesignSections(nSectionCur).Surcharges(u), True, m, nn)
        Try : UpdateDGR(DesignSections(nSectionCur).Surcharges, DGR, LST_ST.SelectedIndex) : Catch ex As Exception : End Try
    End Sub

    ''' <summary>
    ''' Copies the selected row's four load cells, columns 7 to 10, into every stage of that
    ''' surcharge, using the same order as UpdateDGR. For example, a row showing 1, 0, 2, 0 sets qX
    ''' start 1, qZ start 0, qX end 2 and qZ end 0 in all stages. The grid is not refilled, because
    ''' the visible stage already shows these values.
    ''' </summary>
    Private Sub BTN_ApplySameMag_Click(sender As System.Object, e As System.EventArgs) Handles BTN_ApplySameMag.Click
        Dim m As Integer, i As Integer
        Dim nS As Integer
        Dim nQ As Double, nQ2 As Double, nS2 As Double, nS3 As Double

        m = LST_ST.SelectedIndex
        If m < 0 Then Exit Sub
        If DGR.CurrentCell Is Nothing Then Exit Sub
        i = DGR.CurrentCell.RowIndex
        If i < 0 Then Exit Sub
        nS = 7
        nQ = DGR.Item(nS, i).Value
        nS2 = DGR.Item(nS + 1, i).Value
        nQ2 = DGR.Item(nS + 2, i).Value
        nS3 = DGR.Item(nS + 3, i).Value
        ' m is reused as the stage counter once it has confirmed a stage is selected.
        For m = 0 To DesignSections(nSectionCur).Stages.GetUpperBound(0)
            DesignSections(nSectionCur).Surcharges(i).qX(0, m) = nQ
            DesignSections(nSectionCur).Surcharges(i).qZ(0, m) = nS2
            DesignSections(nSectionCur).Surcharges(i).qX(1, m) = nQ2
            DesignSections(nSectionCur).Surcharges(i).qZ(1, m) = nS3
        Next m
    End Sub

    ''' <summary>
    ''' Removes the current row after a Yes/No confirmation. The grid row goes first, then the model
    ''' entry at the same index, which keeps rows and surcharges aligned. A missing current cell
    ''' throws and is caught, so nothing happens.
    ''' </summary>
    Private Sub BTN_Delete_Click(sender As System.Object, e As System.EventArgs) Handles BTN_Delete.Click
        Dim i As Integer
        Dim N As Integer
        Dim nm1 As Integer, nm0 As Integer

        Dim S As String

        Try
            i = DGR.CurrentCell.RowIndex
            If i < 0 Then Exit Sub
            S = "This action will permanently erase the selected surcharge." & vbCrLf
            S = S & "Do you want to proceed and delete the surcharge?"

            If MsgBox(S, MsgBoxStyle.YesNo, "Warning: Delete Surcharge") = MsgBoxResult.Yes Then
                ' RemoveAt from code does not raise UserDeletingRow, so Erase_Surcharge runs only
                ' once for this row.
                Try : DGR.Rows.RemoveAt(i) : Catch ex As Exception : End Try
                Erase_Surcharge(i, DesignSections(nSectionCur).Surcharges)
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Both constructors call this right after InitializeComponent. It runs before DGR_Units, so
    ''' the unit suffixes are appended to whatever header text it leaves.
    ''' </summary>
    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
