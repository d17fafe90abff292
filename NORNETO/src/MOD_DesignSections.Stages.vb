Partial Module MOD_DesignSections

    Partial Structure DesignSection
        ''' <summary>
        ''' Values of CalculationState, in the order of the state texts of the summary table
        ''' (MOD_DesignSections.LinkChecksSummaryTables.vb: 0 not analyzed, 1 successful, 2 successful but unsafe,
        ''' 3 not converged / collapse); 4 successful with non-critical warnings.
        ''' </summary>
        Public Enum CalculationStateEnum
            NotAnalyzed = 0
            CalculationSuccessful = 1
            CalculationSuccessfulButTheSectionIsUnsafe = 2
            ConvergenceNotReachedOrModelIsUnstable = 3
            CalculationSuccessfulWithSomeWarnings = 4
        End Enum
    End Structure

    ' Clears the calculated flags of one stage list.
    Private Sub ResetCalculatedStages(ByRef ST() As Stage)
        Dim i As Integer
        If ST Is Nothing Then Exit Sub
        For i = 0 To ST.GetUpperBound(0)
            ST(i).IsCalculated = False
            ST(i).SpringIsCalculated = False
            ST(i).FlowNetIsCalculated = False
            ST(i).FShydIsCalculated = False
            ST(i).SlopeStabIsCalculated = False
            ST(i).CostIsCalculated = False
            ST(i).FS_BasalIsCalculated = False
            ST(i).Clough_IsCalculated = False
            ST(i).SETTL_Calculated = False
            ST(i).EQ_IsCalculated = False
            ST(i).AxialGeoIsCalculated = False
        Next
    End Sub

    ''' <summary>
    ''' Marks the design section as not calculated after an edit. With ResetOnlySlopeB only the
    ''' slope-stability results are dropped (ResetCalculatedDesignSectionSlope); otherwise the
    ''' section's state and every calculated flag of its stages (and right-wall stages).
    ''' </summary>
    Public Sub ResetCalculatedDesignSection(ByRef DS As DesignSection, ByVal ResetOnlySlopeB As Boolean)
        If ResetOnlySlopeB Then
            ResetCalculatedDesignSectionSlope(DS)
            Exit Sub
        End If
        DS.IsCalculated = False
        DS.CalculationState = DesignSection.CalculationStateEnum.NotAnalyzed
        Try
            ResetCalculatedStages(DS.Stages)
            If DS.UseRightWall Then ResetCalculatedStages(DS.StagesR)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Same for every design section of DS.</summary>
    Public Sub ResetCalculatedDesignSection(ByRef DS() As DesignSection)
        Dim i As Integer
        If DS Is Nothing Then Exit Sub
        For i = 0 To DS.GetUpperBound(0)
            ResetCalculatedDesignSection(DS(i), False)
        Next
    End Sub

End Module
