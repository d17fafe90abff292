' Handles the model-editor ribbon and menu clicks on the main form. These clicks toggle a second
' wall on a design section, open data-entry forms for soils, supports, walls, materials and
' borings, and add, blank or reorder design sections. All handlers work on the shared
' DesignSections array through the selected index nDesignSection, and wall-related ones first map
' that index to its parent with GetMyDSparent. After editing data, most handlers refresh TREE_ALL
' through Update_TreeALL or set UpdateGenTreeNow, then call Me.Invalidate. Most steps sit in empty
' Try/Catch blocks, so a failing step is swallowed and the later refresh steps still run.
Partial Public Class DeepMainElegant
    Inherits System.Windows.Forms.Form

#Region "Main Menu"

    ''' <summary>
    ''' Treats MNU_UseRightWall.Pressed as the state the user just chose: True adds a right wall to
    ''' the parent section, False asks for confirmation and then removes it. Both paths end in the
    ''' same visibility, bitmap, link, tree and view refresh.
    ''' </summary>
    Private Sub btnSecondWall_Click(sender As Object, e As EventArgs) Handles MNU_UseRightWall.Click
        Dim k As Integer
        Dim iResp As Integer
        Dim bHasItems As Boolean
        Dim sMess As String
        Dim nCurDS As Integer = nDesignSection
        ' Wall settings are kept on the parent section, so nCurDS is redirected, while the current
        ' stage index below is still read from the selected section nDesignSection.
        nCurDS = GetMyDSparent(DesignSections, nCurDS)
        If MNU_UseRightWall.Pressed Then
            MNU_UseRightWall.Text = "Del 2nd Wall"
            If LangNumber = 1 Then MNU_UseRightWall.Text = "Elim 2a par"
            DesignSections(nCurDS).UseRightWall = True
            Try
                ' After the right wall is added, ResetCalculated from stage 0 marks every stage's
                ' results as needing recalculation, because the model geometry changed.
                ADD_RIGHTWALL(DesignSections(nCurDS).MyWall, DesignSections(nCurDS).Stages, DesignSections(nCurDS).StagesR, DesignSections(nCurDS).ProjectInfo, DesignSections(nCurDS))
                '  adding right wall always also makes right wall stages active.
                ResetCalculated(DesignSections(nCurDS).Stages, 0, True)
            Catch ex As Exception

            End Try
            ' Resyncs the wall-usage checks with the MyWall array, which now holds a second entry.
            Try : UPDATE_CHK_UseWALL(DesignSections(nCurDS).MyWall) : Catch ex As Exception : End Try

            bHasItems = True
            Try
                k = DesignSections(nDesignSection).StageCur
                ' Seeds the center textboxes from the current stage k: the surface value is the Y
                ' of the first SurfaceR point, and the water value is Water(0).Zexc(k).
                RTXT_SurfaceEL_Center.Text = CStr(DesignSections(nCurDS).Stages(k).SurfaceR(0).Y)
                RTXT_Water_Center.Text = CStr(DesignSections(nCurDS).Water(0).Zexc(k))
            Catch ex As Exception

            End Try
        Else
            ' Removal only runs when a second wall exists (MyWall upper bound above 0); otherwise
            ' only the UI refresh below runs.
            If DesignSections(nCurDS).MyWall.GetUpperBound(0) > 0 Then
                If LangNumber = 1 Then
                    sMess = "Quest'azione eliminera' la paratia di destra e le relative opzioni negli step." & vbNewLine & "Vuoi procedere?"
                    ' LangNumber 1 selects the Italian prompt and a fixed title; other values use
                    ' English text with the form's Tag as the title.
                    iResp = MsgBox(sMess, MsgBoxStyle.YesNo, "ParatiePlus : Avviso")
                Else
                    sMess = "This action will delete the right wall and related stage options." & vbNewLine & "Do you want to proceed?"
                    iResp = MsgBox(sMess, MsgBoxStyle.YesNo, Tag & " : WARNING")
                End If

                ' Only a Yes answer removes the wall; any other answer falls to the Else branch,
                ' which re-presses the menu item.
                If iResp = vbYes Then
                    'do it
                    MNU_UseRightWall.Text = "Add 2nd Wall"
                    If LangNumber = 1 Then MNU_UseRightWall.Text = "Agg 2a par"
                    DesignSections(nCurDS).UseRightWall = False
                    MNU_UseRightWall.Pressed = False

                    'delete wall 1 items
                    ReDim Preserve DesignSections(nCurDS).MyWall(0)
                    ' Together with the MyWall truncation above, ReDim Preserve to upper bound 0
                    ' keeps only element 0 of MyWall, RT_Wal and Water. For example, a two-wall
                    ' section goes from indices 0..1 to just 0, and the left-wall data survives.
                    ReDim Preserve DesignSections(nCurDS).RT_Wal(0)
                    ReDim Preserve DesignSections(nCurDS).Water(0)
                    'delete 2nd wall items
                    RemoveSecondWallItems(DesignSections(nCurDS), nCurDS)

                    Try
                        ' Results are invalidated from stage 0 onward, because every stage
                        ' referenced the removed wall.
                        ResetCalculated(DesignSections(nCurDS).Stages, 0, True)
                    Catch ex As Exception

                    End Try

                    Try : UPDATE_CHK_UseWALL(DesignSections(nCurDS).MyWall)
                        'SET RIGHT DS MARGINS
                        DesignSections(nCurDS).ProjectInfo.Right = DesignSections(nCurDS).Stages(0).SurfaceR(DesignSections(nCurDS).Stages(0).SurfaceR.GetUpperBound(0)).X
                        DesignSections(nCurDS).MyInfo = DesignSections(nCurDS).ProjectInfo
                    Catch ex As Exception
                    End Try
                Else
                    ' Restores the pressed state so the menu item still matches the wall that was
                    ' kept.
                    MNU_UseRightWall.Pressed = True
                End If

            End If
        End If


        Try
            ' Second-wall inputs follow Pressed. The friction group panel widens to 305 when the
            ' extra friction dropdowns show and narrows to 200 when they are hidden.
            RTXT_SurfaceEL_Center.Visible = MNU_UseRightWall.Pressed : RTXT_Water_Center.Visible = MNU_UseRightWall.Pressed : RTXT_Wall2_D.Visible = MNU_UseRightWall.Pressed
            RTXT_SurfaceEL_Center.Enabled = MNU_UseRightWall.Pressed : RTXT_Water_Center.Enabled = MNU_UseRightWall.Pressed : RibbonDrop_Drive_FrictionMode2.Visible = MNU_UseRightWall.Pressed
            RibbonDrop_RES_FrictionMode2.Visible = MNU_UseRightWall.Pressed
            If MNU_UseRightWall.Pressed Then
                RibbonGroupPanel_WallFriction.Width = 305
            Else
                RibbonGroupPanel_WallFriction.Width = 200
            End If
        Catch ex As Exception

        End Try

        'if any sections exist, recreate them
        UpdateBitmapsNow(DesignSections, False, nCurDS)
        btnEditWall2.Enabled = MNU_UseRightWall.Pressed
        ExamineAllLinks(nCurDS, DesignSections)
        ' The GUI refresh uses the selected section and its current stage rather than the parent.
        Try : UpdateNewGUIdesignSection(DesignSections(nDesignSection), DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur))
        Catch ex As Exception
        End Try
        Try : Update_TreeALL(TREE_ALL, False, 0, True) : Catch ex As Exception : End Try
        refreshViews()
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Shows the soil data form modally for the selected section, disposes it, then refreshes the
    ''' tree with branch argument 2.
    ''' </summary>
    Private Sub btnSoilTypes_Click(sender As Object, e As EventArgs) Handles btnSoilTypes.Click
        Dim FRM_DataInput As New SoilData(nDesignSection, 1, False)
        FRM_DataInput.ShowDialog()
        Try
            FRM_DataInput.Dispose()
        Catch ex As Exception
        End Try
        Try
            Update_TreeALL(TREE_ALL, False, 2, True)
        Catch ex As Exception
        End Try
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Builds FRM_Struts with argument 0 and disposes it straight after; no ShowDialog is called
    ''' here. It then refreshes the tree with branch argument 4.
    ''' </summary>
    Private Sub RibbonButton2_Click(sender As Object, e As EventArgs) Handles btnStruts.Click
        Dim nTB As Integer = Struts.GetUpperBound(0)
        Dim FRM_DataInput As New FRM_Struts(0)
        FRM_DataInput.Dispose()
        Try
            Update_TreeALL(TREE_ALL, False, 4, True)
        Catch ex As Exception

        End Try
        Me.Invalidate()
    End Sub
    Private Sub btnSlabs_Click(sender As Object, e As EventArgs) Handles btnSlabs.Click
        Dim nTB As Integer = Slabs.GetUpperBound(0)

        ' Follows the same pattern as the struts button, with FRM_Slabs built for the selected
        ' section and the tree refreshed with argument 5.
        Dim FRM_DataInput As New FRM_Slabs(nDesignSection, 0, False)
        FRM_DataInput.Dispose()
        Try
            Update_TreeALL(TREE_ALL, False, 5, True)
        Catch ex As Exception

        End Try
        Me.Invalidate()

    End Sub
    Private Sub btnAnchors_Click(sender As Object, e As EventArgs) Handles btnAnchors.Click
        Dim nTB As Integer = Tiebacks.GetUpperBound(0)
        ' FRM_Tiebacks receives the Tiebacks upper bound and the selected section; the tree is
        ' then refreshed with argument 3.
        Dim FRM_DataInput As New FRM_Tiebacks(nTB, nDesignSection, 0)
        FRM_DataInput.Dispose()
        Try
            Update_TreeALL(TREE_ALL, False, 3, True)
        Catch ex As Exception

        End Try
        Me.Invalidate()

    End Sub


    ''' <summary>
    ''' After the wall form closes, each wall that is not flagged by UseRT_Wall is reloaded from the
    ''' WallSections library entry it points to, but only when bHasItems is True after the form
    ''' call. Every design section and every wall index j is visited.
    ''' </summary>
    Private Sub btnWalls_Click(sender As Object, e As EventArgs) Handles btnWalls.Click
        Dim i As Integer, k1 As Integer, j As Integer, n As Integer, nn As Integer
        Dim bHasItems As Boolean = Nothing, FRM_DataInput As FRM_Wall, sectInd As Wall
        Try

            FRM_DataInput = New FRM_Wall(False, 0, bHasItems)
            Try : FRM_DataInput.Dispose() : Catch ex As Exception : End Try

            Try
                For i = 0 To DesignSections.GetUpperBound(0)
                    For j = 0 To DesignSections(i).MyWall.GetUpperBound(0)
                        If Not DesignSections(i).UseRT_Wall(j) And bHasItems Then
                            n = DesignSections(i).Stages.GetUpperBound(0)
                            'NOW MANAGE SECTION SWITCHING
                            CopyWall(DesignSections(i).MyWall(j), sectInd, n, False, False, True, False, False, DesignSections(i), False, 0, False, False, False, j, False)
                            ' Clamps the stored library index to the current WallSections range.
                            ' For example, MyWallIndex 5 with WallSections upper bound 2 becomes
                            ' 2, so the copy below always reads an existing entry.
                            nn = System.Math.Min(DesignSections(i).MyWallIndex(j), WallSections.GetUpperBound(0))
                            DesignSections(i).MyWallIndex(j) = nn
                            ' Overwrites the section's wall j with the library section while
                            ' keeping the stage count n and wall index j.
                            CopyWall(WallSections(nn), DesignSections(i).MyWall(j), n, False, False, False, False, False, DesignSections(i), False, 0, False, False, False, j, False)

                            DesignSections(i).MyWallIndex(j) = nn

                            ' Items attached to the wall are re-examined against the new wall,
                            ' using the X from the saved pre-copy wall.
                            ExamineWallItems(DesignSections(i).MyWall(j), j, i, sectInd.X, False, bHasItems)

                            'do it:recheck string lengths and connections
                            Recheck_Stages(DesignSections(i).Stages, DesignSections(i).MyWall, DesignSections(i).ProjectInfo, DesignSections(i))
                        End If
                    Next
                Next
            Catch ex As Exception

            End Try

            ' Every wall is updated before the tree refresh, which uses branch argument 22.
            Try : Update_TreeALL(TREE_ALL, False, 22, True) : Catch ex As Exception : End Try
        Catch ex As Exception

        End Try
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' This handler serves two controls. All five material handlers build FRM_StructuralMaterials
    ''' and differ only in the second argument (1, 2, 0, 4 or 3), then refresh the tree with
    ''' argument 24 and True.
    ''' </summary>
    Private Sub btnMaterials_Click(sender As Object, e As EventArgs) Handles btnMaterialConcrete.Click, SPLT_Materials.ButtonClick
        Dim FRM_DataInput As New FRM_StructuralMaterials(0, 1, False)
        Try : FRM_DataInput.Dispose() : Catch ex As Exception : End Try
        Try : Update_TreeALL(TREE_ALL, True, 24, True) : Catch ex As Exception : End Try
        Me.Invalidate()
    End Sub
    Private Sub btnReinforcementSteel_Click(sender As Object, e As EventArgs) Handles btnReinforcementSteel.Click
        Dim FRM_DataInput As New FRM_StructuralMaterials(0, 2, False)
        Try : FRM_DataInput.Dispose() : Catch ex As Exception : End Try
        Try : Update_TreeALL(TREE_ALL, True, 24, True) : Catch ex As Exception : End Try
        Me.Invalidate()
    End Sub
    Private Sub btnSteel_Click(sender As Object, e As EventArgs) Handles btnSteel.Click
        Dim FRM_DataInput As New FRM_StructuralMaterials(0, 0, False)
        Try : FRM_DataInput.Dispose() : Catch ex As Exception : End Try
        Try : Update_TreeALL(TREE_ALL, True, 24, True) : Catch ex As Exception : End Try
        Me.Invalidate()
    End Sub
    Private Sub btnTimber_Click(sender As Object, e As EventArgs) Handles btnMaterialTimber.Click
        Dim FRM_DataInput As New FRM_StructuralMaterials(0, 4, False)
        Try : FRM_DataInput.Dispose() : Catch ex As Exception : End Try
        Try : Update_TreeALL(TREE_ALL, True, 24, True) : Catch ex As Exception : End Try
        Me.Invalidate()
    End Sub
    Private Sub btnUserMat_Click(sender As Object, e As EventArgs) Handles btnMaterialUser.Click
        Dim FRM_DataInput As New FRM_StructuralMaterials(0, 3, False)
        Try : FRM_DataInput.Dispose() : Catch ex As Exception : End Try
        Try : Update_TreeALL(TREE_ALL, True, 24, True) : Catch ex As Exception : End Try
        Me.Invalidate()
    End Sub
    Private Sub btnBorings_Click(sender As Object, e As EventArgs) Handles btnBorings.Click, RBTN_EditBoring2.Click
        Dim iIND As Integer

        ' Opens the boring layer editor for the selected section's BoringIndex, then rebuilds
        ' ListBoringDS from Borings.
        Dim FRM_DataInput As New LayerData(DesignSections(nDesignSection).BoringIndex, nDesignSection, True)
        Try : FRM_DataInput.Dispose() : Catch ex As Exception : End Try
        Try : Update_TreeALL(TREE_ALL, False, 1, True) : Catch ex As Exception : End Try
        Try
            ' The list selection is one less than BoringIndex; for example, BoringIndex 3 selects
            ' list item 2.
            iIND = DesignSections(nDesignSection).BoringIndex - 1
            Update_BoringListElegant(ListBoringDS, Borings)
            ListBoringDS.SelectedIndex = iIND
        Catch ex As Exception
        End Try
        Me.Invalidate()
    End Sub
    Private Sub btnWater_Click(sender As Object, e As EventArgs)
    End Sub
    Private Sub editEditWall1_Click(sender As Object, e As EventArgs) Handles editEditWall1.Click
        Dim bHasItems As Boolean, nCurDS As Integer
        ' Opens the quick wall editor for wall 0 of the selected section. When bHasItems is True
        ' afterward, the dependent data is rechecked in a fixed order: stages, stage points,
        ' support lengths, then the surface and soil layers, which are both derived from MyWall(0)
        ' and Borings.
        Dim FRM_DataInput As New FRM_QuickWall(nDesignSection, 0, bHasItems, False)
        Try : FRM_DataInput.Dispose() : Catch ex As Exception : End Try
        nCurDS = nDesignSection
        ' The checks below use the selected section, while ExamineAllLinks uses the parent.
        nCurDS = GetMyDSparent(DesignSections, nCurDS)
        If bHasItems Then
            '  Checks
            Recheck_Stages(DesignSections(nDesignSection).Stages, DesignSections(nDesignSection).MyWall, DesignSections(nDesignSection).ProjectInfo, DesignSections(nDesignSection))
            Recheck_StagePoints(DesignSections(nDesignSection).Stages, DesignSections(nDesignSection).MyWall)
            Try
                Recheck_SupportLengths(DesignSections(nDesignSection).Supports, DesignSections(nDesignSection).MyWall, DesignSections(nDesignSection).Stages, DesignSections(nDesignSection).ProjectInfo, DesignSections(nDesignSection))
            Catch ex As Exception : End Try
            Try
                DetermineSurface(DesignSections(nDesignSection).Surfaces(0), True, DesignSections(nDesignSection).MyWall(0), DesignSections(nDesignSection).GlobalXY, DesignSections(nDesignSection).MyInfo, Borings)
            Catch ex As Exception : End Try
            Try
                DetermineLayers(DesignSections(nDesignSection).Surfaces, True, DesignSections(nDesignSection).MyWall(0), DesignSections(nDesignSection).GlobalXY, DesignSections(nDesignSection).MyInfo, Borings)
                FRM_DataInput.Dispose()
            Catch ex As Exception : End Try
        End If
        Try : Update_TreeALL(TREE_ALL, False, 0, True) : Catch ex As Exception : End Try
        ExamineAllLinks(nCurDS, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Edits wall 1, and does so only when the parent section has UseRightWall set and a second
    ''' MyWall entry exists. Its follow-up checks run in the same order as the first-wall editor.
    ''' </summary>
    Private Sub btnEditWall2_Click(sender As Object, e As EventArgs) Handles btnEditWall2.Click
        Dim nCurDS As Integer, bHasItems As Boolean
        nCurDS = nDesignSection
        nCurDS = GetMyDSparent(DesignSections, nCurDS)
        Try
            If DesignSections(nCurDS).UseRightWall And DesignSections(nCurDS).MyWall.GetUpperBound(0) > 0 Then
                Dim FRM_DataInput As New FRM_QuickWall(nCurDS, 1, bHasItems, False)
                If bHasItems Then
                    '  Checks
                    Recheck_Stages(DesignSections(nCurDS).Stages, DesignSections(nCurDS).MyWall, DesignSections(nCurDS).ProjectInfo, DesignSections(nCurDS))
                    Recheck_StagePoints(DesignSections(nCurDS).Stages, DesignSections(nCurDS).MyWall)
                    Try
                        Recheck_SupportLengths(DesignSections(nCurDS).Supports, DesignSections(nCurDS).MyWall, DesignSections(nCurDS).Stages, DesignSections(nCurDS).ProjectInfo, DesignSections(nCurDS))
                    Catch ex As Exception : End Try
                    DetermineSurface(DesignSections(nCurDS).Surfaces(0), True, DesignSections(nCurDS).MyWall(0), DesignSections(nCurDS).GlobalXY, DesignSections(nCurDS).MyInfo, Borings)
                    DetermineLayers(DesignSections(nCurDS).Surfaces, True, DesignSections(nCurDS).MyWall(0), DesignSections(nCurDS).GlobalXY, DesignSections(nCurDS).MyInfo, Borings)
                End If
                Try : FRM_DataInput.Dispose() : Catch ex As Exception : End Try
            End If
        Catch ex As Exception

        End Try

        Try : Update_TreeALL(TREE_ALL, False, 0, True) : Catch ex As Exception : End Try
        Try : UpdateNewGUIdesignSection(DesignSections(nCurDS), DesignSections(nCurDS).Stages(DesignSections(nDesignSection).StageCur)) : Catch ex As Exception : End Try
        ExamineAllLinks(nCurDS, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub
    Private Sub btnDesignSectionAdd_Click(sender As Object, e As EventArgs) Handles btnDesignSectionAdd.Click
        ' Adds a section with argument -1 and opens a view for the last index, where the new
        ' section ends up.
        addNewDesignSection(-1)
        AddNewViewForDS(DesignSections.GetUpperBound(0))
    End Sub
    ''' <summary>
    ''' Creates a section from the current one and strips it to a blank state. Math.Max keeps the
    ''' source index at 0 or above when nDesignSection is -1.
    ''' </summary>
    Private Sub buttonAddBlankDS_Click(sender As Object, e As EventArgs) Handles buttonAddBlankDS.Click
        Dim nCurds As Integer
        nCurds = Math.Max(nDesignSection, 0)
        addNewDesignSection(nCurds)
        Try
            nCurds = DesignSections.GetUpperBound(0)
            Dim i As Integer, k1 As Integer = DesignSections(nCurds).Stages.GetUpperBound(0)
            ' Clearing every load, support and change array to Nothing leaves the copied geometry
            ' without any attached items.
            DesignSections(nCurds).Supports = Nothing
            DesignSections(nCurds).WallElements = Nothing
            DesignSections(nCurds).Surcharges = Nothing
            DesignSections(nCurds).SoilNails = Nothing
            DesignSections(nCurds).LineLoads = Nothing
            DesignSections(nCurds).MomentLoads = Nothing
            DesignSections(nCurds).PrescribedLoads = Nothing
            DesignSections(nCurds).Soil_Changes = Nothing
            DesignSections(nCurds).MAT_Changes = Nothing
            If k1 >= 1 Then
                ' Stages are deleted from the last down to 1 so the indices still to be deleted
                ' stay valid; for example, k1 = 3 deletes 3, 2, 1 and leaves stage 0 only.
                For i = k1 To 1 Step -1
                    DeleteStage(DesignSections(nCurds).Stages, i, DesignSections(nCurds))
                Next
            End If
            ' With only stage 0 left, the current stage and the stage count are reset to 0 to
            ' match.
            DesignSections(nCurds).StageCur = 0
            DesignSections(nCurds).Nstages = 0
            AddNewViewForDS(nCurds)
        Catch ex As Exception
        End Try
        ' Sets a flag for a later tree rebuild instead of calling Update_TreeALL directly.
        UpdateGenTreeNow = True
        Me.Invalidate()
    End Sub
    Private Sub btnDeleteSection_Click(sender As Object, e As EventArgs) Handles btnDeleteSection.Click
        deleteDesignSection()
    End Sub
    Private Sub btnDesignSectionView_Click(sender As Object, e As EventArgs) Handles btnDesignSectionView.Click
    End Sub
    ''' <summary>
    ''' Moves the selected section one place toward index 0 after a Yes answer; for example, section
    ''' 2 moves to position 1. When only one section exists, a warning is shown and nothing moves,
    ''' and section 0 is left in place.
    ''' </summary>
    Private Sub btnMoveUp_Click(sender As Object, e As EventArgs) Handles btnMoveUp.Click
        Dim nMax, iCur, iUp As Integer
        Dim sTitle, sMessage As String
        nMax = DesignSections.GetUpperBound(0)
        If nMax = 0 Then
            sTitle = "Warning: Operation not valid."
            sMessage = "You must have atleast one design section to complete this operation"
            MsgBox(sMessage, vbOKOnly, sTitle)
            Exit Sub
        End If
        iCur = nDesignSection
        If iCur > 0 Then
            iUp = iCur - 1
            sTitle = "Warning: Move design section up?"
            sMessage = "This action will move design section " + CStr(iCur) + ": " + DesignSections(iCur).Name + vbNewLine
            sMessage = sMessage + "to position " + CStr(iUp) + vbNewLine
            sMessage = sMessage + "Would you like to proceed?"
            Dim response = MsgBox(sMessage, MsgBoxStyle.YesNo, sTitle)
            If response = vbYes Then
                ' After MoveDesignSection reorders the array, the tabs are renamed and the tree is
                ' flagged so both reflect the new order.
                MoveDesignSection(DesignSections, iCur, iUp)
                RenameSectionTabs()
                UpdateGenTreeNow = True
                Me.Invalidate()
            End If
        End If
    End Sub


#End Region

End Class
