Partial Public Class DeepMainElegant

#Region "Boring, licence, soil nail analysis and table"

    ''' <summary>
    ''' Where the boring log is drawn: pressed, beside the model (ShowBoringOnSide, read by the
    ''' drawing code, e.g. ModMain.UpdateExcavationStages.vb, which draws it as a table in custom line mode); released,
    ''' at the boring's own position.
    ''' </summary>
    Private Sub TOG_BoringSide_PressedChanged(sender As Object, e As EventArgs) Handles TOG_BoringSide.PressedChanged
        ShowBoringOnSide = TOG_BoringSide.Pressed
        refreshViews()
    End Sub

    ''' <summary>
    ''' Program > Activate: the activation dialog of the licence gate (as the start-up uses it).
    ''' It shows the licence status and checks it again; nothing here changes the licence state.
    ''' </summary>
    Private Sub RBTN_Activate_Click(sender As Object, e As EventArgs) Handles RBTN_Activate.Click
        Try
            Dim frm As New FRM_ActivatePC_Guard
            frm.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Soil nails of the section shown: external (False) or internal (True) analysis, written to
    ''' every nail by ApplyExternalInternalAnalyis (SoilNail.ExamineInternal).
    ''' </summary>
    Private Sub SetSoilNailsInternalAnalysis(ByVal UseInternalB As Boolean)
        Dim ds As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            If DesignSections(ds).SoilNails Is Nothing Then Exit Sub
            ' ApplyExternalInternalAnalyis is a member of the nail class; the first nail runs it for all.
            DesignSections(ds).SoilNails(0).ApplyExternalInternalAnalyis(DesignSections(ds).SoilNails, UseInternalB)
            ResetCalculatedDesignSection(DesignSections(ds), True)
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub BTN_SoilNails_External_Click(sender As Object, e As EventArgs) Handles BTN_SoilNails_External.Click
        SetSoilNailsInternalAnalysis(False)
    End Sub

    Private Sub BTN_SoilNails_Internal_Click(sender As Object, e As EventArgs) Handles BTN_SoilNails_Internal.Click
        SetSoilNailsInternalAnalysis(True)
    End Sub

    ' Table printed by SoilNailTable_PrintPage: S(column, row), two header rows.
    Private SoilNailTableS(,) As String
    Private SoilNailTableTitle As String = ""

    ''' <summary>
    ''' Nails table: print preview of the soil nail results of the current stage
    ''' (GenerateResultTableOneStageAllNails with the short labels, as the report uses it), like the
    ''' trench table (BTN_Trench_TableResults).
    ''' </summary>
    Private Sub BTN_TableSoilNails_ButtonClick(sender As Object, e As EventArgs) Handles BTN_TableSoilNails.ButtonClick
        Try
            Dim ds As Integer = GetMyDSparent(DesignSections, nDesignSection)
            Dim [iS] As Integer = DesignSections(nDesignSection).StageCur
            If DesignSections(ds).SoilNails Is Nothing Then
                MsgBox("This design section has no soil nails.", MsgBoxStyle.OkOnly, "Trench: Warning")
                Exit Sub
            End If
            If Not DesignSections(ds).Stages([iS]).SlopeStabIsCalculated Then
                MsgBox("Slope stability of stage " & [iS] & " is not calculated.", MsgBoxStyle.OkOnly, "Trench: Warning")
                Exit Sub
            End If
            Dim x As New MOD_SlopeStabl.SoilNail(0, 0, 0.0, 0.0, 1.0, 1.0, 0)
            SoilNailTableS = Nothing
            x.GenerateResultTableOneStageAllNails(SoilNailTableS, DesignSections(ds).ProjectInfo, DesignSections(ds), [iS], True)
            SoilNailTableTitle = "Soil nails: " & DesignSections(ds).Name & ", stage " & [iS] & ": " & DesignSections(ds).Stages([iS]).Name
            Dim doc As New System.Drawing.Printing.PrintDocument
            doc.DefaultPageSettings.Landscape = True
            AddHandler doc.PrintPage, AddressOf SoilNailTable_PrintPage
            Dim dlg As New PrintPreviewDialog
            dlg.Document = doc
            dlg.ShowDialog(Me)
            dlg.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SoilNailTable_PrintPage(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Try
            Dim fT As New Font("Arial", 9, FontStyle.Bold)
            Dim fC As New Font("Arial", 7)
            DrawTableGR(ev.Graphics, True, 2, -1, 1, ev.MarginBounds.Left, ev.MarginBounds.Top, SoilNailTableS, True, SoilNailTableTitle,
                        7, ev.MarginBounds.Width, fT, fC)
        Catch ex As Exception
        End Try
        ev.HasMorePages = False
    End Sub

#End Region

End Class
