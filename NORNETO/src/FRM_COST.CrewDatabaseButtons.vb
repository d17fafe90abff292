' Lets the user pick crews for the current design section and copies them into the form's cost
' data. Each button opens FRM_Crews with a pair of codes. Only when that form reports OK does it
' pass the same codes, element 0 of the section's MyWall, TEAM and the shared Ctemp to
' Pass_SelectedCrews_ToBasicCost, then hand Ctemp to one Update routine. Ctemp is written before
' it is read, so the pass step must stay ahead of the update. Each button handler disposes the
' crew form at its end.
Imports System.Globalization.CultureInfo

Partial Public Class FRM_COST
    Inherits System.Windows.Forms.Form


    Private Sub BTN_Exc_Select_Click(sender As System.Object, e As System.EventArgs) Handles BTN_Exc_Select.Click
        Dim bOKPressed As Boolean
        ' bOKPressed starts False, and the code reads it right after construction with no other
        ' call in between, so only the FRM_Crews constructor can set it through this argument.
        Dim frm As New FRM_Crews(1, 0, bOKPressed, nSectionCur)
        Try
            If bOKPressed = True Then

                'WALL EXCAVATION
                Pass_SelectedCrews_ToBasicCost(1, 0, DesignSections(nSectionCur).MyWall(0), MOD_ProjectManagement.TEAM, Ctemp)
                'WALL TIEBACK INSTALLATION  REMOVAL
                Pass_SelectedCrews_ToBasicCost(1, 1, DesignSections(nSectionCur).MyWall(0), TEAM, Ctemp)

                ' This is the third of four passes with first code 1; all four write into the same
                ' Ctemp before the single update below, so that update sees the result of every
                ' pass.
                Pass_SelectedCrews_ToBasicCost(1, 2, DesignSections(nSectionCur).MyWall(0), TEAM, Ctemp)

                'STRUTS/BRACES AND WALES
                'WALE COST DATA
                Pass_SelectedCrews_ToBasicCost(1, 3, DesignSections(nSectionCur).MyWall(0), TEAM, Ctemp)

                Try
                    ' This is reached only after all four passes. A failure here is shown with its
                    ' full text, while an exception elsewhere in the outer Try is dropped without
                    ' a message.
                    Update_Excavation_Cost(Ctemp)

                Catch excpc As Exception
                    MsgBox(excpc.ToString)
                End Try
            End If

        Catch exc As Exception
        End Try
        Try
            ' This runs whatever happened above, since the outer Try catches every exception; its
            ' own Try keeps a disposal error from reaching the caller.
            frm.Dispose()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub BTN_Wall_FromDatabase_Click(sender As System.Object, e As System.EventArgs) Handles BTN_Wall_FromDatabase.Click
        Dim bOKPressed As Boolean
        ' The pair (0, 0) is repeated in the pass call below, so the two must change together or
        ' the copied data will not match the selection.
        Dim frm As New FRM_Crews(0, 0, bOKPressed, nSectionCur)
        Try
            If bOKPressed = True Then
                Pass_SelectedCrews_ToBasicCost(0, 0, DesignSections(nSectionCur).MyWall(0), TEAM, Ctemp)
                Try
                    Update_Wall_COST_Data(Ctemp)
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
            End If
        Catch exc As Exception
        End Try
        Try
            frm.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_TB_DATABASE_Click(sender As System.Object, e As System.EventArgs) Handles BTN_TB_DATABASE.Click
        Dim bOKPressed As Boolean
        Dim frm As New FRM_Crews(2, 0, bOKPressed, nSectionCur)
        Try
            If bOKPressed = True Then

                ' This is a single pass for codes (2, 0), unlike the excavation button's four
                ' passes into Ctemp.
                Pass_SelectedCrews_ToBasicCost(2, 0, DesignSections(nSectionCur).MyWall(0), TEAM, Ctemp)
                Try
                    Update_TIEBACK_COST_Data(Ctemp)
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
            End If
        Catch exc As Exception
        End Try
        Try
            frm.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_STRUTS_CREWS_Click(sender As System.Object, e As System.EventArgs) Handles BTN_STRUTS_CREWS.Click

        Dim bOKPressed As Boolean
        ' The wales button uses the same codes (2, 2) and follows the same pass and strut update.
        Dim frm As New FRM_Crews(2, 2, bOKPressed, nSectionCur)
        Try
            If bOKPressed = True Then


                Pass_SelectedCrews_ToBasicCost(2, 2, DesignSections(nSectionCur).MyWall(0), TEAM, Ctemp)

                Try
                    Update_STRUT_COST_Data(Ctemp)
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
            End If
        Catch exc As Exception
        End Try
        Try
            frm.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_SLABS_CREWS_Click(sender As System.Object, e As System.EventArgs) Handles BTN_SLABS_CREWS.Click
        Dim bOKPressed As Boolean
        ' Codes (2, 3) are used here and in the pass below, and Ctemp then feeds
        ' Update_Slab_Cost_data.
        Dim frm As New FRM_Crews(2, 3, bOKPressed, nSectionCur)
        Try
            If bOKPressed = True Then


                Pass_SelectedCrews_ToBasicCost(2, 3, DesignSections(nSectionCur).MyWall(0), TEAM, Ctemp)


                Try
                    Update_Slab_Cost_data(Ctemp)
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
            End If
        Catch exc As Exception
        End Try
        Try
            frm.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_Wales_CREWS_Click(sender As System.Object, e As System.EventArgs) Handles BTN_Wales_CREWS.Click
        Dim bOKPressed As Boolean
        ' The codes and update match the struts button, so for the same selection both buttons
        ' leave Ctemp and the strut cost data in the same state.
        Dim frm As New FRM_Crews(2, 2, bOKPressed, nSectionCur)
        Try
            If bOKPressed = True Then


                Pass_SelectedCrews_ToBasicCost(2, 2, DesignSections(nSectionCur).MyWall(0), TEAM, Ctemp)


                Try
                    Update_STRUT_COST_Data(Ctemp)
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
            End If
        Catch exc As Exception
        End Try
        Try
            frm.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' This hands the form itself, as its only argument, to the localization module's routine of
    ''' the same name.
    ''' </summary>
    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub

End Class
