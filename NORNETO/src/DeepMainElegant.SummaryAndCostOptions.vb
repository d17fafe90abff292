Partial Public Class DeepMainElegant

#Region "Summary page, stage methods, cost options"

    ''' <summary>
    ''' Summary tables of the results, opened on the section shown (RBTN_ShowSummary) or on the
    ''' table of all sections (RBTN_ShowSummaryALL). The form shows itself and is disposed when it
    ''' closes.
    ''' </summary>
    Private Sub RBTN_ShowSummary_Click(sender As Object, e As EventArgs) Handles RBTN_ShowSummary.Click, RBTN_ShowSummaryALL.Click
        Try
            Dim f As New FRM_SummaryPage(nDesignSection, sender Is RBTN_ShowSummaryALL)
        Catch ex As Exception
        End Try
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Calculation methods of the current stage; nWINDEX 1 edits the right wall.
    ''' </summary>
    Private Sub RBTN_StageMethods_Click(sender As Object, e As EventArgs) Handles RBTN_StageMethods.Click
        Dim ds, [iS] As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            [iS] = DesignSections(nDesignSection).StageCur
            Dim f As New FRM_Calculations([iS], nWINDEX = 1, False, ds)
        Catch ex As Exception
        End Try
        Try
            UpdateNewGUIdesignSection(DesignSections(nDesignSection), DesignSections(nDesignSection).Stages([iS]))
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Cost estimation options of the project (DEEP_COST(0)); the crew buttons of the form work on
    ''' the section shown.
    ''' </summary>
    Private Sub RBTN_CostOptions_Click(sender As Object, e As EventArgs) Handles RBTN_CostOptions.Click
        Try
            Dim f As New FRM_COST(nDesignSection)
        Catch ex As Exception
        End Try
        refreshViews()
    End Sub

#End Region

End Class
