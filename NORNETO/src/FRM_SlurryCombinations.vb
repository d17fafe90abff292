''' <summary>
''' The trench (slurry panel) combinations, MOD_SlurryTrench.SLcomb, in a table: one row per
''' combination with its name, design section, stage, boring, panel length, slurry unit weight,
''' slurry depth below the top, water elevation, mesh and surcharge. Add appends a combination with
''' the defaults of ResetSlurryCombination for the section and stage shown, Delete removes the
''' selected row. OK writes the table to SLcomb (GetValues True); Cancel leaves it.
''' </summary>
Public Class FRM_SlurryCombinations
    Inherits Form

    ''' <summary>
    ''' True only after OK has written the table to SLcomb.
    ''' </summary>
    Public GetValues As Boolean = False
    Private ReadOnly nDES As Integer
    ''' <summary>
    ''' Combs(r) holds the combination shown in grid row r; AddRow and BTN_Delete_Click change both
    ''' together so the indexes stay aligned for BTN_OK_Click.
    ''' </summary>
    Private Combs As New List(Of MOD_SlurryTrench.SlurryCombination)
    Private ReadOnly Headers() As String = {"Name", "Design section", "Stage", "Boring", "Panel length", "Slurry unit weight", "Slurry depth", "Water elevation", "Mesh", "Surcharge"}
    Friend WithEvents GRID As New DataGridView
    Friend WithEvents BTN_Add As New Button
    Friend WithEvents BTN_Delete As New Button
    Friend WithEvents BTN_OK As New Button
    Friend WithEvents BTN_Cancel As New Button

    Public Sub New(ByVal nDS As Integer)
        nDES = nDS
        Text = "Trench combinations"
        Size = New Size(900, 350)
        Dim Bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32}
        BTN_Add.Text = "Add" : BTN_Delete.Text = "Delete" : BTN_OK.Text = "OK" : BTN_Cancel.Text = "Cancel"
        Bar.Controls.AddRange(New Control() {BTN_Add, BTN_Delete, BTN_OK, BTN_Cancel})
        GRID.Dock = DockStyle.Fill
        ' Without the blank new row, the row count equals Combs.Count, which the OK loop relies
        ' on.
        GRID.AllowUserToAddRows = False
        For Each H As String In Headers
            GRID.Columns.Add(H, H)
        Next
        Controls.Add(GRID) : Controls.Add(Bar)
        AcceptButton = BTN_OK : CancelButton = BTN_Cancel
        If MOD_SlurryTrench.SLcomb IsNot Nothing Then
            For Each S As MOD_SlurryTrench.SlurryCombination In MOD_SlurryTrench.SLcomb
                ' Nothing entries in SLcomb are skipped and get no row.
                If S IsNot Nothing Then AddRow(S)
            Next
        End If
        ' The dialog runs inside the constructor; it returns after OK or Cancel closes it.
        ShowDialog()
    End Sub

    Private Sub AddRow(ByVal S As MOD_SlurryTrench.SlurryCombination)
        Combs.Add(S)
        GRID.Rows.Add(S.name, S.DSindex, S.MyStage, S.BoringN, S.Ls, S.Gsl, S.Dslurry, S.WaterEL, S.MyMesh, S.q)
    End Sub

    Private Sub BTN_Add_Click(sender As Object, e As EventArgs) Handles BTN_Add.Click
        Dim S As New MOD_SlurryTrench.SlurryCombination
        Dim Stage As Integer = DesignSections(nDES).StageCur
        S.ResetSlurryCombination(S, DesignSections(nDES), Stage)
        ' The name uses the current count, e.g. with two rows the new one is "Trench comb 2";
        ' after a delete, names can repeat.
        S.name = "Trench comb " & Combs.Count
        S.DSindex = nDES
        S.MyStage = Stage
        S.BoringN = DesignSections(nDES).BoringIndex
        ' Default water elevation is the first wall's Top minus its L, e.g. Top 10 and L 12 give
        ' -2.
        S.WaterEL = DesignSections(nDES).MyWall(0).Top - DesignSections(nDES).MyWall(0).L
        AddRow(S)
    End Sub

    Private Sub BTN_Delete_Click(sender As Object, e As EventArgs) Handles BTN_Delete.Click
        If GRID.CurrentRow Is Nothing Then Exit Sub
        ' The same CurrentRow index is used for both lists, taken before either removal changes
        ' it.
        Combs.RemoveAt(GRID.CurrentRow.Index)
        GRID.Rows.RemoveAt(GRID.CurrentRow.Index)
    End Sub

    Private Sub BTN_OK_Click(sender As Object, e As EventArgs) Handles BTN_OK.Click
        Dim r As Integer
        ' EndEdit commits the cell still being edited so its value is read below.
        GRID.EndEdit()
        Try
            For r = 0 To Combs.Count - 1
                Dim C As DataGridViewCellCollection = GRID.Rows(r).Cells
                Combs(r).name = CStr(C(0).Value)
                Combs(r).DSindex = CInt(C(1).Value)
                Combs(r).MyStage = CInt(C(2).Value)
                Combs(r).BoringN = CInt(C(3).Value)
                Combs(r).Ls = CDbl(C(4).Value)
                Combs(r).Gsl = CDbl(C(5).Value)
                Combs(r).Dslurry = CDbl(C(6).Value)
                Combs(r).WaterEL = CDbl(C(7).Value)
                Combs(r).MyMesh = CDbl(C(8).Value)
                Combs(r).q = CDbl(C(9).Value)
            Next
        Catch ex As Exception
            ' r names the row whose cell could not be converted; SLcomb is not reassigned and the
            ' dialog stays open.
            MsgBox("Row " & r & ": " & ex.Message, MsgBoxStyle.OkOnly, "Trench: Warning")
            Exit Sub
        End Try
        ' An empty table stores Nothing, which the constructor's IsNot Nothing check expects.
        MOD_SlurryTrench.SLcomb = If(Combs.Count = 0, Nothing, Combs.ToArray())
        GetValues = True
        Close()
    End Sub

    Private Sub BTN_Cancel_Click(sender As Object, e As EventArgs) Handles BTN_Cancel.Click
        Close()
    End Sub
End Class
