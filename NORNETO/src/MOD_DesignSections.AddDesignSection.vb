' Appends one design section to the passed array by growing it by one slot, filling that slot from
' an existing section through Copy_DesignSection and giving it a generated name. The first
' overload copies the previous last section, and the second copies the section at index nDES. Both
' then size the new section's ReqWall arrays to match the source's, and any error is shown in a
' message box.
Partial Module MOD_DesignSections

    Public Sub ADD_DesignSection(ByRef DS() As DesignSection, ByRef CopyLoadCombsB As Boolean)
        Try
            Dim U As Integer = DS.GetUpperBound(0)
            ReDim Preserve DS(U + 1)
            ' Index is the old last slot, captured before growth; with sections 0..2, U=2 copies
            ' DS(2) into DS(3), named "New Section 3".
            Dim Index As Integer = U
            Dim NewIndex As Integer = U + 1

            Dim sMsg As String = "New Section " & NewIndex

            'copy selected properties
            Call Copy_DesignSection(DS(Index), DS(NewIndex), True, True, True, True, True, True, True, True, CopyLoadCombsB, True)
            DS(NewIndex).Name = sMsg

            Try
                ' If the source has no ReqWall array, GetUpperBound throws and the inner Catch
                ' leaves the new section's wall arrays as Copy_DesignSection set them.
                Dim W As Integer = DS(Index).ReqWall.GetUpperBound(0)

                ' ReDim without Preserve gives both arrays the source's bounds but fresh default
                ' elements.
                ReDim DS(NewIndex).ReqWall(W)
                ReDim DS(NewIndex).ReqWall_IsDetermined(W)
            Catch ex As Exception

            End Try

        Catch ex As Exception
            MsgBox(ex.ToString, , "DEEP: ERROR ADDING DESIGN SECTION")
        End Try
    End Sub

    Public Sub ADD_DesignSection(ByRef DS() As DesignSection, ByVal nDES As Integer, ByRef CopyLoadCombsB As Boolean)
        Try
            Dim U As Integer = DS.GetUpperBound(0)
            ReDim Preserve DS(U + 1)
            ' The source is the caller's index nDES, not the last section.
            Dim Index As Integer = nDES
            Dim NewIndex As Integer = U + 1

            Dim sMsg As String = "New Section " & NewIndex

            Copy_DesignSection(DS(Index), DS(NewIndex), True, True, True, True, True, True, True, True, CopyLoadCombsB, True)
            ' For nDES=1 and four existing sections, the name becomes "New Section 4 copied from
            ' 1".
            DS(NewIndex).Name = "New Section " & NewIndex & " copied from " & nDES

            Try
                Dim W As Integer = DS(Index).ReqWall.GetUpperBound(0)

                ReDim DS(NewIndex).ReqWall(W)
                ReDim DS(NewIndex).ReqWall_IsDetermined(W)
            Catch ex As Exception

            End Try

        Catch ex As Exception
            MsgBox(ex.ToString, , "DEEP: ERROR ADDING DESIGN SECTION")
        End Try
    End Sub
End Module
