' Turns the node selected in TREE_ALL into a path of sibling indexes, one per tree level, and can
' then use that path to open an editor for the selected item and refresh the tree, the views and
' the form. Ns holds the result that both parts share. The first part fills Ns from the node's
' Parent chain. The second part reads Ns(0) as the root branch and the deeper slots as section,
' category and item positions. Most steps sit in their own Try with an empty Catch, so a missing
' node, a short path or a failing form ends that step quietly and control moves on.
Imports System
Imports System.Math
Imports DEEPEXCLOUD.ACCOUNT_OPTIONS
Imports DEEPEXCLOUD.PROJECT_OPTIONS
Imports Elegant.Ui
Imports NORNETO.ModMain
Imports NORNETO.MOD_SlurryTrench

Partial Public Class DeepMainElegant
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills Ns by reference with the selected node's index path, and FollowActionB decides whether
    ''' that path is also acted on. If the tree has no selected node, reading its Level throws
    ''' before the ReDim and the exception is caught, so Ns keeps whatever the caller passed in.
    ''' </summary>
    Private Sub SelectedTreeAllPath(ByRef Ns() As Integer, ByRef FollowActionB As Boolean)

        Dim N, Level, Nprev As Integer
        Dim PathText As String
        ' Starts as False and is not set anywhere in this method; it is only passed to the wall
        ' and strut form constructors.
        Dim Object1Selected As Boolean = False
        Dim SkipNodes As Integer
        '-
        Try
            ' TreeNode.Level is 0 for a root node and grows by one per ancestor, so it is also the
            ' last index of Ns after the ReDim.
            Level = TREE_ALL.SelectedNode.Level
            If Level >= 0 Then
                '-
                ReDim Ns(0 To Level)
                Ns(Level) = Level
                ' After the ReDim every slot is 0. The selected node's own position among its
                ' siblings goes into the last slot, and the Select Case below fills the earlier
                ' slots from its ancestors.
                Ns(Level) = TREE_ALL.SelectedNode.Index
                '-
                PathText = "LEV:  INDEX" & vbCrLf
                ' Each case climbs one Parent per level, so Ns(k) becomes the sibling index of the
                ' ancestor at level k. For example, a level 3 node that is item 5 under category 1
                ' of section 2 under root 0 gives Ns = {0, 2, 1, 5}, which the dispatch below
                ' reads as Design Section, section 2, Walls, item 5. Levels above 4 have no case,
                ' so only their last slot is set and the others stay 0.
                Select Case Level
                    Case 0 'SECTION
                    Case 1 'Object
                        Nprev = TREE_ALL.SelectedNode.Parent.Index
                        Ns(0) = Nprev
                    Case 2 ' LoadingStages
                        Nprev = TREE_ALL.SelectedNode.Parent.Index
                        Ns(1) = Nprev
                        Nprev = TREE_ALL.SelectedNode.Parent.Parent.Index
                        Ns(0) = Nprev
                    Case 3
                        Nprev = TREE_ALL.SelectedNode.Parent.Index
                        Ns(2) = Nprev
                        Nprev = TREE_ALL.SelectedNode.Parent.Parent.Index
                        Ns(1) = Nprev
                        Nprev = TREE_ALL.SelectedNode.Parent.Parent.Parent.Index
                        Ns(0) = Nprev
                    Case 4
                        Nprev = TREE_ALL.SelectedNode.Parent.Index
                        Ns(3) = Nprev
                        Nprev = TREE_ALL.SelectedNode.Parent.Parent.Index
                        Ns(2) = Nprev
                        Nprev = TREE_ALL.SelectedNode.Parent.Parent.Parent.Index
                        Ns(1) = Nprev
                        Nprev = TREE_ALL.SelectedNode.Parent.Parent.Parent.Parent.Index
                        Ns(0) = Nprev
                End Select
                '-
                For N = 0 To Level 'N-Prevs
                    ' Adds one "level  index" line per slot after the header. For the example
                    ' above the lines are "0  0", "1  2", "2  1" and "3  5".
                    PathText = PathText & N & "  " & Ns(N) & vbCrLf
                Next
            End If
        Catch ex As Exception
        End Try
        Dim ColN As Integer
        ' ColN stays 0 in every edition, so the footing, building, 3D load and 3D section
        ' branches are root indexes 6 to 9, as in the tree shown. Root indexes 3 to 5 have no
        ' branch.
        ' With FollowActionB False, only Ns is filled and nothing is opened or refreshed. The flag
        ' itself is never changed here, although it is ByRef.
        If FollowActionB = True Then
            ' One Try wraps the whole dispatch. Reading a slot past the end of Ns raises an
            ' IndexOutOfRangeException, for instance Ns(2) for a level 1 node under Design
            ' Section. That exception skips the rest of the dispatch, but refreshViews is still
            ' called.
            Try
                ' Ns(0) is the index of the root node, so the top-level order of TREE_ALL decides
                ' which branch runs.
                Select Case Ns(0)
                    Case 0 'Design Section
                        ' Ns(1) is used directly as the index into ModMain.DesignSections. Ns(2)
                        ' picks the category folder inside that section, and Ns(3) is the item
                        ' within it.
                        If Ns(1) >= 0 Then
                            Select Case Ns(2)
                                Case 0 'Loading stages
                                    ' The stage editor receives the item position Ns(3), the
                                    ' section object, the section index and the tree itself.
                                    If Ns.GetUpperBound(0) > 2 Then 'CLICK ON THE STAGE 
                                        Call SelectedTreeStageEdit(Ns(3), ModMain.DesignSections(Ns(1)), Ns(1), TREE_ALL)
                                    End If
                                Case 1 'Walls
                                    PathText = PathText
                                    ' A level 3 wall node builds the wall form with Ns(3) and
                                    ' False as its last argument. A node at level 4 or deeper
                                    ' passes Ns(4) and True instead.
                                    If Ns.GetUpperBound(0) = 3 Then
                                        ' Construction is the only use of the form here. It is
                                        ' disposed at once, and any failure in Dispose is ignored.
                                        ' Apart from the soil editor, no branch in this method
                                        ' calls ShowDialog.
                                        Dim Wforma As New FRM_QuickWall(Ns(1), Ns(3), Object1Selected, False)
                                        Try
                                            Wforma.Dispose()
                                        Catch ex As Exception
                                        End Try
                                    ElseIf Ns.GetUpperBound(0) > 3 Then
                                        Dim Wforma As New FRM_QuickWall(Ns(1), Ns(4), Object1Selected, True)
                                        Try
                                            Wforma.Dispose()
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Case 2 'Struts
                                    PathText = PathText
                                    If Ns.GetUpperBound(0) > 2 Then
                                        ' The struts, lines, surfaces and moment forms receive the
                                        ' item index, the section's StageCur and the section
                                        ' index. The extra parentheses around Ns(1) make it an
                                        ' expression, so a ByRef parameter in the form receives a
                                        ' copy and cannot change Ns(1).
                                        Dim StrutForm As New FRM_ModSupport(Ns(3), ModMain.DesignSections(Ns(1)).StageCur, (Ns(1)), Object1Selected)
                                        Try
                                            StrutForm.Dispose()
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            ' Runs after the form has been disposed. Every Design
                                            ' Section category passes 0 as the third argument,
                                            ' while the other branches pass their own numbers.
                                            Call Update_TreeALL(TREE_ALL, False, 0, True)
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Case 3 'Lines
                                    If Ns.GetUpperBound(0) > 2 Then
                                        Dim LineForm As New FRM_EditLineLoad(Ns(3), ModMain.DesignSections(Ns(1)).StageCur, (Ns(1)))
                                        Try
                                            LineForm.Dispose()
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            Call Update_TreeALL(TREE_ALL, False, 0, True)
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Case 4 'SurfacesSection
                                    If Ns.GetUpperBound(0) > 2 Then
                                        Dim  SurfForm As New FRM_EditSurfaceLoad(Ns(3), ModMain.DesignSections(Ns(1)).StageCur, (Ns(1)))
                                        ' The tree is rebuilt only when GetValues returns True. On
                                        ' False the branch ends and only the refreshViews and
                                        ' Invalidate steps follow.
                                        If SurfForm.GetValues = True Then
                                            Try
                                                Call Update_TreeALL(TREE_ALL, False, 0, True)
                                            Catch ex As Exception
                                            End Try
                                        End If
                                    End If
                                Case 5 'Reinforce disuse
                                    If Ns.GetUpperBound(0) > 2 Then
                                        ' The wall index is read from the prescribed load at
                                        ' position Ns(3) in the section's PrescribedLoads. That
                                        ' array must therefore hold an entry for the selected
                                        ' item; otherwise the exception ends the dispatch.
                                        Dim ReinForm As New FRM_Prescribed(Ns(3), ModMain.DesignSections(Ns(1)).StageCur, ModMain.DesignSections(Ns(1)).PrescribedLoads(Ns(3)).WallIndex, 0.0, Ns(1))
                                        Try
                                            ReinForm.Dispose()
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            Call Update_TreeALL(TREE_ALL, False, 0, True)
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Case 6 'PointsMoment
                                    If Ns.GetUpperBound(0) > 2 Then
                                        Dim ForceForm As New FRM_MomentLoad(Ns(3), ModMain.DesignSections(Ns(1)).StageCur, (Ns(1)))
                                        Try
                                            ForceForm.Dispose()
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            Call Update_TreeALL(TREE_ALL, False, 0, True)
                                        Catch ex As Exception
                                        End Try
                                    End If
                            End Select
                        End If
                    Case 1 'SoilLayers
                        ' Any node below the soil root qualifies. Selecting the soil root itself
                        ' (upper bound 0) skips straight to the final refresh.
                        If Ns.GetUpperBound(0) > 0 Then
                            ' Tree indexes are zero-based and soil numbers one-based, so the
                            ' first soil node (Ns(1) = 0) opens soil 1. Max keeps the number
                            ' at least 1.
                            Dim bornN As New SoilData(ModMain.nDesignSection, Max(Ns(1) + 1, 1), False)
                            ' ShowDialog blocks until the user closes the soil editor, so the tree
                            ' refresh below runs only after that.
                            bornN.ShowDialog()
                            Try
                                bornN.Dispose()
                            Catch ex As Exception
                            End Try

                            Try
                                Call Update_TreeALL(TREE_ALL, False, 2, True)
                            Catch ex As Exception
                            End Try
                        End If
                    Case 2 'Borings
                        If Ns.GetUpperBound(0) > 0 Then
                            ' This uses the same zero- to one-based shift as for soils, without
                            ' the Max clamp.
                            Dim Nboring As Integer = Ns(1) + 1
                            ' Passes the one-based boring number first and the current design
                            ' section second, the reverse of the argument order used by SoilData
                            ' above.
                            Dim LayerForm As New LayerData(Nboring, ModMain.nDesignSection, False)
                            Try
                                LayerForm.Dispose()
                            Catch ex As Exception
                            End Try

                            Try
                                ' Each step here has its own Try, so a failed tree refresh does
                                ' not stop the boring list update that follows.
                                Call Update_TreeALL(TREE_ALL, False, 1, True)
                            Catch ex As Exception
                            End Try

                            Try
                                ' BoringIndex is one-based while the list index is zero-based, so
                                ' a section that uses boring 3 selects row 2.
                                Dim NBOR As Integer = ModMain.DesignSections(ModMain.nDesignSection).BoringIndex - 1
                                Call Update_BoringListElegant(ListBoringDS, Borings)
                                ' The list is refilled from Borings before SelectedIndex is set,
                                ' so the selection applies to the refilled rows.
                                ListBoringDS.SelectedIndex = NBOR
                            Catch ex As Exception
                            End Try
                        End If
                    Case (6 - ColN) ' If 3 is the number of the input tree including footings
                        ' And, unlike AndAlso, evaluates both sides, so Footings must be an
                        ' allocated array even for a one-level path; if it is Nothing, the
                        ' exception ends the dispatch. For an empty array GetUpperBound(0) is -1,
                        ' so the form is skipped.
                        If Ns.GetUpperBound(0) > 0 And Footings.GetUpperBound(0) >= 0 Then
                            ' Ns(1) is passed as the zero-based position, without the one-based
                            ' shift used for soils and borings. The form also receives the unit
                            ' system, the current section's StageCur and the current section
                            ' index.
                            Dim FOOTING As New FRM_Footing(1, Ns(1), MODprojectInfo.GeneralInfo.UnitSystem, ModMain.DesignSections(ModMain.nDesignSection).StageCur, False, 0, 0, 0, ModMain.nDesignSection)
                            Try
                                FOOTING.Dispose()
                            Catch ex As Exception
                            End Try

                            Try
                                Call Update_TreeALL(TREE_ALL, False, 7, True)
                            Catch ex As Exception
                            End Try
                        End If
                    Case (7 - ColN) 'Building Wizard
                        ' Uses the same two-sided gate as footings, on the Buildings array. The
                        ' wizard receives Ns(1) unshifted and the current design section index.
                        If Ns.GetUpperBound(0) > 0 And (Buildings.GetUpperBound(0) >= 0) Then
                            Dim BuildingS As New FRM_BuildingWiz(Ns(1), False, 0.0, 0.0, ModMain.nDesignSection)
                            Try
                                BuildingS.Dispose()
                            Catch ex As Exception
                            End Try
                            Try
                                Call Update_TreeALL(TREE_ALL, False, 8, True)
                            Catch ex As Exception
                            End Try
                        End If
                    Case (8 - ColN) 'PointLoads 3D
                        ' Selecting the 3D loads root itself gives upper bound 0, so nothing
                        ' happens here.
                        If Ns.GetUpperBound(0) > 0 Then
                            ' Ns(1) picks the 3D load category. In each category a deeper node
                            ' passes its item index Ns(2), and the category node itself passes -1.
                            Select Case Ns(1)
                                Case 0 'AreaSurcharges
                                    Dim AREAFRM As FRM_AreaSurcharge
                                    If Ns.GetUpperBound(0) > 1 Then
                                        ' The second argument is the last stage index of the
                                        ' current design section, for example 3 for a section with
                                        ' four stages.
                                        AREAFRM = New FRM_AreaSurcharge((Ns(2)), ModMain.DesignSections(ModMain.nDesignSection).Stages.GetUpperBound(0))
                                    Else
                                        AREAFRM = New FRM_AreaSurcharge((-1), ModMain.DesignSections(ModMain.nDesignSection).Stages.GetUpperBound(0))
                                    End If

                                    ' This refresh has no Try of its own, so a failure goes to the
                                    ' outer Catch. The four load categories pass 18, 20, 21 and 19
                                    ' in case order.
                                    Call Update_TreeALL(TREE_ALL, False, 18, True)
                                Case 1 'PointLoads
                                    Dim PLOADS As FRM_3DPointLoads

                                    If Ns.GetUpperBound(0) > 1 Then
                                        PLOADS = New FRM_3DPointLoads((Ns(2)), ModMain.DesignSections(ModMain.nDesignSection).Stages.GetUpperBound(0))
                                    Else
                                        PLOADS = New FRM_3DPointLoads((-1), ModMain.DesignSections(ModMain.nDesignSection).Stages.GetUpperBound(0))
                                    End If

                                    Call Update_TreeALL(TREE_ALL, False, 20, True)
                                Case 2 'VEHICLES
                                    Dim VEH As FRM_Vehicles

                                    If Ns.GetUpperBound(0) > 1 Then
                                        VEH = New FRM_Vehicles((Ns(2)), ModMain.DesignSections(ModMain.nDesignSection).Stages.GetUpperBound(0))
                                    Else
                                        VEH = New FRM_Vehicles((-1), ModMain.DesignSections(ModMain.nDesignSection).Stages.GetUpperBound(0))
                                    End If

                                    Call Update_TreeALL(TREE_ALL, False, 21, True)
                                Case 3 'SURCHARGE GRID
                                    Dim VEH As FRM_SurchargeGrid

                                    If Ns.GetUpperBound(0) > 1 Then
                                        ' The surcharge grid form takes only the item index,
                                        ' without a stage bound.
                                        VEH = New FRM_SurchargeGrid((Ns(2)))
                                    Else
                                        VEH = New FRM_SurchargeGrid((-1))
                                    End If

                                    Call Update_TreeALL(TREE_ALL, False, 19, True)

                            End Select

                        End If
                    Case (9 - ColN) ' In this index begins 3D Design Section
                        If Ns.GetUpperBound(0) > 0 Then
                            ' Ns(1) picks the 3D section category. The refresh number is 9 plus
                            ' that category, from 9 for nodes up to 17 for slabs.
                            Select Case Ns(1)
                                Case 0 'Nodes
                                    ' For nodes, node variants, perimeters, surfaces and polygons,
                                    ' the form opens only for an item node and only when the
                                    ' gating array has at least one element. Surfaces are also
                                    ' gated on NODES.
                                    If Ns.GetUpperBound(0) > 1 And (NODES.GetUpperBound(0) >= 0) Then
                                        Dim NODESLISTFORM As New FRM_Nodes
                                        Try
                                            NODESLISTFORM.Dispose()
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            ' These categories refresh twice in the same Try,
                                            ' first with (True, n, False) and then with (False, n,
                                            ' True). If the first call throws, the second is
                                            ' skipped.
                                            Call Update_TreeALL(TREE_ALL, True, 9, False)
                                            Call Update_TreeALL(TREE_ALL, False, 9, True)
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Case 1 'NodesVar disuse
                                    If Ns.GetUpperBound(0) > 1 And (NODES_VAR.GetUpperBound(0) >= 0) Then
                                        Dim NODESVARLISTFORM As New FRM_NodesVAR()
                                        Try
                                            NODESVARLISTFORM.Dispose()
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            Call Update_TreeALL(TREE_ALL, True, 10, False)
                                            Call Update_TreeALL(TREE_ALL, False, 10, True)
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Case 2 'Perimeteres
                                    If Ns.GetUpperBound(0) > 1 And (Perimeters3D.GetUpperBound(0) >= 0) Then
                                        ' Perimeters, surfaces, polygons, struts and slabs hand
                                        ' their form an item index. The nodes, node-variant, waler
                                        ' and anchor forms take none.
                                        Dim FormPerimeters As New FRM_3DPerimeters(Ns(2))
                                        Try
                                            FormPerimeters.Dispose()
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            Call Update_TreeALL(TREE_ALL, True, 11, False)
                                            Call Update_TreeALL(TREE_ALL, False, 11, True)
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Case 3 'Surfaces
                                    If Ns.GetUpperBound(0) > 1 And (NODES.GetUpperBound(0) >= 0) Then
                                        ' The stage bound here comes from design section 0, not
                                        ' from the current section, and the same holds for slabs
                                        ' below.
                                        Dim SurfForm As New FRM_3DSurface(Ns(2), ModMain.DesignSections(0).Stages.GetUpperBound(0))
                                        Try
                                            SurfForm.Dispose()
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            Call Update_TreeALL(TREE_ALL, True, 12, False)
                                            Call Update_TreeALL(TREE_ALL, False, 12, True)
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Case 4 'Polygs
                                    If Ns.GetUpperBound(0) > 1 And (WallPerimeters.GetUpperBound(0) >= 0) Then
                                        Dim PolyForm As New FRM_WallPerimeter(Ns(2))
                                        Try
                                            PolyForm.Dispose()
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            Call Update_TreeALL(TREE_ALL, True, 13, False)
                                            Call Update_TreeALL(TREE_ALL, False, 13, True)
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Case 5 'Waler segments
                                    ' Both arms run the same steps, so the waler folder (upper
                                    ' bound 1) and any node beneath it build the same form and
                                    ' refresh with 14.
                                    If Ns.GetUpperBound(0) > 1 Then
                                        Dim WalerFom As New FRM_WaleSegments
                                        Try
                                            WalerFom.Dispose()
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            Call Update_TreeALL(TREE_ALL, True, 14, False)
                                            Call Update_TreeALL(TREE_ALL, False, 14, True)
                                        Catch ex As Exception
                                        End Try
                                    ElseIf Ns.GetUpperBound(0) = 1 Then
                                        Dim WalerFom As New FRM_WaleSegments
                                        Try
                                            WalerFom.Dispose()
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            Call Update_TreeALL(TREE_ALL, True, 14, False)
                                            Call Update_TreeALL(TREE_ALL, False, 14, True)
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Case 6 'Anchors
                                    ' As with walers, the folder and its items are handled alike.
                                    ' Anchors refresh once with 15, without the (True, n, False)
                                    ' call used by the categories above.
                                    If Ns.GetUpperBound(0) > 1 Then
                                        Dim AnchorForm As New FRM_3DAnchors
                                        Try
                                            AnchorForm.Dispose()
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            Call Update_TreeALL(TREE_ALL, False, 15, True)
                                        Catch ex As Exception
                                        End Try
                                    ElseIf Ns.GetUpperBound(0) = 1 Then
                                        Dim AnchorForm As New FRM_3DAnchors
                                        Try
                                            AnchorForm.Dispose()
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            Call Update_TreeALL(TREE_ALL, False, 15, True)
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Case 7 'Struts
                                    ' Struts and slabs split into two arms only to pass either the
                                    ' item index Ns(2) or -1 when the folder itself is selected.
                                    If Ns.GetUpperBound(0) > 1 Then
                                        Dim StrutForm As New FRM_3DStruts((Ns(2)))
                                        Try
                                            StrutForm.Dispose()
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            Call Update_TreeALL(TREE_ALL, False, 16, True)
                                        Catch ex As Exception
                                        End Try
                                    ElseIf Ns.GetUpperBound(0) = 1 Then
                                        Dim StrutForm As New FRM_3DStruts((-1))
                                        Try
                                            StrutForm.Dispose()
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            Call Update_TreeALL(TREE_ALL, False, 16, True)
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Case 8 'Slabs
                                    If Ns.GetUpperBound(0) > 1 Then
                                        Dim SlabForm As New FRM_3Dslabs(Ns(2), ModMain.DesignSections(0).Stages.GetUpperBound(0))
                                        Try
                                            SlabForm.Dispose()
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            Call Update_TreeALL(TREE_ALL, False, 17, True)
                                        Catch ex As Exception
                                        End Try
                                    ElseIf Ns.GetUpperBound(0) = 1 Then
                                        Dim SlabForm As New FRM_3Dslabs((-1), ModMain.DesignSections(0).Stages.GetUpperBound(0))
                                        Try
                                            SlabForm.Dispose()
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            Call Update_TreeALL(TREE_ALL, False, 17, True)
                                        Catch ex As Exception
                                        End Try
                                    End If
                            End Select
                        End If
                End Select
            Catch ex As Exception
            End Try
            '-
            Try

                ' Runs after every branch, including when the dispatch stopped on an exception, so
                ' refreshViews is called even if no form was built.
                Call refreshViews()

            Catch ex As Exception
            End Try

            ' Invalidate asks Windows Forms to repaint the whole form. It sits inside the
            ' FollowActionB block, so a call that only fills the path repaints nothing.
            Me.Invalidate()
        End If
    End Sub

End Class
