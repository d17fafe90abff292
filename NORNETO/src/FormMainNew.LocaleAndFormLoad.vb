Partial Public Class FormMainNew

    ''' <summary>
    ''' Translates the control and its menus. Friend: the main window calls it on every tab page
    ''' when the language changes.
    ''' </summary>
    Friend Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
        PassLanguageToMenus()
    End Sub

    ''' <summary>
    ''' Translates the context menus, which are not children of the control: the classic menus
    ''' (item menus opened on the drawing) and the menu strips.
    ''' </summary>
    Private Sub PassLanguageToMenus()
        For Each CM As System.Windows.Forms.ContextMenu In New System.Windows.Forms.ContextMenu() {ExcavationMenu, SupportMenu, WallMenu, BoringsMenu, SurchargeMenu, LineLoadMenu, CNTM_Right, FootingMenu, GeneralActMenu}
            If CM Is Nothing Then Continue For
            For Each mi As System.Windows.Forms.MenuItem In CM.MenuItems
                MOD_Localization.InitMenuItem(mi, Name)
            Next
        Next
        For Each CMS As ContextMenuStrip In New ContextMenuStrip() {CNTM_Stages, BuildingMenu, CNTM_LayerLines}
            If CMS Is Nothing Then Continue For
            For Each it As ToolStripItem In CMS.Items
                MOD_Localization.InitToolMenuItem(it, Name)
            Next
        Next
    End Sub

    ''' <summary>
    ''' The constructor builds the stage tabs; on load the command line and snap bar are placed
    ''' as on a resize, and the drawing is made once.
    ''' </summary>
    Private Sub FormMainNew_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        TLB_Snap.Top = Me.Height - 52
        MTXT_Command.Top = Me.StatusStrip1.Top + 3
        MTXT_Command.Width = Me.Width - 25
        Try
            DrawRoutines123()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Items of CNTM_LayerLines (Tag 1 send to back = first line, 2 bring to front = last line,
    ''' 3 delete) for the layer line, custom slope surface or pore-pressure line the menu was
    ''' opened on (CurrentItemType / CurrentItemIndex).
    ''' </summary>
    Private Sub Layer_Command_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Layer_SendBack.Click, Layer_BringFront.Click, Layer_Delete.Click
        Dim nCommand As Integer
        Try
            nCommand = CInt(sender.Tag)
        Catch ex As Exception
            Exit Sub
        End Try
        Dim iStage As Integer = DesignSections(nSectionCur).StageCur
        Dim Lines() As ModBorings.SurfaceLine = Nothing
        Select Case CurrentItemType
            Case UniqueObjectType.SurfaceLayerLine : Lines = DesignSections(nSectionCur).LayerLines
            Case UniqueObjectType.CustomSurface : Lines = DesignSections(nSectionCur).Stages(iStage).CustomSlopeSurface
            Case UniqueObjectType.PPline : Lines = DesignSections(nSectionCur).PorePressureLines
            Case Else : Exit Sub
        End Select
        If Lines Is Nothing Then Exit Sub
        Dim n As Integer = Lines.GetUpperBound(0)
        Dim k As Integer = CurrentItemIndex
        If k < 0 Or k > n Then Exit Sub

        Dim L As ModBorings.SurfaceLine = Lines(k)
        Dim i As Integer
        Select Case nCommand
            Case 1
                For i = k To 1 Step -1
                    Lines(i) = Lines(i - 1)
                Next
                Lines(0) = L
            Case 2
                For i = k To n - 1
                    Lines(i) = Lines(i + 1)
                Next
                Lines(n) = L
            Case 3
                Array_RemoveItem(Lines, k)
            Case Else
                Exit Sub
        End Select
        Select Case CurrentItemType
            Case UniqueObjectType.SurfaceLayerLine : DesignSections(nSectionCur).LayerLines = Lines
            Case UniqueObjectType.CustomSurface : DesignSections(nSectionCur).Stages(iStage).CustomSlopeSurface = Lines
            Case UniqueObjectType.PPline : DesignSections(nSectionCur).PorePressureLines = Lines
        End Select

        ExamineAllLinks(GetMyDSparent(DesignSections, nSectionCur), DesignSections)
        CurrentItemType = -1
        CurrentItemIndex = -1
        DrawRoutines123()
        Me.ParentForm.Invalidate()
    End Sub

End Class
