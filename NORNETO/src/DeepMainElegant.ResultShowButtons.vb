' Handles the main form's result-display toggle buttons. Each click reads the button's Pressed
' state and stores it either in a Show_ flag or in a DrawMyResults slot chosen by a ResultType
' value. It then calls refreshViews so the drawing uses the new setting. UpdateShowButtons works
' the other way, copying stored flags back onto the buttons. CheckStateContourButtons sets five
' contour buttons and their array slots in one step. The Tables button opens a modal results
' dialog instead of toggling a view.
Option Explicit On
Imports System.Math
Imports System.Drawing.Drawing2D 'Pens
Imports System.Drawing.Printing
Imports ZedGraph
Imports Microsoft.Office.Interop


Partial Public Class DeepMainElegant
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the five contour choices both to the ribbon buttons and to the given array, indexed
    ''' by ResultType values, so button state and drawing flags match after one call. The ByRef
    ''' arguments are only read here. Bfs drives the uplift button and the FS slot.
    ''' </summary>
    Private Sub CheckStateContourButtons(ByRef Bpress As Boolean, ByRef Bhead As Boolean, ByRef Bfs As Boolean, ByRef Bsve As Boolean, ByRef Bsvt As Boolean, ByRef MyDrawMyResults() As Boolean)
        RBTN_Results_Ucontours.Pressed = Bpress
        RBTN_Results_Whead.Pressed = Bhead
        RBTN_Results_SveContours.Pressed = Bsve
        RBTN_Results_SVTcontours.Pressed = Bsvt
        RBTN_Results_UpliftFS.Pressed = Bfs

        Dim n As Integer = ResultType.Press
        MyDrawMyResults(n) = Bpress

        n = ResultType.Head
        MyDrawMyResults(n) = Bhead

        n = ResultType.SVsurfT
        MyDrawMyResults(n) = Bsvt

        n = ResultType.SVsurfE
        MyDrawMyResults(n) = Bsve

        n = ResultType.FS
        MyDrawMyResults(n) = Bfs

    End Sub


    Private Sub RBTN_Results_WallFS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_WallFS.Click


        Dim nSec As Integer = nDesignSection
        ' sender is typed Object, so .Pressed is resolved late at run time; this works only while
        ' the handler is wired to a button that has a Pressed property.
        Dim BisPressed As Boolean = sender.Pressed
        Dim nParam As Integer = ResultType.Press

        Show_ToeFS = BisPressed
        ' Any exception from the redraw is caught and dropped, so the new flag stays recorded even
        ' if drawing fails and the user sees no message.
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RBTN_Results_Global_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_Global.Click

        Dim nSec As Integer = nDesignSection
        Dim BisPressed As Boolean = sender.Pressed

        Dim nParam As Integer = ResultType.ShowGlobalResults
        ' The If/ElseIf pair amounts to copying BisPressed into the ShowGlobalResults slot, which
        ' refreshViews then reads.
        If BisPressed = True Then
            DrawMyResults(nParam) = True
        ElseIf BisPressed = False Then
            DrawMyResults(nParam) = False
        End If
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RBTN_Results_GlobalContours_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_GlobalContours.Click

        Dim nSec As Integer = nDesignSection
        Dim BisPressed As Boolean = sender.Pressed

        Dim nParam As Integer = ResultType.ShowGlobalContours
        If BisPressed = True Then
            DrawMyResults(nParam) = True
        ElseIf BisPressed = False Then
            DrawMyResults(nParam) = False
        End If
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RBTN_Results_GlobalSlices_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_GlobalSlices.Click
        Dim nSec As Integer = nDesignSection
        Dim BisPressed As Boolean = sender.Pressed
        ' Slice results, min/max, envelopes and global envelopes use plain Show_ flags rather than
        ' DrawMyResults slots, but follow the same set-then-refresh pattern.
        Show_SliceResults = BisPressed
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub



    Private Sub RBTN_Results_Cost_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_Cost.Click

        Dim nSec As Integer = nDesignSection
        Dim BisPressed As Boolean = sender.Pressed

        Dim nParam As Integer = ResultType.ShowCost
        If BisPressed = True Then
            DrawMyResults(nParam) = True
        ElseIf BisPressed = False Then
            DrawMyResults(nParam) = False
        End If
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RBTN_Results_Time_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_Time.Click
        Dim nSec As Integer = nDesignSection
        Dim BisPressed As Boolean = sender.Pressed

        Dim nParam As Integer = ResultType.ShowCostTime
        If BisPressed = True Then
            DrawMyResults(nParam) = True
        ElseIf BisPressed = False Then
            DrawMyResults(nParam) = False
        End If
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RBTN_Results_ShowMinMax_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_ShowMinMax.Click
        Dim nSec As Integer = nDesignSection
        Dim BisPressed As Boolean = sender.Pressed
        Show_MinMax = BisPressed
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RBTN_Results_Envelope_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_Envelope.Click
        Dim nSec As Integer = nDesignSection
        Dim BisPressed As Boolean = sender.Pressed
        Show_Envelopes = BisPressed
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RBTN_Results_GlobalEnv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_GlobalEnv.Click
        Dim nSec As Integer = nDesignSection
        Dim BisPressed As Boolean = sender.Pressed
        Show_GlobalEnvelopes = BisPressed
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RBTN_Results_Table_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTN_Results_Tables.Click
        Try
            Dim nWall As Integer = CHK_UseWall.SelectedIndex
            ' SelectedIndex is -1 when no wall is chosen; Max clamps that to the first wall, e.g.
            ' -1 becomes 0 while 2 stays 2.
            nWall = Math.Max(nWall, 0)
            ' The stage passed on is the active design section's current stage, so nDesignSection
            ' must index an existing DesignSections entry.
            Dim nStage As Integer = DesignSections(nDesignSection).StageCur
            Dim frmResults As New FRM_TableResults(nDesignSection, nWall, nStage)
            ' The button is released before the dialog opens, so Tables acts as a one-shot action
            ' rather than a toggle.
            RBTN_Results_Tables.Pressed = False

            ' ShowDialog blocks until the table window closes; a form shown modally is not
            ' disposed on close, hence the explicit Dispose.
            frmResults.ShowDialog()
            frmResults.Dispose()
        Catch ex As Exception
            ' Unlike the toggle handlers, errors here are reported to the user.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Pushes the stored Show_ flags onto the toolbar and ribbon buttons; where two buttons share
    ''' one flag, both are set from it so both bars show the same state.
    ''' </summary>
    Public Sub UpdateShowButtons()
        TLB_ShowKaKp.Pressed = Show_KpKaValues
        TLB_ShowAssumptions.Pressed = Show_Assumptions
        RBTN_Show_Assumptions.Pressed = Show_Assumptions

        RBTN_Show_CF.Pressed = Show_Soil_CF
        ToolBarButton45NN.Pressed = Show_Soil_CF

        RBTN_Show_Dim.Pressed = Show_Dimensions
        ToolBarButton47NN.Pressed = Show_Dimensions
        btnAxesOn2.Pressed = ShowAxes
        btnAxesOnOff.Pressed = ShowAxes
        TOG_BoringSide.Pressed = ShowBoringOnSide
    End Sub
End Class
