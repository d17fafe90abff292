''' <summary>
''' The load combinations (MOD_LoadCombinations.LoadCombinations) in a table: one row per
''' combination, its name and the behaviour of every load it holds (ignored, unfavorable,
''' favorable, automatic). OK writes the names and behaviours back; Cancel leaves them.
''' </summary>
Public Class FRM_LoadCombinations
    Inherits Form

    ''' <summary>
    ''' The list index of a behaviour is its Behave value plus one: Ignored is -1, Unfavorable 0,
    ''' Favorable 1 and Automatic 2.
    ''' </summary>
    Private ReadOnly Behaviours() As String = {"Ignored", "Unfavorable", "Favorable", "Automatic"}
    ''' <summary>
    ''' KindNames follows the order of the arrays returned by FactorLists, so index k names the kind
    ''' of FactorLists(k).
    ''' </summary>
    Private ReadOnly KindNames() As String = {"Line load", "Surcharge", "Footing", "Building", "Area load", "Point load", "Vehicle"}
    Friend WithEvents GRID As New DataGridView
    Friend WithEvents BTN_OK As New Button
    Friend WithEvents BTN_Cancel As New Button

    Public Sub New()
        Text = "Load combinations"
        Size = New Size(800, 400)
        BTN_OK.Text = "OK" : BTN_OK.Dock = DockStyle.Bottom
        BTN_Cancel.Text = "Cancel" : BTN_Cancel.Dock = DockStyle.Bottom
        GRID.Dock = DockStyle.Fill
        GRID.AllowUserToAddRows = False
        Controls.Add(GRID) : Controls.Add(BTN_OK) : Controls.Add(BTN_Cancel)
        AcceptButton = BTN_OK : CancelButton = BTN_Cancel
        FillGrid()
        ' The dialog runs inside the constructor and returns when OK or Cancel closes the form.
        ShowDialog()
    End Sub

    Private Function FactorLists(ByRef C As LoadCombination) As LoadCombinationFactor()()
        ' These are the combination's own arrays, so setting Behave on their elements writes into
        ' the combination.
        Return New LoadCombinationFactor()() {C.LineLoadFactors, C.SurchargeFactors, C.FootingFactors, C.BuildingFactors, C.AreaLoads, C.PointLoads, C.VehicleFactors}
    End Function

    ''' <summary>Columns follow the loads of the first combination (all hold the same loads).</summary>
    Private Sub FillGrid()
        Dim k, i, r As Integer
        GRID.Columns.Add("Name", "Name")
        ' With no combinations the table shows only the Name column.
        If LoadCombinations Is Nothing Then Exit Sub
        Dim L()() As LoadCombinationFactor = FactorLists(LoadCombinations(0))
        For k = 0 To 6
            If L(k) Is Nothing Then Continue For
            For i = 0 To L(k).GetUpperBound(0)
                Dim Col As New DataGridViewComboBoxColumn
                Col.HeaderText = KindNames(k) & " " & i
                Col.Items.AddRange(Behaviours)
                ' The tag {k, i} finds the factor again in FactorLists. For example, the column
                ' "Surcharge 2" has the tag {1, 2}.
                Col.Tag = New Integer() {k, i}
                GRID.Columns.Add(Col)
            Next
        Next
        For r = 0 To LoadCombinations.GetUpperBound(0)
            GRID.Rows.Add()
            GRID.Rows(r).Cells(0).Value = LoadCombinations(r).Name
            L = FactorLists(LoadCombinations(r))
            ' Column 0 holds the name, so the load columns start at 1.
            For i = 1 To GRID.Columns.Count - 1
                Dim KI() As Integer = CType(GRID.Columns(i).Tag, Integer())
                GRID.Rows(r).Cells(i).Value = Behaviours(L(KI(0))(KI(1)).Behave + 1)
            Next
        Next
    End Sub

    Private Sub BTN_OK_Click(sender As Object, e As EventArgs) Handles BTN_OK.Click
        Dim r, i As Integer
        ' EndEdit commits a cell still being edited, so its value is read below.
        GRID.EndEdit()
        If LoadCombinations IsNot Nothing Then
            For r = 0 To LoadCombinations.GetUpperBound(0)
                LoadCombinations(r).Name = CStr(GRID.Rows(r).Cells(0).Value)
                Dim L()() As LoadCombinationFactor = FactorLists(LoadCombinations(r))
                For i = 1 To GRID.Columns.Count - 1
                    Dim KI() As Integer = CType(GRID.Columns(i).Tag, Integer())
                    ' This is the inverse of the fill step. For example, "Favorable" is at index
                    ' 2, which gives Behave 1.
                    L(KI(0))(KI(1)).Behave = Array.IndexOf(Behaviours, CStr(GRID.Rows(r).Cells(i).Value)) - 1
                Next
            Next
        End If
        ' OK has already written the values back; Cancel closes the form without writing anything.
        Close()
    End Sub

    Private Sub BTN_Cancel_Click(sender As Object, e As EventArgs) Handles BTN_Cancel.Click
        Close()
    End Sub
End Class
