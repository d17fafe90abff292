''' <summary>
''' The factor of safety tables of the calculated trench combinations, one table each as
''' SlurryCombination.GenerateFSTHtable builds it (rows the quantities, columns the elevations).
''' </summary>
Public Class FRM_TrenchTables
    Inherits Form

    ''' <summary>
    ''' Builds one tab per calculated trench combination, so if no combination is calculated the
    ''' form shows an empty tab control.
    ''' </summary>
    Friend Sub New(ByRef SL() As MOD_SlurryTrench.SlurryCombination)
        Text = "Trench: factor of safety tables"
        Size = New Size(900, 500)
        Dim Tabs As New TabControl With {.Dock = DockStyle.Fill}
        Controls.Add(Tabs)
        Dim i, r, c As Integer
        For i = 0 To SL.GetUpperBound(0)
            If SL(i) Is Nothing OrElse Not SL(i).SLcombIsCalculated Then Continue For
            Dim S(,) As String = Nothing
            ' GenerateFSTHtable fills S by reference; the grid gets one column per index of its
            ' second dimension and one row per index of its first.
            SL(i).GenerateFSTHtable(SL(i), S, True)
            Dim GRID As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .ReadOnly = True}
            For c = 0 To S.GetUpperBound(1)
                GRID.Columns.Add("C" & c, "")
            Next
            For r = 0 To S.GetUpperBound(0)
                ' GetUpperBound gives the last index, so Row has one slot per column.
                Dim Row(S.GetUpperBound(1)) As Object
                For c = 0 To S.GetUpperBound(1)
                    Row(c) = S(r, c)
                Next
                GRID.Rows.Add(Row)
            Next
            ' An unnamed combination is titled by its array index, e.g. "Trench comb 2".
            Dim P As New TabPage(If(SL(i).name, "Trench comb " & i))
            P.Controls.Add(GRID)
            Tabs.TabPages.Add(P)
        Next
    End Sub
End Class
