Partial Public Class FRM_SummaryPage
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Summary tables of the analysis results: ShowAllDS opens on the table of all design sections,
    ''' otherwise on the extended summary of section nDES. The tables are filled from
    ''' GlobalResultSummary and the sections, the dialog is shown modally (Button1 hides it) and
    ''' the form is disposed before the constructor returns.
    ''' </summary>
    Public Sub New(ByVal nDES As Integer, ByVal ShowAllDS As Boolean)
        Dim i As Integer

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MOD_Localization.InitFormLocale(Me)

        nSectionCur = nDES
        nWall = 0

        ' Each page toggle carries in its Tag the index of its page here, in the order the
        ' designer adds the pages to TabControl1.
        ReDim tabPages(TabControl1.TabPages.Count - 1)
        For i = 0 To TabControl1.TabPages.Count - 1
            tabPages(i) = TabControl1.TabPages(i)
        Next

        Dim LayoutOption As Boolean = CHK_ReportWallElements.Checked
        Dim R As MOD_GlobalResults.GlobalResults = MOD_GlobalResults.GlobalResultSummary

        ' All design sections. Each grid has its own Try, so one failed table leaves the others.
        Try
            R.PassResultsToGridALL(R, DGV_ALL)
        Catch ex As Exception
        End Try
        Try
            R.PassSupportResultsToGrid(R, DGV_Supports)
        Catch ex As Exception
        End Try
        Try
            R.PassResultsToGridWallDetail(R, DGV_Wall)
        Catch ex As Exception
        End Try
        Try
            R.PassResultsToGridWallvsStage(R, DGV_WallVsStage, 0)
        Catch ex As Exception
        End Try
        Try
            R.PassResultsToGridSupportsVsStage(R, DGV_SupportsVsStage)
        Catch ex As Exception
        End Try
        Try
            R.PassResultsToGridWallShearvsStage(R, DGV_Shear, 0)
        Catch ex As Exception
        End Try
        Try
            R.PassResultsToGridAllDesignSections(R, DGV_DSview, True)
        Catch ex As Exception
        End Try
        Try
            R.PassResultsToGridAllDesignSectionsExtendedView(R, DGV_ExtendedSummary, True, LayoutOption)
        Catch ex As Exception
        End Try

        ' The design section picker, as "index: name" so the item position is the section index.
        listDesignSections.Items.Clear()
        For i = 0 To DesignSections.GetUpperBound(0)
            listDesignSections.Items.Add(CStr(i) & ": " & DesignSections(i).Name)
        Next
        Try
            listDesignSections.SelectedIndex = nSectionCur
        Catch ex As Exception
        End Try

        ' The first fill of the one-section grids builds their columns and puts the units in the
        ' headers; listDS_ItemChanged refills them without that on every later choice.
        Try
            R.PassResultsToGridAllDesignSectionsExtendedViewOneDS(R, DGV_ExtendedOneDS, DesignSections(nSectionCur), True, LayoutOption, nWall)
        Catch ex As Exception
        End Try
        Try
            R.PassResultsToGridKaKpOneDSOneWall(DGV_KpDown, DGV_KaUP, DesignSections(nSectionCur), True, nWall, Borings(DesignSections(nSectionCur).BoringIndex))
        Catch ex As Exception
        End Try
        Try
            R.PassResultsToGridOneWallLagging(DGV_Lag, DesignSections(nSectionCur).MyWall(nWall), GeneralInfo, True, LayoutOption, DesignSections(nSectionCur), nWall)
        Catch ex As Exception
        End Try
        Try
            R.PassResultsToGridOneWallCracking(DGV_Cracking, DesignSections(nSectionCur).MyWall(nWall), DesignSections(nSectionCur), True, nWall, LayoutOption)
        Catch ex As Exception
        End Try
        Try
            R.PassResultsToGridSlopeVsStageDS(DGR_SlopeOne, DesignSections(nSectionCur), True)
        Catch ex As Exception
        End Try
        Try
            R.PassWaleBeamResultsOneDS(DesignSections(nSectionCur), DGV_WalesOneDS, True)
        Catch ex As Exception
        End Try
        Try
            R.PassSoilNailresultsOneDScriticalStage(DesignSections(nSectionCur), DGR_SoilNailsOneDS, True)
        Catch ex As Exception
        End Try

        listDS_ItemChanged(listDesignSections, EventArgs.Empty)

        ' Pressing a page toggle puts its page alone into TabControl1.
        If ShowAllDS Then
            TOG_SUMMARY.Pressed = True
        Else
            TOG_ExtendedOneDS.Pressed = True
        End If

        ShowDialog()

        Dispose()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
