''' <summary>
''' Table of a project list (soil reinforcement sections, pile settings, expenses): one row per
''' item, one column per text, number, date or yes/no field of the item (a list of numbers is one
''' cell, the numbers separated by spaces). Rows can be added at the
''' bottom and deleted; fields the table does not show keep their values. OK refuses a cell that
''' is not a value of its field (an empty number cell is 0) and keeps the table open; after OK,
''' Items holds the rows.
''' </summary>
Public Class FRM_ItemTable
    Inherits Form

    Friend WithEvents GRD_Items As New DataGridView
    Friend WithEvents BTNOk As New Button
    Friend WithEvents BTNCancel As New Button
    Private ItemType As Type
    Private Fields As New List(Of Reflection.FieldInfo)
    ''' <summary>The items of the rows after OK (new rows are new items of the item type).</summary>
    Public Items As New List(Of Object)

    ''' <summary>
    ''' sTitle is the window title, MyItemType the type of the items, MyItems the list (may be
    ''' Nothing). Without AllowAddB rows can only be edited and deleted (items made elsewhere).
    ''' </summary>
    Public Sub New(ByVal sTitle As String, ByVal MyItemType As Type, ByVal MyItems As IEnumerable, Optional ByVal AllowAddB As Boolean = True)
        Me.Text = sTitle
        ItemType = MyItemType
        Me.Size = New Size(760, 360)
        Me.StartPosition = FormStartPosition.CenterParent
        GRD_Items.Dock = DockStyle.Fill
        GRD_Items.AllowUserToAddRows = AllowAddB
        GRD_Items.AllowUserToDeleteRows = True
        Dim P As New Panel With {.Dock = DockStyle.Bottom, .Height = 34}
        BTNOk.Text = "OK"
        BTNOk.Location = New Point(8, 5)
        BTNCancel.Text = "Cancel"
        BTNCancel.Location = New Point(90, 5)
        P.Controls.Add(BTNOk)
        P.Controls.Add(BTNCancel)
        Me.Controls.Add(GRD_Items)
        Me.Controls.Add(P)
        Me.AcceptButton = BTNOk
        Me.CancelButton = BTNCancel

        For Each F As Reflection.FieldInfo In ItemType.GetFields()
            If F.FieldType Is GetType(String) Or F.FieldType Is GetType(Double) Or F.FieldType Is GetType(Integer) Or
               F.FieldType Is GetType(Boolean) Or F.FieldType Is GetType(Date) Or F.FieldType Is GetType(Double()) Then
                Fields.Add(F)
                GRD_Items.Columns.Add(F.Name, F.Name)
            End If
        Next
        If MyItems Is Nothing Then Exit Sub
        For Each It As Object In MyItems
            If It Is Nothing Then Continue For
            Dim r As Integer = GRD_Items.Rows.Add()
            GRD_Items.Rows(r).Tag = It
            For i As Integer = 0 To Fields.Count - 1
                If Fields(i).FieldType Is GetType(Double()) Then
                    If Fields(i).GetValue(It) IsNot Nothing Then GRD_Items.Rows(r).Cells(i).Value = String.Join(" ", CType(Fields(i).GetValue(It), Double()))
                Else
                    GRD_Items.Rows(r).Cells(i).Value = CStr(Fields(i).GetValue(It))
                End If
            Next
        Next
    End Sub

    ''' <summary>The items of the rows, as an array of the item type.</summary>
    Public Function GetItems(Of T)() As T()
        Dim A(Items.Count - 1) As T
        For i As Integer = 0 To Items.Count - 1
            A(i) = CType(Items(i), T)
        Next
        Return A
    End Function

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        ' Every cell is read first, so a refused value leaves the items as they were.
        Dim Values As New List(Of Object())
        For Each R As DataGridViewRow In GRD_Items.Rows
            If R.IsNewRow Then Continue For
            Dim V(Fields.Count - 1) As Object
            For i As Integer = 0 To Fields.Count - 1
                Dim s As String = CStr(R.Cells(i).Value)
                If s Is Nothing Then s = ""
                Try
                    ' An empty cell of a number, date or yes/no field takes the field's default (0).
                    If Fields(i).FieldType Is GetType(Double()) Then
                        V(i) = Array.ConvertAll(s.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries), Function(x As String) CDbl(x))
                    ElseIf s.Trim = "" And Fields(i).FieldType.IsValueType Then
                        V(i) = Activator.CreateInstance(Fields(i).FieldType)
                    Else
                        V(i) = Conversion.CTypeDynamic(s, Fields(i).FieldType)
                    End If
                Catch ex As Exception
                    MsgBox("Row " & (R.Index + 1) & ", " & Fields(i).Name & ": """ & s & """ is not a valid value.", MsgBoxStyle.OkOnly, "Trench: Warning")
                    Exit Sub
                End Try
            Next
            Values.Add(V)
        Next
        Dim NewItems As New List(Of Object)
        Dim k As Integer = 0
        For Each R As DataGridViewRow In GRD_Items.Rows
            If R.IsNewRow Then Continue For
            ' The item of the row (a copy for a structure), or a new one for a new row.
            Dim It As Object = R.Tag
            If It Is Nothing Then It = Activator.CreateInstance(ItemType)
            ' A structure is set through a ValueType reference: passed as Object, VB would hand
            ' SetValue a copy of the box.
            Dim Box As ValueType = TryCast(It, ValueType)
            For i As Integer = 0 To Fields.Count - 1
                If Box Is Nothing Then Fields(i).SetValue(It, Values(k)(i)) Else Fields(i).SetValue(Box, Values(k)(i))
            Next
            If Box Is Nothing Then NewItems.Add(It) Else NewItems.Add(Box)
            k += 1
        Next
        Items = NewItems
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

End Class
