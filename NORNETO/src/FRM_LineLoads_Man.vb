''' <summary>
''' Modal dialog for editing the line loads of one design section stage by stage, where each grid
''' row is one load and the stage list picks which per-stage values the grid shows. The second
''' constructor resolves the section, fills the wall and stage lists and opens itself with
''' ShowDialog. Choosing a stage refills the grid through UpdateDGR. Each validated cell is written
''' straight back into DesignSections(nSectionCur).LineLoads, and edits that break a rule restore
''' the stored value. The add, delete and apply buttons change that shared array directly, and OK
''' reconciles wall indexes and surface positions before hiding the form.
''' </summary>
Public Class FRM_LineLoads_Man
    ''' <summary>
    ''' Index into DesignSections of the section whose loads are edited; every handler reads and
    ''' writes through it.
    ''' </summary>
    Dim nSectionCur As Integer

    ''' <summary>
    ''' Calls InitFormLocale and passes the form, the XML document and the node to
    ''' AddControlFormToXml; it loads no section data and does not show the dialog.
    ''' </summary>
    Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        InitializeComponent()
        Call InitFormLocale()
        Call AddControlFormToXml(Me, xDoc, node)

    End Sub
    ''' <summary>
    ''' n is the stage to select first and nSectionCur1 the section index given by the caller; the
    ''' dialog stays modal until OK hides it.
    ''' </summary>
    Sub New(ByVal n As Integer, ByVal nSectionCur1 As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Call InitFormLocale()
        nSectionCur = nSectionCur1

        ' Add any initialization after the InitializeComponent() call.
        nSectionCur = GetMyDSparent(DesignSections, nSectionCur)
        Dim nw As Integer = DesignSections(nSectionCur1).MyWall.GetUpperBound(0)

        Try
            ' Item 0 stands for "all walls" and item i+1 for wall i; UpdateDGR relies on this
            ' offset of one, and column 0 parsing reads the number before the colon.
            COL_Wall.Items.Add("-1: " & "All walls")
            For i As Integer = 0 To nw
                COL_Wall.Items.Add(i & ": " & DesignSections(nSectionCur1).MyWall(i).Name)
            Next
        Catch ex As Exception
        End Try
        Call DGR_Units(DesignSections(nSectionCur).ProjectInfo.UnitSystem)
        ' Runs last because selecting a stage raises SelectedIndexChanged, which fills the grid
        ' using the wall list built above.
        Call UpdateStageList(n)

        ShowDialog()

    End Sub

    Private Sub UpdateStageList(ByVal n1 As Integer)

        ' One entry per element of Stages, so list index and stage index are the same number.
        Dim nSt As Integer = DesignSections(nSectionCur).Stages.GetUpperBound(0)
        For i As Integer = 0 To nSt
            LST_ST.Items.Add("Stage " & i)
        Next

        Try
            ' Raises SelectedIndexChanged, which fills the grid; an out-of-range n1 throws and is
            ' swallowed, leaving no stage selected and the grid empty.
            LST_ST.SelectedIndex = n1
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds every row from L for stage nS, so row r always shows load r; the delete handlers
    ''' and CellValidated depend on this match between row and array index.
    ''' </summary>
    Private Sub UpdateDGR(ByRef L() As LineLoad, ByRef DT As DataGridView, ByVal nS As Integer)
        Dim n, i, ni As Integer
        Try
            ' Clearing first means a repeated call never duplicates rows.
            DT.Rows.Clear()
            n = L.GetUpperBound(0)

            If n >= 0 Then
                ' Adds n+1 empty rows at once; with an upper bound of -1 nothing is added and the
                ' grid stays empty.
                DT.Rows.Add(n + 1)

                For i = 0 To n ' each line load

                    Try
                        If L(i).WallIndex >= 0 Then
                            ' Wall index k is shown as combo item k+1; an index past the end of
                            ' the list throws and falls back to "All walls".
                            DT(0, i).Value = COL_Wall.Items(L(i).WallIndex + 1).ToString
                        Else
                            DT(0, i).Value = COL_Wall.Items(0).ToString
                        End If
                    Catch ex As Exception
                        DT(0, i).Value = COL_Wall.Items(0).ToString
                    End Try

                    ' Columns 1, 5, 6 and 7 show the value for stage nS only; columns 2, 3 and 4
                    ' are the same for every stage.
                    DT(1, i).Value = L(i).IsActive(nS)

                    DT(2, i).Value = L(i).IsOnWall

                    DT(3, i).Value = L(i).IsSurface

                    DT(4, i).Value = L(i).X

                    DT(5, i).Value = L(i).Z(nS)

                    DT(6, i).Value = L(i).Px(nS)

                    DT(7, i).Value = L(i).Pz(nS)

                    ' The permanent flag is shown as 1 or 0 so that CellValidated column 8 can
                    ' read it back as a number.
                    If L(i).IsPerm Then
                        DT(8, i).Value = 1
                    Else
                        DT(8, i).Value = 0
                    End If

                Next


            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' A selection of -1 occurs when the list is cleared, and is ignored.
    ''' </summary>
    Private Sub LST_ST_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LST_ST.SelectedIndexChanged
        Dim ni As Integer = LST_ST.SelectedIndex
        If ni < 0 Then
            Exit Sub
        End If
        Try
            Call UpdateDGR(DesignSections(nSectionCur).LineLoads, DGR, ni)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Handling this event, even with an empty body, stops DataGridView from showing its default
    ''' error dialog when a cell value cannot be converted.
    ''' </summary>
    Private Sub DGR_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGR.DataError

    End Sub

    ''' <summary>
    ''' Appends the unit suffix to the headers of columns 4 and 5 (lengths) and 6 and 7 (loads per
    ''' length); it appends each time it runs, so it is called only once, from the constructor.
    ''' </summary>
    Private Sub DGR_Units(ByVal myU As Integer)

        Dim u1, u2 As String
        u1 = " "
        u2 = " "

        Select Case myU
            Case 1
                u1 = " (klf)"
                u2 = " (ft)"
            Case 2
                u1 = " (kN/m)"
                u2 = " (m)"
        End Select

        ' The suffixes actually written come from GeneralInfo.UnitWL and GeneralInfo.UnitL, and
        ' replace whatever the Select Case chose.
        u1 = " (" & GeneralInfo.UnitWL & ")"
        u2 = " (" & GeneralInfo.UnitL & ")"

        DGR.Columns(4).HeaderText = DGR.Columns(4).HeaderText & u2
        DGR.Columns(5).HeaderText = DGR.Columns(5).HeaderText & u2
        DGR.Columns(6).HeaderText = DGR.Columns(6).HeaderText & u1
        DGR.Columns(7).HeaderText = DGR.Columns(7).HeaderText & u1

    End Sub

    ''' <summary>
    ''' The row and column are taken from CurrentCell, not from e, and r is used directly as the
    ''' index into LineLoads; any exception that is not caught per case is swallowed by the outer
    ''' Try.
    ''' </summary>
    Private Sub DGR_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGR.CellValidated
        Dim c, r, rmax As Integer
        c = DGR.CurrentCell.ColumnIndex
        r = DGR.CurrentCell.RowIndex
        rmax = DGR.Rows.Count - 1
        Dim ni As Integer = LST_ST.SelectedIndex
        Try
            Dim v As String
            ' Values are read as String here; the numeric cases convert the cell again on their
            ' own.
            v = DGR(c, r).Value

            Select Case c

                Case 0
                    'Applied at Wall
                    Dim nMy, nND, niw As Integer
                    Dim st As String
                    Dim f As Double
                    Dim ix, iz As Integer
                    nMy = DesignSections(nSectionCur).MyWall.GetUpperBound(0)
                    nND = DesignSections(nSectionCur).LineLoads(r).WallIndex


                    ' Takes the text before the colon, so "-1: All walls" gives -1 and "2: name"
                    ' gives 2.
                    ix = v.IndexOf(":")
                    st = v.Substring(0, ix)
                    niw = CInt(st)
                    If niw = nND Then
                        ' do nothing
                    Else
                        ' With only wall 0 present there is nothing to move to, so the grid is
                        ' rebuilt from the data, which discards the edit.
                        If nMy = 0 Then
                            'revert
                            Call UpdateDGR(DesignSections(nSectionCur).LineLoads, DGR, ni)
                            Exit Sub
                        End If
                        ' The wall choice only affects loads placed on a wall; for other loads the
                        ' selection is kept in the grid only.
                        If DesignSections(nSectionCur).LineLoads(r).IsOnWall = False Then
                            'nothing to do
                        Else
                            ' Choosing "All walls" for a load on a wall keeps its previous
                            ' WallIndex.
                            If niw < 0 Then
                                'reasign the old index
                                DesignSections(nSectionCur).LineLoads(r).WallIndex = nND
                            Else
                                'reasign the new index
                                DesignSections(nSectionCur).LineLoads(r).WallIndex = niw
                                'x==Changed
                                DesignSections(nSectionCur).LineLoads(r).X = DesignSections(nSectionCur).MyWall(niw).X
                                'Z==Changed
                                iz = DesignSections(nSectionCur).LineLoads(r).IsActive.GetUpperBound(0)
                                ' Z is checked against the new wall for every stage up to
                                ' IsActive's upper bound, so this assumes Z has at least as many
                                ' elements as IsActive.
                                For j As Integer = 0 To iz
                                    ' Any Z outside [Top - L, Top] is reset to mid-height; with
                                    ' Top = 0 and L = 10, a Z of 3 or -12 becomes -5, while -4 is
                                    ' kept.
                                    If (DesignSections(nSectionCur).LineLoads(r).Z(j) > DesignSections(nSectionCur).MyWall(niw).Top) Or (DesignSections(nSectionCur).MyWall(niw).Top - DesignSections(nSectionCur).MyWall(niw).L > DesignSections(nSectionCur).LineLoads(r).Z(j)) Then
                                        DesignSections(nSectionCur).LineLoads(r).Z(j) = DesignSections(nSectionCur).MyWall(niw).Top - (DesignSections(nSectionCur).MyWall(niw).L / 2)
                                    End If
                                Next
                                DGR(4, r).Value = DesignSections(nSectionCur).MyWall(niw).X
                                ' Only the selected stage's Z is shown; the others were changed in
                                ' the data.
                                DGR(5, r).Value = DesignSections(nSectionCur).LineLoads(r).Z(ni)
                            End If
                        End If
                    End If


                ' The checkbox applies to the selected stage only; other stages keep their own
                ' flag.
                Case 1
                    'Is Active
                    DesignSections(nSectionCur).LineLoads(r).IsActive(ni) = DGR.Item(c, r).Value
                Case 2
                    'IsOnWall
                    Dim nD As Integer
                    ' The checkbox value is converted to Integer, True to 1 and False to 0.
                    Dim value As Integer = DGR(c, r).Value

                    Select Case value

                        Case 0
                            'not on wall,not handled here
                        Case 1
                            Dim nd1, n, i As Integer

                            'make online
                            nD = DesignSections(nSectionCur).LineLoads(r).WallIndex
                            ' A WallIndex of -1 maps to wall 0, so the load is placed on the first
                            ' wall.
                            nD = Math.Max(nD, 0)
                            ' Moving a load onto a wall resets it fully, with X at the wall, Z at
                            ' mid-height for every stage, Px = 1 and Pz = 0, and the grid row is
                            ' updated to match without a full refresh.
                            If DesignSections(nSectionCur).LineLoads(r).IsOnWall = False Then
                                ' is not on wall
                                DesignSections(nSectionCur).LineLoads(r).IsSurface = False
                                DesignSections(nSectionCur).LineLoads(r).IsOnWall = True

                                ' adjust dgr
                                DGR(3, r).Value = 0
                                DGR(4, r).Value = DesignSections(nSectionCur).MyWall(nD).X
                                DGR(5, r).Value = DesignSections(nSectionCur).MyWall(nD).Top - (DesignSections(nSectionCur).MyWall(nD).L / 2)
                                DGR(6, r).Value = 1
                                DGR(7, r).Value = 0
                                'adjust values
                                DesignSections(nSectionCur).LineLoads(r).X = DesignSections(nSectionCur).MyWall(nD).X
                                DesignSections(nSectionCur).LineLoads(r).Z(ni) = DesignSections(nSectionCur).MyWall(nD).Top - (DesignSections(nSectionCur).MyWall(nD).L / 2)
                                n = DesignSections(nSectionCur).LineLoads(r).IsActive.GetUpperBound(0)
                                For i = 0 To n

                                    DesignSections(nSectionCur).LineLoads(r).Z(i) = DesignSections(nSectionCur).MyWall(nD).Top - (DesignSections(nSectionCur).MyWall(nD).L / 2)
                                    DesignSections(nSectionCur).LineLoads(r).Pz(i) = 0
                                    DesignSections(nSectionCur).LineLoads(r).Px(i) = 1
                                Next i

                            Else
                                ' is on wall, nothing to do
                            End If

                    End Select
                    ' Runs for both values, so unchecking only clears the flag and leaves X, Z and
                    ' the magnitudes unchanged.
                    DesignSections(nSectionCur).LineLoads(r).IsOnWall = CBool(value)
                Case 3
                    'IsAtSurface
                    Dim nD As Integer
                    ' Same conversion as column 2; only the change to 1 moves the load.
                    Dim value As Integer = DGR(c, r).Value

                    Select Case value

                        Case 0
                            'not attsurface, not handled here
                        Case 1

                            ' Leaving a wall puts the load on the ground surface, halfway between
                            ' MyInfo.Left and wall 0's X; with Left = -20 and X = 0 this gives X =
                            ' -10.
                            If DesignSections(nSectionCur).LineLoads(r).IsOnWall Then
                                ' escape is on a wall

                                DesignSections(nSectionCur).LineLoads(r).IsOnWall = False
                                DGR.Item(2, r).Value = 0

                                'set new X
                                DesignSections(nSectionCur).LineLoads(r).X = 0.5 * (DesignSections(nSectionCur).MyInfo.Left + DesignSections(nSectionCur).MyWall(0).X)
                                Dim n As Integer
                                ' adjust new Z at X
                                n = DesignSections(nSectionCur).LineLoads(r).IsActive.GetUpperBound(0)
                                For i As Integer = 0 To n
                                    ' Each stage gets its own surface elevation at the new X from
                                    ' Y_Surface, with a vertical unit load (Px = 0, Pz = 1).
                                    DesignSections(nSectionCur).LineLoads(r).Z(i) = Y_Surface(i, DesignSections(nSectionCur).LineLoads(r).X, DesignSections(nSectionCur).Stages(i), DesignSections(nSectionCur).MyWall(0))
                                    DesignSections(nSectionCur).LineLoads(r).Px(i) = 0
                                    DesignSections(nSectionCur).LineLoads(r).Pz(i) = 1
                                Next
                                DGR.Item(4, r).Value = DesignSections(nSectionCur).LineLoads(r).X
                                DGR.Item(5, r).Value = DesignSections(nSectionCur).LineLoads(r).Z(ni)
                                DGR.Item(6, r).Value = DesignSections(nSectionCur).LineLoads(r).Px(ni)
                                DGR.Item(7, r).Value = DesignSections(nSectionCur).LineLoads(r).Pz(ni)

                                'Do nothing if it was alread set on surface


                            End If
                    End Select
                    ' Set for both values; unchecking only clears the flag.
                    DesignSections(nSectionCur).LineLoads(r).IsSurface = CBool(value)

                Case 4
                    'X
                    Dim nx As Double
                    Try
                        ' A value that cannot convert to Double throws, and the Catch puts back
                        ' the stored X.
                        nx = DGR(4, r).Value

                        If DesignSections(nSectionCur).LineLoads(r).IsOnWall Then
                            ' A load on a wall always takes wall 0's X, whatever was typed.
                            nx = DesignSections(nSectionCur).MyWall(0).X

                        Else

                            ' A position strictly inside wall 0's thickness is rejected; with X =
                            ' 0 and W = 0.6, 0.3 is rejected while 0 and 0.6 are accepted.
                            If nx > DesignSections(nSectionCur).MyWall(0).X And nx < DesignSections(nSectionCur).MyWall(0).X + DesignSections(nSectionCur).MyWall(0).W Then
                                Throw New Exception
                            End If
                            ' At this point the load still holds its previous X. nx is stored
                            ' before AdjustSurfaceLineLoad runs, so it sees the new position.
                            If DesignSections(nSectionCur).LineLoads(r).X <= DesignSections(nSectionCur).MyWall(0).X And nx > DesignSections(nSectionCur).MyWall(0).X Then
                                'goes from left surface to inside
                                If DesignSections(nSectionCur).LineLoads(r).IsSurface Then
                                    DesignSections(nSectionCur).LineLoads(r).X = nx
                                    Call AdjustSurfaceLineLoad(DesignSections(nSectionCur).LineLoads(r), DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).MyWall, DesignSections(nSectionCur))
                                End If
                            Else
                                ' The reverse crossing, from at or beyond the wall's far face to
                                ' at or left of its near face, gets the same surface adjustment.
                                If DesignSections(nSectionCur).LineLoads(r).X >= DesignSections(nSectionCur).MyWall(0).X + DesignSections(nSectionCur).MyWall(0).W And nx <= DesignSections(nSectionCur).MyWall(0).X Then
                                    'goes inside to left surface
                                    If DesignSections(nSectionCur).LineLoads(r).IsSurface Then
                                        DesignSections(nSectionCur).LineLoads(r).X = nx
                                        Call AdjustSurfaceLineLoad(DesignSections(nSectionCur).LineLoads(r), DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).MyWall, DesignSections(nSectionCur))
                                    End If
                                End If
                            End If

                        End If
                        ' Stored for every accepted value, even when no side crossing happened.
                        DesignSections(nSectionCur).LineLoads(r).X = nx

                        ' Shows the stage's stored Z again so the grid matches the data after the
                        ' X change.
                        DGR.Item(5, r).Value = DesignSections(nSectionCur).LineLoads(r).Z(ni)
                    Catch
                        DGR.Item(4, r).Value = DesignSections(nSectionCur).LineLoads(r).X
                    End Try
                Case 5
                    Dim nz As Double
                    Try
                        nz = DGR(c, r).Value

                        ' A load on a wall must stay within wall 0's height [Top - L, Top]; with
                        ' Top = 0 and L = 10, -12 or 1 is rejected and the stored Z is restored.
                        If DesignSections(nSectionCur).LineLoads(r).IsOnWall Then
                            'check if it is within the wall limits

                            If nz > DesignSections(nSectionCur).MyWall(0).Top Then
                                Throw New Exception
                            End If

                            If nz < DesignSections(nSectionCur).MyWall(0).Top - DesignSections(nSectionCur).MyWall(0).L Then
                                Throw New Exception
                            End If
                        End If

                        If DesignSections(nSectionCur).LineLoads(r).IsSurface Then
                            ' A surface load's Z is always the surface elevation at its X for this
                            ' stage, so a typed value is replaced and written back into the cell.
                            nz = Y_Surface(ni, DesignSections(nSectionCur).LineLoads(r).X, DesignSections(nSectionCur).Stages(ni), DesignSections(nSectionCur).MyWall(0))
                            DGR.Item(c, r).Value = nz
                        End If
                        DesignSections(nSectionCur).LineLoads(r).Z(ni) = nz

                    Catch
                        DGR.Item(c, r).Value = DesignSections(nSectionCur).LineLoads(r).Z(ni)
                    End Try
                Case 6
                    Dim npx As Double
                    Try
                        ' A non-numeric entry fails the conversion and the Catch restores the
                        ' stored Px for the stage.
                        npx = DGR(c, r).Value
                        DesignSections(nSectionCur).LineLoads(r).Px(ni) = npx
                    Catch
                        DGR.Item(c, r).Value = DesignSections(nSectionCur).LineLoads(r).Px(ni)

                    End Try

                Case 7
                    Dim npz As Double
                    Try
                        ' Same rule as column 6, for Pz.
                        npz = DGR(c, r).Value
                        DesignSections(nSectionCur).LineLoads(r).Pz(ni) = npz
                    Catch
                        DGR.Item(c, r).Value = DesignSections(nSectionCur).LineLoads(r).Pz(ni)
                    End Try

                Case 8

                    Dim isp As Double
                    Try
                        isp = DGR(c, r).Value
                        ' Only exactly 1 marks the load as permanent; any other number clears it,
                        ' and a failed conversion leaves the flag unchanged.
                        If isp = 1 Then
                            DesignSections(nSectionCur).LineLoads(r).IsPerm = True
                        Else
                            DesignSections(nSectionCur).LineLoads(r).IsPerm = False
                        End If
                    Catch ex As Exception
                    End Try

                Case Else

            End Select

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Fires only for a deletion by the user, before the grid removes the row, so the matching
    ''' load, at the same index as the row, is erased from the data first.
    ''' </summary>
    Private Sub DGR_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles DGR.UserDeletingRow
        Dim r, rn, rmax As Integer
        Try
            r = DGR.CurrentCell.RowIndex
            rmax = DGR.Rows.Count - 1
            Call Erase_LineLoad(r, DesignSections(nSectionCur).LineLoads)
        Catch ex As Exception
        End Try
        Try
            rn = DesignSections(nSectionCur).LineLoads.GetUpperBound(0)
        Catch ex As Exception
        End Try
        rn = rn
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Dim i, n As Integer
        ' Runs before the load checks below.
        Call UpdateBitmapsNow(DesignSections, False, nSectionCur)
        Try
            ' Each step has its own Try so a failure in one does not skip the steps after it; an
            ' exception part way through a loop still stops that loop.
            Call LineLoad_WallIndexes(DesignSections(nSectionCur).LineLoads, DesignSections(nSectionCur).MyWall, DesignSections(nSectionCur).UseRightWall)
        Catch ex As Exception
        End Try

        Try
            ' With a right wall, each load not on a wall is assigned by X: beyond wall 1 gives
            ' index 1, strictly between the two walls gives -1, and other positions keep their
            ' index.
            If DesignSections(nSectionCur).UseRightWall Then
                n = DesignSections(nSectionCur).LineLoads.GetUpperBound(0)
                For i = 0 To n
                    If DesignSections(nSectionCur).LineLoads(i).IsOnWall = False Then
                        If DesignSections(nSectionCur).LineLoads(i).X > DesignSections(nSectionCur).MyWall(1).X Then
                            DesignSections(nSectionCur).LineLoads(i).WallIndex = 1
                        ElseIf DesignSections(nSectionCur).LineLoads(i).X > DesignSections(nSectionCur).MyWall(0).X And DesignSections(nSectionCur).LineLoads(i).X < DesignSections(nSectionCur).MyWall(1).X Then
                            DesignSections(nSectionCur).LineLoads(i).WallIndex = -1
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try

        Try
            n = DesignSections(nSectionCur).LineLoads.GetUpperBound(0)
            For i = 0 To n
                ' Every load is passed through AdjustSurfaceLineLoad with the final positions,
                ' including loads that were not edited.
                Call AdjustSurfaceLineLoad(DesignSections(nSectionCur).LineLoads(i), DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).MyWall, DesignSections(nSectionCur))
            Next
        Catch ex As Exception
        End Try

        ' Links are examined and sections reset only after all load data is final.
        Call ExamineAllLinks(nSectionCur, DesignSections)
        Call ResetALLDesignSections(DesignSections)

        ' Hiding ends ShowDialog, which lets the constructor return; the caller disposes it.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()


    End Sub

    Private Sub BTN_Add_SurW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Add_SurW.Click

        Dim i, n, nSt As Integer
        Dim x, z, px, pz As Double
        ' Per-stage arrays run 0 to Nstages, so they have Nstages + 1 elements.
        nSt = DesignSections(nSectionCur).Nstages

        Try
            ' If LineLoads is Nothing, GetUpperBound throws and n keeps its default 0, so the
            ' first load goes at index 0.
            n = DesignSections(nSectionCur).LineLoads.GetUpperBound(0)
            n = n + 1
        Catch ex As Exception

        End Try
        If n < 0 Then n = 0


        ' Grows the array by one; earlier loads keep their index and so keep their grid row.
        ReDim Preserve DesignSections(nSectionCur).LineLoads(n)
        x = DesignSections(nSectionCur).MyWall(0).X
        ' The new load sits on wall 0 at mid-height, with a horizontal unit load (Px = 1, Pz = 0)
        ' in every stage.
        z = DesignSections(nSectionCur).MyWall(0).Top - (DesignSections(nSectionCur).MyWall(0).L / 2)
        px = 1
        pz = 0


        DesignSections(nSectionCur).LineLoads(n).name = n
        DesignSections(nSectionCur).LineLoads(n).X = x
        DesignSections(nSectionCur).LineLoads(n).IsSurface = False
        DesignSections(nSectionCur).LineLoads(n).IsElastic = True
        DesignSections(nSectionCur).LineLoads(n).IsOnWall = True
        DesignSections(nSectionCur).LineLoads(n).KeepBehindWall = False

        ' IsActive is created fresh, while ReDim Preserve on the new element's empty Z, Px and Pz
        ' arrays simply creates them.
        ReDim DesignSections(nSectionCur).LineLoads(n).IsActive(nSt)
        ReDim Preserve DesignSections(nSectionCur).LineLoads(n).Z(nSt)
        ReDim Preserve DesignSections(nSectionCur).LineLoads(n).Px(nSt)
        ReDim Preserve DesignSections(nSectionCur).LineLoads(n).Pz(nSt)

        For i = 0 To nSt
            DesignSections(nSectionCur).LineLoads(n).Px(i) = px
            DesignSections(nSectionCur).LineLoads(n).Pz(i) = pz
            DesignSections(nSectionCur).LineLoads(n).IsActive(i) = False
            DesignSections(nSectionCur).LineLoads(n).Z(i) = z
        Next


        ' Starts inactive everywhere and then activates from the section's current stage onward.
        Call ActivateLineLoad(DesignSections(nSectionCur).LineLoads(n), True, DesignSections(nSectionCur).StageCur, nSt)


        Try
            ' Refreshes at the selected stage so the new row appears at the bottom.
            Call UpdateDGR(DesignSections(nSectionCur).LineLoads, DGR, LST_ST.SelectedIndex)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub BTN_Add_SurS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Add_SurS.Click

        Dim n, nc, nSt As Integer
        Dim x, z, px, pz As Double
        nSt = DesignSections(nSectionCur).Nstages

        Try
            n = DesignSections(nSectionCur).LineLoads.GetUpperBound(0)
            n = n + 1
        Catch ex As Exception

        End Try
        If n < 0 Then n = 0


        ReDim Preserve DesignSections(nSectionCur).LineLoads(n)
        nc = LST_ST.SelectedIndex
        ' The surface load starts halfway between ProjectInfo.Left and wall 0, at the ground
        ' elevation of the stage selected in the list.
        x = 0.5 * (DesignSections(nSectionCur).MyWall(0).X + DesignSections(nSectionCur).ProjectInfo.Left)
        z = Y_Surface(nc, x, DesignSections(nSectionCur).Stages(nc), DesignSections(nSectionCur).MyWall(0))

        ' Surface loads start vertical (Pz = 1, Px = 0), the reverse of loads on a wall.
        pz = 1
        px = 0


        DesignSections(nSectionCur).LineLoads(n).X = x
        DesignSections(nSectionCur).LineLoads(n).IsSurface = True
        DesignSections(nSectionCur).LineLoads(n).IsElastic = True
        DesignSections(nSectionCur).LineLoads(n).IsOnWall = False
        DesignSections(nSectionCur).LineLoads(n).KeepBehindWall = False

        ReDim DesignSections(nSectionCur).LineLoads(n).IsActive(nSt)
        ReDim Preserve DesignSections(nSectionCur).LineLoads(n).Z(nSt)
        ReDim Preserve DesignSections(nSectionCur).LineLoads(n).Px(nSt)
        ReDim Preserve DesignSections(nSectionCur).LineLoads(n).Pz(nSt)

        For i As Integer = 0 To nSt
            DesignSections(nSectionCur).LineLoads(n).Px(i) = px
            DesignSections(nSectionCur).LineLoads(n).Pz(i) = pz
            DesignSections(nSectionCur).LineLoads(n).IsActive(i) = False
            ' Called once per stage and again after the loop, each time on the whole load with the
            ' section's Stages, StagesR and walls.
            Call AdjustSurfaceLineLoad(DesignSections(nSectionCur).LineLoads(n), DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).MyWall, DesignSections(nSectionCur))
        Next

        If DesignSections(nSectionCur).LineLoads(n).IsSurface Then
            Call AdjustSurfaceLineLoad(DesignSections(nSectionCur).LineLoads(n), DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).MyWall, DesignSections(nSectionCur))

        End If

        ' Activation starts from the section's current stage, not from the stage selected in the
        ' list.
        Call ActivateLineLoad(DesignSections(nSectionCur).LineLoads(n), True, DesignSections(nSectionCur).StageCur, DesignSections(nSectionCur).Nstages)


        Try
            Call UpdateDGR(DesignSections(nSectionCur).LineLoads, DGR, LST_ST.SelectedIndex)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub BTN_ApplySameMag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_ApplySameMag.Click
        Dim selI, selr, selc As Integer
        selI = LST_ST.SelectedIndex
        If selI < 0 Then Exit Sub
        If DGR.CurrentCell Is Nothing Then Exit Sub
        selr = DGR.CurrentCell.RowIndex
        If selr < 0 Then Exit Sub
        selc = 6
        ' The magnitudes come from the grid cells, meaning the values shown for the selected
        ' stage.
        Dim px As Double = DGR.Item(selc, selr).Value
        Dim pz As Double = DGR.Item(selc + 1, selr).Value
        'apply to all
        For j As Integer = 0 To DesignSections(nSectionCur).Stages.GetUpperBound(0)
            DesignSections(nSectionCur).LineLoads(selr).Px(j) = px
            DesignSections(nSectionCur).LineLoads(selr).Pz(j) = pz
        Next

    End Sub

    Private Sub BTN_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Delete.Click
        Dim selRow, selC As Integer
        Try
            selRow = DGR.CurrentCell.RowIndex
            If selRow < 0 Then Exit Sub
            'Ask the user
            Dim st As String = "This action will permanently erase the selected line load." & vbNewLine
            st = st & "Do you want to proceed and delete the line load?"

            ' Nothing changes unless the user answers Yes.
            Select Case MsgBox(st, vbYesNo, "Warning: Delete Line Load")

                Case vbYes
                    'yes
                    Try
                        ' Removing the row in code does not raise UserDeletingRow, so the load is
                        ' erased only once, by the next line.
                        DGR.Rows.RemoveAt(selRow)
                    Catch ex As Exception
                    End Try
                    ' The array is updated after the grid, so the remaining rows and loads keep
                    ' matching indexes.
                    Erase_LineLoad(selRow, DesignSections(nSectionCur).LineLoads)
                Case Else
                    'no
            End Select

        Catch ex As Exception
        End Try
    End Sub

    Private Sub InitFormLocale()
        ' Qualified with the module name because an unqualified call inside the class would
        ' resolve to this method and call itself.
        Call MOD_Localization.InitFormLocale(Me)
    End Sub

End Class
