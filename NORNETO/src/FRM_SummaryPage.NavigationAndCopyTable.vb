Partial Public Class FRM_SummaryPage
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ToggleButton3 ("All Design Sections") and ToggleButton4 ("One Design Section") head the two
    ''' groups of page toggles of NavigationBar1: the toggles that follow a header in the bar, up
    ''' to the next header or the separator, are shown while the header is pressed.
    ''' </summary>
    Private Sub NavigationGroupHeader_PressedChanged(sender As Object, e As EventArgs) Handles ToggleButton3.Click, ToggleButton3.PressedChanged, ToggleButton4.Click, ToggleButton4.PressedChanged
        Dim Header As Elegant.Ui.ToggleButton = Nothing
        For Each c As Control In NavigationBar1.Controls
            If c Is ToggleButton3 Or c Is ToggleButton4 Then
                Header = c
            ElseIf c Is Separator1 Then
                Exit For
            ElseIf Header IsNot Nothing Then
                If Header Is sender Then c.Visible = Header.Pressed
            End If
        Next
    End Sub

    Private Sub TOG_ShowWarnings_Click(sender As Object, e As EventArgs) Handles TOG_ShowWarnings.Click
        Dim modifyg As Boolean = False
        Try
            Dim frm As New FRM_ShowWarnings(False, nSectionCur, modifyg)
            frm.Dispose()
        Catch ex As Exception
        End Try
        TOG_ShowWarnings.Pressed = False
        Me.Focus()
    End Sub

    ''' <summary>
    ''' A new wall rebuilds the grids of the section for it (listDS_ItemChanged reads nWall and
    ''' refills the wall list, so the choice is put back afterwards).
    ''' </summary>
    Private Sub listWalls_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles listWalls.SelectionChangeCommitted
        If listWalls.SelectedIndex < 0 Then Exit Sub
        nWall = listWalls.SelectedIndex
        RefreshSectionGrids()
    End Sub

    Private Sub CHK_ReportWallElements_Click(sender As Object, e As EventArgs) Handles CHK_ReportWallElements.Click
        RefreshSectionGrids()
    End Sub

    Private Sub RefreshSectionGrids()
        Dim w As Integer = nWall
        listDS_ItemChanged(listDesignSections, EventArgs.Empty)
        Try
            If w < listWalls.Items.Count Then listWalls.SelectedIndex = w
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies the grid shown on the visible tab page to the clipboard.
    ''' </summary>
    Private Sub BTN_CopyTable_Click(sender As Object, e As EventArgs) Handles BTN_CopyTable.Click
        Try
            Dim G As DataGridView = FindGrid(TabControl1.SelectedTab)
            If G Is Nothing Then Exit Sub
            G.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            G.SelectAll()
            Dim D As DataObject = G.GetClipboardContent()
            If D IsNot Nothing Then Clipboard.SetDataObject(D, True)
        Catch ex As Exception
        End Try
    End Sub

    Private Function FindGrid(ByVal P As Control) As DataGridView
        If P Is Nothing Then Return Nothing
        For Each c As Control In P.Controls
            If TypeOf c Is DataGridView AndAlso c.Visible Then Return c
        Next
        For Each c As Control In P.Controls
            Dim G As DataGridView = FindGrid(c)
            If G IsNot Nothing Then Return G
        Next
        Return Nothing
    End Function

End Class
