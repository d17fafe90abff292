' Hit-tests the mouse position against the slices of a stage's slope stability surface and, on a
' left double-click, shows a modal result diagram for the slice found. Detection runs only when
' the stage has both its general and its slope stability results calculated and the ModMain
' display flags allow slice results. The mouse position, button and double-click state come from
' shared fields of the control, and the double-click flag is cleared once it has been handled. A
' separate routine hides a fixed group of menu items.
Imports Quarovan.DeepEnd
Imports Elegant.Ui
Imports ZedGraph
Imports Quarovan.Friends.CBIOS4NET
Imports DevExpress.XtraPrinting
Imports System.Drawing.Printing
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraReports.Parameters

Partial Public Class FormMainNew
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns the hit slice index, or -1 when the checks fail, no slice is hit, the user picks the
    ''' wall, or any exception occurs, since the Catch swallows it.
    ''' </summary>
    Private Function DetectSlopeSliceTemp(ByRef DS As DesignSection, ByVal nDES As Integer, ByRef iST As Integer, ByRef SelectedItemChanged As Boolean) As Integer
        Dim DetectSlope As Integer = -1
        Try
            Dim strTemp As String
            If DS.Stages(iST).SlopeStabIsCalculated And DS.Stages(iST).IsCalculated Then
                If ModMain.DrawMyResults(18) Or ModMain.DrawMyResults(18) = True Then
                    If ModMain.Show_SliceResults = True Then
                        DetectSlope = -1
                        DetectSlope = MOD_NewDrawingFunctions.DetectSlopeSurfacePixel(DS.Stages(iST).SlopeSur, MouseCur.X, MouseCur.Y, SelectedItemChanged)
                        If DetectSlope >= 0 Then
                            Dim WallstateText As String
                            strTemp = "Slice: " & CStr(DetectSlope)
                            If strTemp = "" Then
                                strTemp = " "
                            End If
                            ' Only a left double-click opens the dialog; hovering or a single
                            ' click just returns the index.
                            If UserDoubleClick = True And ButtonIsLeft = True Then
                                If (DS.Stages(iST).SlopeSur.Slices(DetectSlope).WallIndex >= 0) And (DS.Stages(iST).SlopeSur.Slices(DetectSlope).WallIntersected = True) Then
                                    WallstateText = "Slice coincides with wall. Would you like to edit the wall?"
                                    ' Answering Yes returns -1 before any dialog, so no slice is
                                    ' reported; No falls through to the slice diagram.
                                    If MsgBox(WallstateText, MsgBoxStyle.YesNo, "Option: View slice or wall?") = MsgBoxResult.Yes Then
                                        DetectSlope = -1
                                        Return DetectSlope
                                    End If
                                Else
                                    strTemp = "Slice: " & CStr(DetectSlope)
                                    If strTemp = "" Then
                                        strTemp = " "
                                    End If
                                End If
                                Using FormResults As New FRM_ResultDiagram_new(30, nDES, iST, 0, DetectSlope)
                                    FormResults.ShowDialog()
                                End Using
                                ' Clearing UserDoubleClick stops the same double-click from
                                ' reopening the dialog on the next call.
                                ModMain.UpdateGenTreeNow = True
                                UserDoubleClick = False
                            End If
                            Return DetectSlope
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        Return DetectSlope
    End Function

    ''' <summary>
    ''' Hides twelve menu items; nothing here makes them visible again.
    ''' </summary>
    Private Sub DeactivateTrenchMenuItems()
        MNU_SetLeftEL.Visible = False
        MNU_SetRightEL.Visible = False
        MNU_LeftBench.Visible = False
        MNU_LeftSlope.Visible = False
        MNU_RightSlope.Visible = False
        MNU_RightBench.Visible = False
        MenuItem5.Visible = False
        MenuItem6.Visible = False
        MenuItem7.Visible = False
        MenuItem8.Visible = False
        MenuItem11.Visible = False
        MenuItem17.Visible = False
    End Sub
End Class
