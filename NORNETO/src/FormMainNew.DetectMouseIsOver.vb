' Works out which drawn object of a design section lies under the mouse and reacts to it. It
' writes a label into the status bar, opens an edit dialog on a left double-click, and shows a
' context menu on a right-click. DetectMouseIsOver calls the Detect*Pixel hit tests one after
' another in a fixed priority order. The first hit that matters jumps to ConFinishProgramForm, so
' later tests never run for that event. The method reads the shared click flags (ButtonIsLeft,
' ButtonIsRight, UserDoubleClick) set by the mouse handlers and clears them before returning, so
' each click is acted on by one call only. It also sets shared Current* fields that the context
' menus read.
Imports NORNETO.modDeclarations
Imports DeepCommandManager
Imports NORNETO.mDrawing
Partial Public Class FormMainNew
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' nDESmodel is the design section the user is working in. The hit tests may run against its
    ''' parent section instead. SelectedItemChanged is passed by reference to every hit test.
    ''' </summary>
    Public Sub DetectMouseIsOver(ByRef nDESmodel As Integer, ByRef SelectedItemChanged As Boolean)
        Dim Txt As String = ""
        Dim tmpWi As Integer
        Dim rr As Boolean
        Dim Lp() As Integer
        Dim MySectionI As Integer = 0
        Dim Lc() As Integer
        Dim Ls() As Integer
        ' The stage always comes from nDESmodel's own current stage, even when the geometry below
        ' is read from its parent section.
        Dim nStage As Integer = DesignSections(nDESmodel).StageCur
        Dim nSection As Integer = nDESmodel
        Dim IsWall As Boolean = False
        Dim iAns As Integer
        Dim iAns2 As Integer

        ' Hit tests use the parent section's data unless there is no parent (a negative result) or
        ' nDESmodel has been calculated. In either of those cases nDESmodel is used itself.
        nSection = GetMyDSparent(DesignSections, nSection)
        If nSection < 0 Then
            nSection = nDESmodel
        End If
        If DesignSections(nDESmodel).IsCalculated Then
            nSection = nDESmodel
        End If
        ' A pending click reset clears ClickIs to -1 and redraws before any hit test runs, so the
        ' tests work on a fresh drawing.
        If ResetClicks Then
            ClickIs = -1
            ResetClicks = False
            DrawRoutines123()
        End If

        Try
            ' While zooming, every hit test is skipped. Txt is still empty at the finish, so the
            ' status panel is cleared.
            If Me.UserIsZooming Then GoTo ConFinishProgramForm
            ' The Y band is centred on wall 0's Y and spans its length L. For example, Y = 10 and
            ' L = 4 gives limYmin = 8 and limYmax = 12.
            limYmin = DesignSections(nSection).MyWall(0).Y - DesignSections(nSection).MyWall(0).L * 0.5
            limYmax = DesignSections(nSection).MyWall(0).Y + DesignSections(nSection).MyWall(0).L * 0.5
            ' Surface points are tested first, left side then right side. A hit here ends the
            ' search further down without any menu or dialog.
            iAns = DetectStagePointLpixel(DesignSections(nSection).Stages(nStage), MouseCur.X, MouseCur.Y, SelectedItemChanged)
            If iAns >= 0 Then
                Txt = "Surface point L:" & iAns
            Else
                ' With a right wall in use, the right-side points of Stages lie between the two
                ' walls, so they are labelled C. The true right side is then tested on StagesR,
                ' but only when the C test missed.
                iAns = DetectStagePointRpixel(DesignSections(nSection).Stages(nStage), MouseCur.X, MouseCur.Y, SelectedItemChanged)
                If iAns >= 0 Then
                    If Not DesignSections(nSection).UseRightWall Then
                        Txt = "Surface point R:" & iAns
                    Else
                        Txt = "Surface point C:" & iAns
                    End If
                ElseIf DesignSections(nSection).UseRightWall Then
                    ' This is reached only when neither the L nor the C/R test on Stages found a
                    ' point.
                    iAns = DetectStagePointRpixel(DesignSections(nSection).StagesR(nStage), MouseCur.X, MouseCur.Y, SelectedItemChanged)
                    If iAns >= 0 Then Txt = "Surface point R:" & iAns
                End If
            End If
            ' Wale beams are tested only when no surface point was found, so a point that sits on
            ' a beam is reported as the point.
            If iAns < 0 Then
                iAns = DetectWaleBeamPixel(DesignSections(nSection).WaleBeams, MouseCur.X, MouseCur.Y, SelectedItemChanged)
                If iAns >= 0 Then
                    Txt = "Wale beam " & DesignSections(nSection).WaleBeams(iAns).Name & ", z= " & System.Math.Round(DesignSections(nSection).WaleBeams(iAns).z, 3)
                    ' The wale beam dialog marks the tree for refresh only when getvals reports a
                    ' change.
                    If UserDoubleClick And ButtonIsLeft Then
                        Dim Wfrm As frm_Walebeam = New frm_Walebeam(DesignSections(nSection).WaleBeams(iAns), iAns)
                        If Wfrm.getvals Then
                            UpdateGenTreeNow = True
                        End If
                        UserDoubleClick = False
                    End If
                End If
            End If
            ' A surface point or wale beam hit ends the search here, ahead of supports and every
            ' later object.
            If iAns >= 0 Then GoTo ConFinishProgramForm
            ' Supports come next. The whole Else branch below (nails, loads, walls and so on) runs
            ' only when no support was hit.
            iAns = DetectSupportPixel(DesignSections(nSection).Supports, MouseCur.X, MouseCur.Y, SelectedItemChanged)
            If iAns >= 0 Then
                ' Support names live in global tables, picked by support type and looked up by the
                ' support's Index. Anchor and BracedExcavationBrace types both read from Struts,
                ' and tiebacks switch to HelicalAnchors when flagged. Reactions have no name, so
                ' they get fixed text.
                Select Case DesignSections(nSection).Supports(iAns).Type
                    Case modSupports.supportype.Tieback
                        If Not DesignSections(nSection).Supports(iAns).IsHelicalAnchor Then
                            Txt = Tiebacks(DesignSections(nSection).Supports(iAns).Index).Name
                        Else
                            Txt = HelicalAnchors(DesignSections(nSection).Supports(iAns).Index).Name
                        End If
                    Case modSupports.supportype.Anchor
                        Txt = Struts(DesignSections(nSection).Supports(iAns).Index).Name
                    Case modSupports.supportype.BracedExcavationBrace
                        Txt = "Raker " & Struts(DesignSections(nSection).Supports(iAns).Index).Name
                    Case modSupports.supportype.Slab
                        Txt = Slabs(DesignSections(nSection).Supports(iAns).Index).Name
                    Case modSupports.supportype.FixedRxn
                        Txt = "Fixed Reaction"
                    Case modSupports.supportype.SpringRxn
                        Txt = "Spring Reaction"
                End Select
                ' The support's position in the section's Supports list is put in front of the
                ' type-specific name.
                Txt = "Support " & iAns & ": " & Txt
                ' The reaction is Fx at the current stage rounded to 1 decimal, followed by Fx
                ' divided by S rounded to 2. For example, Fx = 12.345 and S = 8 gives "R= 12.3 k =
                ' 1.54 klf". Any exception here is swallowed, so the label keeps just the support
                ' name.
                Try
                    Select Case DesignSections(nSection).MyInfo.UnitSystem
                        Case modGlobals.SystemUnit.English
                            Txt = Txt & " R= " & System.Math.Round(DesignSections(nSection).Supports(iAns).Fx(nStage), 1) _
                            & " k = " & System.Math.Round(DesignSections(nSection).Supports(iAns).Fx(nStage) / DesignSections(nSection).Supports(iAns).S, 2) & " klf"
                        Case modGlobals.SystemUnit.Metric
                            Txt = Txt & " R= " & System.Math.Round(DesignSections(nSection).Supports(iAns).Fx(nStage), 1) _
                            & " kN = " & System.Math.Round(DesignSections(nSection).Supports(iAns).Fx(nStage) / DesignSections(nSection).Supports(iAns).S, 2) & " kN"
                    End Select
                Catch ex As Exception
                End Try
                ' CurrentSupport is stored before SupportMenu is shown, so the menu knows which
                ' support to act on.
                If ButtonIsRight = True Then
                    CurrentSupport = iAns
                    SupportMenu.Show(Me, MouseCur)
                End If
                ' IsWall is never changed in this method, so the support dialog always gets False.
                ' The tree is marked for refresh whatever the dialog does.
                If UserDoubleClick And ButtonIsLeft Then
                    Dim newfrm As FRM_ModSupport = New FRM_ModSupport(iAns, DesignSections(nSection).StageCur, nSection, IsWall)
                    UpdateGenTreeNow = True
                    UserDoubleClick = False
                End If
            Else
                ' Each hit test below sits in its own Try. If one throws, only that test is
                ' skipped and the search moves on to the next object type.
                Try
                    iAns = DetectSoilNailPixel(DesignSections(nSection).SoilNails, MouseCur.X, MouseCur.Y, SelectedItemChanged)
                    If iAns >= 0 Then
                        ' Inside the iAns >= 0 guard, the Case -1 arm can never match. Every hit
                        ' lands in the Is >= 0 arm.
                        Select Case iAns
                            Case -1
                            Case Is >= 0

                                Txt = "Soil nail " & iAns

                                ' On a right-click, CurrentGenMenuCommand is reset to -1 and the
                                ' menu Tag to 0 before the shared general menu opens. The object
                                ' kind and index are then stored in CurrentItemType and
                                ' CurrentItemIndex.
                                If ButtonIsRight = True Then
                                    CurrentGenMenuCommand = -1
                                    GeneralActMenu.Tag = 0
                                    GeneralActMenu.Show(Me, MouseCur)
                                    Select Case CurrentGenMenuCommand
                                    End Select
                                    CurrentItemType = UniqueObjectType.SoilNail
                                    CurrentItemIndex = iAns
                                End If
                                GoTo ConFinishProgramForm
                        End Select
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' Soil reinforcements follow the same hover, right-click and finish pattern as
                    ' soil nails, with their own object kind.
                    iAns = DetectSoilReinforcementPixel(DesignSections(nSection).SoilReinforcements, MouseCur.X, MouseCur.Y, SelectedItemChanged)
                    If iAns >= 0 Then
                        Select Case iAns
                            Case -1
                            Case Is >= 0

                                Txt = "Soil reinforcement " & iAns

                                If ButtonIsRight = True Then
                                    CurrentGenMenuCommand = -1
                                    GeneralActMenu.Tag = 0
                                    GeneralActMenu.Show(Me, MouseCur)
                                    Select Case CurrentGenMenuCommand

                                    End Select
                                    CurrentItemType = UniqueObjectType.SoilReinforcement
                                    CurrentItemIndex = iAns
                                End If
                                GoTo ConFinishProgramForm
                        End Select
                    End If
                Catch ex As Exception
                End Try

                Try
                    ' Soil nail facings follow the same pattern again. Any hit ends the search,
                    ' whether or not a button was pressed.
                    iAns = DetectSoilNailFacingPixel(DesignSections(nSection).SoilNailFacings, MouseCur.X, MouseCur.Y, SelectedItemChanged)
                    If iAns >= 0 Then
                        Select Case iAns
                            Case -1
                            Case Is >= 0

                                Txt = "Soil nail facing " & iAns

                                If ButtonIsRight = True Then
                                    CurrentGenMenuCommand = -1
                                    GeneralActMenu.Tag = 0
                                    GeneralActMenu.Show(Me, MouseCur)
                                    Select Case CurrentGenMenuCommand

                                    End Select
                                    CurrentItemType = UniqueObjectType.SoilnailFacing
                                    CurrentItemIndex = iAns
                                End If
                                GoTo ConFinishProgramForm
                        End Select
                    End If
                Catch ex As Exception

                End Try

                Try
                    ' The line load label depends on its flags and the checks run in order. A load
                    ' flagged both IsSurface and IsOnWall ends up labelled "Wall Line load",
                    ' because the last check overwrites the first.
                    iAns = DetectLineLoadPixel(DesignSections(nSection).LineLoads, MouseCur.X, MouseCur.Y, SelectedItemChanged)
                    Select Case iAns
                        Case -1
                        Case Is >= 0
                            If DesignSections(nSection).LineLoads(iAns).IsSurface Then
                                Txt = "Surface Line load: " & iAns
                            End If
                            If Not DesignSections(nSection).LineLoads(iAns).IsSurface And Not DesignSections(nSection).LineLoads(iAns).IsOnWall Then
                                Txt = "Line load: " & iAns
                            End If
                            If DesignSections(nSection).LineLoads(iAns).IsOnWall Then
                                Txt = "Wall Line load: " & iAns
                            End If
                            ' A double-click opens the line load editor and ends the search, so
                            ' the right-click menu below is not shown for the same event.
                            If UserDoubleClick And ButtonIsLeft Then
                                Dim FrmLineLoad As FRM_EditLineLoad = New FRM_EditLineLoad(iAns, DesignSections(nSection).StageCur, nSection)
                                UpdateGenTreeNow = True
                                UserDoubleClick = False
                                GoTo ConFinishProgramForm
                            End If
                            ' CurrentLineLoad is stored before LineLoadMenu is shown, so the menu
                            ' knows which load to act on.
                            If ButtonIsRight Then
                                CurrentLineLoad = iAns
                                LineLoadMenu.Show(Me, MouseCur)
                            End If
                            GoTo ConFinishProgramForm
                    End Select
                Catch ex As Exception

                End Try
                Try
                    ' Unlike most objects, a moment load only ends the search on a double-click or
                    ' a right-click. A plain hover falls through to the later hit tests, which may
                    ' replace this label.
                    iAns = DetectMomentLoadPixel(DesignSections(nSection).MomentLoads, MouseCur.X, MouseCur.Y, SelectedItemChanged)
                    If iAns >= 0 Then
                        Txt = "Moment load: " & iAns
                        If UserDoubleClick And ButtonIsLeft Then
                            Dim Frmloads As FRM_MomentLoad = New FRM_MomentLoad(iAns, DesignSections(nSection).StageCur, nSection)
                            UpdateGenTreeNow = True
                            UserDoubleClick = False
                            ClickIs = 0
                            GoTo ConFinishProgramForm
                        End If
                        ' After its menu opens, the moment load clears ButtonIsRight and ClickIs
                        ' itself. It sets UpdateGenTreeNow, so the parent form is invalidated at
                        ' the end of the method.
                        If ButtonIsRight Then
                            GeneralActMenu.Show(Me, MouseCur)
                            CurrentItemType = UniqueObjectType.MomentLoad
                            CurrentItemIndex = iAns
                            Select Case CurrentGenMenuCommand
                            End Select
                            ButtonIsRight = False
                            ClickIs = 0
                            UpdateGenTreeNow = True
                            GoTo ConFinishProgramForm
                        End If
                    End If
                Catch ex As Exception
                End Try
                ' Point loads are read from the global PointLoads list, not from the section, and
                ' this test has no Try of its own. An exception here goes to the outer Catch,
                ' which skips the status update at the finish.
                iAns = DetectPointLoadPixel(PointLoads, MouseCur.X, MouseCur.Y, SelectedItemChanged)
                Select Case iAns
                    Case -1
                    Case Is >= 0
                        Txt = "Point load: " & iAns
                        If UserDoubleClick And ButtonIsLeft Then
                            Dim Frmloads As FRM_3DPointLoads = New FRM_3DPointLoads(iAns, DesignSections(nSection).StageCur)
                            UpdateGenTreeNow = True
                            UserDoubleClick = False
                            GoTo ConFinishProgramForm
                        End If
                        If ButtonIsRight Then
                            CurrentGenMenuCommand = -1
                            GeneralActMenu.Tag = 0
                            GeneralActMenu.Show(Me, MouseCur)
                            Select Case CurrentGenMenuCommand
                            End Select
                            CurrentItemType = UniqueObjectType.PointLoad
                            CurrentItemIndex = iAns
                        End If
                        GoTo ConFinishProgramForm
                End Select

                Try
                    iAns = -1
                    ' iAns is reset first so it holds -1 if the hit test throws.
                    iAns = DetectPrescribedLoadsPixel(DesignSections(nSection).PrescribedLoads, MouseCur.X, MouseCur.Y, SelectedItemChanged)
                    Select Case iAns
                        Case -1
                        Case Is >= 0
                            Txt = "Prescribed:  " & iAns
                            ' The prescribed load dialog gets the load's wall index and Z along
                            ' with the stage and section. It does not mark the tree for refresh.
                            If UserDoubleClick And ButtonIsLeft Then
                                Dim PrescribedLd As FRM_Prescribed = New FRM_Prescribed(iAns, DesignSections(nSection).StageCur, DesignSections(nSection).PrescribedLoads(iAns).WallIndex, DesignSections(nSection).PrescribedLoads(iAns).Z, nSection)
                            End If
                            If ButtonIsRight Then
                                CurrentGenMenuCommand = -1
                                GeneralActMenu.Tag = 0
                                GeneralActMenu.Show(Me, MouseCur)

                                Select Case CurrentGenMenuCommand
                                End Select
                                CurrentItemType = UniqueObjectType.Prescribed
                                CurrentItemIndex = iAns
                            End If
                            GoTo ConFinishProgramForm
                    End Select
                Catch ex As Exception
                End Try

                ' When no surcharge is hit, Txt becomes a single space. The status panel then
                ' shows blank unless a later hit test sets its own label.
                iAns = DetectSurchargePixel(DesignSections(nSection).Surcharges, MouseCur.X, MouseCur.Y, SelectedItemChanged)
                Select Case iAns
                    Case -1
                        Txt = " "
                    Case Is >= 0
                        Txt = "Surcharge: " & iAns
                        ' The surcharge editor marks the tree for refresh only when GetValues
                        ' reports a change. Either way the search ends.
                        If UserDoubleClick And ButtonIsLeft Then
                            Dim SurchargeForm As FRM_EditSurfaceLoad = New FRM_EditSurfaceLoad(iAns, DesignSections(nSection).StageCur, nSection)
                            If SurchargeForm.GetValues Then UpdateGenTreeNow = True
                            GoTo ConFinishProgramForm
                        End If
                        If ButtonIsRight Then
                            CurrentSurcharge = iAns
                            SurchargeMenu.Show(Me, MouseCur)
                        End If
                        GoTo ConFinishProgramForm
                End Select

                Dim FDNpresent As Boolean = False
                Try
                    ' DetectFootingsPixel fills Lp with the indices of every footing under the
                    ' cursor. Its Boolean result says whether any was found.
                    FDNpresent = DetectFootingsPixel(Lp, nStage, MouseCur.X, MouseCur.Y, DesignSections(nSection), SelectedItemChanged)

                    If FDNpresent Then
                        ' An upper bound above 0 means two or more footings overlap at this point.
                        ' Only a notice is shown, and no footing becomes current. With exactly one
                        ' footing, its name comes from the global Footings table.
                        If Lp.GetUpperBound(0) > 0 Then
                            Txt = " Multiple footings at these coordinates"
                            GoTo ConFinishProgramForm
                        ElseIf Lp.GetUpperBound(0) = 0 Then
                            Txt = Footings(Lp(0)).Name
                            CurrentFooting = Lp(0)
                            If ButtonIsRight Then
                                FootingMenu.Show(Me, MouseCur)
                            End If
                            GoTo ConFinishProgramForm
                        End If
                    End If
                Catch ex As Exception
                End Try

                ' Vehicles and uniform area surcharges are project-wide lists, not per-section
                ' ones. Their dialogs get the section's last stage index, so five stages (0 to 4)
                ' pass 4.
                iAns = DetectVehiclesPixel(Vehicles, MouseCur.X, MouseCur.Y, SelectedItemChanged)
                Select Case iAns
                    Case -1
                    Case Is >= 0
                        Txt = "Vehicle: " & iAns & ", " & Vehicles(iAns).name
                        If UserDoubleClick And ButtonIsLeft Then
                            Dim vehiclefrm As FRM_Vehicles = New FRM_Vehicles(iAns, DesignSections(nSection).Stages.GetUpperBound(0))
                            UpdateGenTreeNow = True
                            UserDoubleClick = False
                            GoTo ConFinishProgramForm
                        End If
                        If ButtonIsRight Then
                            CurrentGenMenuCommand = -1
                            GeneralActMenu.Tag = 0
                            GeneralActMenu.Show(Me, MouseCur)
                            Select Case CurrentGenMenuCommand
                            End Select
                            CurrentItemType = UniqueObjectType.Vehicle
                            CurrentItemIndex = iAns
                        End If
                        GoTo ConFinishProgramForm
                End Select

                iAns = DetectUniformAreaPixel(UniformAreaSurcharges, MouseCur.X, MouseCur.Y, SelectedItemChanged)
                Select Case iAns
                    Case -1
                    Case Is >= 0
                        Txt = "Uniform 3D Surcharge: " & iAns & ", " & UniformAreaSurcharges(iAns).Name
                        If UserDoubleClick And ButtonIsLeft Then
                            ' Inside this block, the local form variable shadows the global
                            ' UniformAreaSurcharges list of the same name.
                            Dim UniformAreaSurcharges As FRM_AreaSurcharge = New FRM_AreaSurcharge(iAns, DesignSections(nSection).Stages.GetUpperBound(0))
                            UpdateGenTreeNow = True
                            UserDoubleClick = False
                            GoTo ConFinishProgramForm
                        End If
                        If ButtonIsRight Then
                            CurrentGenMenuCommand = -1
                            GeneralActMenu.Tag = 0
                            GeneralActMenu.Show(Me, MouseCur)
                            Select Case CurrentGenMenuCommand

                            End Select
                            CurrentItemType = UniqueObjectType.AreaSurcharge
                            CurrentItemIndex = iAns
                        End If
                        GoTo ConFinishProgramForm
                End Select


                ' Wall elements are tested before walls. DetectWallPixels is called as well, so a
                ' wall at the same spot can be offered on a right-click.
                iAns = DetectWallElementPixels(DesignSections(nSection), MouseCur.X, MouseCur.Y, SelectedItemChanged)
                Select Case iAns
                    Case -1
                    Case Is >= 0

                        tmpWi = DetectWallPixels(DesignSections(nSection), MouseCur.X, MouseCur.Y, SelectedItemChanged)

                        Txt = "Wall element: " & iAns & ", " & DesignSections(nSection).WallElements(iAns).Name

                        ' With a wall under the same point, the user chooses which object to edit.
                        ' Answering No keeps the wall element as the target of the general menu
                        ' below.
                        If ButtonIsRight Then
                            If tmpWi >= 0 Then
                                Txt = "Wall element " & iAns & " and wall " & tmpWi & " coinside." & vbCrLf
                                Txt = Txt & "Would you like to edit the wall?"
                                If MsgBox(Txt, MsgBoxStyle.YesNo, "Two items at same coordinates") = MsgBoxResult.Yes Then
                                    iAns = tmpWi
                                    Txt = "Wall ID: " & iAns & ", " & DesignSections(nSection).MyWall(iAns).Name
                                    ' Yes jumps into the wall's right-click block at
                                    ' MsgBoxOptionFor2sameWLcoor, with iAns now holding the wall
                                    ' index. The wall menu then opens with the wall's status
                                    ' text built without the moment.
                                    GoTo MsgBoxOptionFor2sameWLcoor
                                End If
                            End If
                            CurrentGenMenuCommand = -1
                            GeneralActMenu.Tag = 0
                            GeneralActMenu.Show(Me, MouseCur)
                            Select Case CurrentGenMenuCommand
                            End Select
                            CurrentItemType = UniqueObjectType.Welement
                            CurrentItemIndex = iAns
                        End If
                        GoTo ConFinishProgramForm
                End Select
                ' Layer lines are tested only in custom line mode. Lc(0) returns the line index,
                ' and Ls(0) the vertex index, or a negative value when the cursor is on the line
                ' but not on a vertex.
                If DesignSections(nSection).UseCustomLineMode Then
                    rr = DetectSurfaceLineAndPointPixel(DesignSections(nSection).LayerLines, MouseCur.X, MouseCur.Y, SelectedItemChanged, Lc, Ls)


                    If rr Then
                        Txt = "Layer line " & Lc(0)
                        ' Vertex coordinates are added to the label only when a vertex was hit.
                        If Ls(0) >= 0 Then
                            Txt = Txt & " PT x= " & DesignSections(nSection).LayerLines(Lc(0)).PT(Ls(0)).X & " z= " & DesignSections(nSection).LayerLines(Lc(0)).PT(Ls(0)).Y
                        End If


                        ' Here the object kind and index are stored before CNTM_LayerLines is
                        ' shown, and the menu's Tag is set to -1.
                        If ButtonIsRight Then
                            CurrentGenMenuCommand = -1
                            CNTM_LayerLines.Tag = -1
                            CurrentItemType = UniqueObjectType.SurfaceLayerLine
                            CurrentItemIndex = Lc(0)
                            CNTM_LayerLines.Show(Me, MouseCur)
                            GoTo ConFinishProgramForm
                        End If

                        ' A double-click edits the whole line when no vertex was hit and just that
                        ' vertex otherwise. The parent form is then invalidated to redraw the
                        ' change.
                        If UserDoubleClick Then
                            If Ls(0) < 0 Then

                                Dim PPlfrm As FRM_EditSurfaceLine = New FRM_EditSurfaceLine(DesignSections(nSection).LayerLines(Lc(0)), DesignSections(nSection), nSection, nStage)
                                Me.ParentForm.Invalidate()
                            Else
                                iAns = Ls(0)
                                Call DesignSections(nSection).LayerLines(Lc(0)).EditPoint(iAns, nSection, DesignSections(nSection))
                                Me.ParentForm.Invalidate()
                            End If

                            GoTo ConFinishProgramForm
                        End If
                        GoTo ConFinishProgramForm
                    End If
                End If 'END OF CUSTOM LINES
                ' The stage's custom slope surfaces are tested whatever the line mode, with the
                ' same line/vertex handling as layer lines.
                rr = DetectSurfaceLineAndPointPixel(DesignSections(nSection).Stages(nStage).CustomSlopeSurface, MouseCur.X, MouseCur.Y, SelectedItemChanged, Lc, Ls)
                If rr Then
                    Txt = "Custom slope surface " & Lc(0)
                    If Ls(0) >= 0 Then
                        Txt = Txt & " PT x= " & DesignSections(nSection).Stages(nStage).CustomSlopeSurface(Lc(0)).PT(Ls(0)).X & " z= " & DesignSections(nSection).Stages(nStage).CustomSlopeSurface(Lc(0)).PT(Ls(0)).Y
                    End If

                    If ButtonIsRight Then
                        CurrentGenMenuCommand = -1
                        CNTM_LayerLines.Tag = -1
                        CurrentItemType = UniqueObjectType.CustomSurface
                        CurrentItemIndex = Lc(0)
                        CNTM_LayerLines.Show(Me, MouseCur)
                        GoTo ConFinishProgramForm
                    End If

                    If UserDoubleClick Then
                        If Ls(0) < 0 Then

                            Dim PPlfrm As FRM_EditSurfaceLine = New FRM_EditSurfaceLine(DesignSections(nSection).Stages(nStage).CustomSlopeSurface(Lc(0)), DesignSections(nSection), nSection, nStage)
                            Me.ParentForm.Invalidate()
                        Else
                            iAns = Ls(0)
                            Call DesignSections(nSection).Stages(nStage).CustomSlopeSurface(Lc(0)).EditPoint(iAns, nSection, DesignSections(nSection))
                            Me.ParentForm.Invalidate()
                        End If

                        GoTo ConFinishProgramForm
                    End If
                    GoTo ConFinishProgramForm
                End If 'END OF cUSTOM slope surface
                ' Pore pressure lines use the same line/vertex handling again. Their label also
                ' shows Property1 at the current stage, rounded to 2 decimals, with the project's
                ' unit string.
                rr = DetectSurfaceLineAndPointPixel(DesignSections(nSection).PorePressureLines, MouseCur.X, MouseCur.Y, SelectedItemChanged, Lc, Ls)
                If rr Then
                    Txt = "Pore pressure line " & Lc(0) & " u= " & System.Math.Round(DesignSections(nSection).PorePressureLines(Lc(0)).Property1(nStage), 2) & " " & MODprojectInfo.GeneralInfo.UnitS
                    If Ls(0) >= 0 Then
                        Txt = Txt & " PT x= " & DesignSections(nSection).PorePressureLines(Lc(0)).PT(Ls(0)).X & " z= " & DesignSections(nSection).PorePressureLines(Lc(0)).PT(Ls(0)).Y
                    End If


                    If ButtonIsRight Then
                        CurrentGenMenuCommand = -1
                        CNTM_LayerLines.Tag = -1
                        CurrentItemType = UniqueObjectType.PPline
                        CurrentItemIndex = Lc(0)
                        CNTM_LayerLines.Show(Me, MouseCur)
                        GoTo ConFinishProgramForm
                    End If

                    If UserDoubleClick Then
                        If Ls(0) < 0 Then
                            Dim PPlfrm As FRM_EditSurfaceLine = New FRM_EditSurfaceLine(DesignSections(nSection).PorePressureLines(Lc(0)), DesignSections(nSection), nSection, nStage)
                            Me.ParentForm.Invalidate()
                        Else
                            iAns = Ls(0)
                            Call DesignSections(nSection).PorePressureLines(Lc(0)).EditPoint(iAns, nSection, DesignSections(nSection))
                            Me.ParentForm.Invalidate()

                        End If
                        GoTo ConFinishProgramForm
                    End If
                    GoTo ConFinishProgramForm
                End If
                ' Ground water is tested per stage. The custom surface checks below always read
                ' Water(0), while the label reads the water entry that was hit.
                iAns = DetectWaterPixel(DesignSections(nSection).Water, MouseCur.X, MouseCur.Y, SelectedItemChanged, nStage)
                Select Case iAns
                    Case -1
                    Case Is >= 0
                        iAns2 = -1
                        ' On a custom water surface, a double-click edits the vertex under the
                        ' cursor, or the whole surface if none is under it. Afterwards
                        ' CopyWaterCustomSurfacesFor2ndWall is called on the section before
                        ' redrawing.
                        If DesignSections(nSection).Water(0).UseCustomSurface(nStage) Then
                            iAns2 = DesignSections(nSection).Water(0).CustomSurface(nStage).DetectPointPixel(MouseCur.X, MouseCur.Y, SelectedItemChanged)
                            If UserDoubleClick And iAns2 >= 0 Then
                                DesignSections(nSection).Water(0).CustomSurface(nStage).EditPoint(iAns2, nSection, DesignSections(nSection))
                                Call CopyWaterCustomSurfacesFor2ndWall(DesignSections(nSection))
                                Me.ParentForm.Invalidate()
                                GoTo ConFinishProgramForm
                            End If
                            If UserDoubleClick Then
                                Dim PPlfrm As FRM_EditSurfaceLine = New FRM_EditSurfaceLine(DesignSections(nSection).Water(0).CustomSurface(nStage), DesignSections(nSection), nSection, nStage)
                                Call CopyWaterCustomSurfacesFor2ndWall(DesignSections(nSection))
                                Me.ParentForm.Invalidate()
                                GoTo ConFinishProgramForm
                            End If
                        End If
                        ' A double-click outside any custom-surface edit opens the water data
                        ' dialog. When values change, it also sets UpdateTreeItem to the water
                        ' node.
                        If UserDoubleClick Then 'Start of Ground water
                            Dim waterdr As WaterData = New WaterData(DesignSections(nSection).UseRightWall, iAns, nSection, nStage, "Water data")
                            If waterdr.GetValues Then UpdateGenTreeNow = True : UpdateTreeItem = UniqueTreeNodeText.Water
                            GoTo ConFinishProgramForm
                        End If
                        ' A flat water level shows Z on the retained side (left of wall 0) and
                        ' Zexc on the excavation side (right of X + W). For example, with wall X =
                        ' 0 and W = 2: Xcur = -3 shows Z, and Xcur = 5 shows Zexc. Xcur = 1 does
                        ' neither, so the search goes on with the partial label.
                        If DesignSections(nSection).Water(0).UseCustomSurface(nStage) = False Then
                            Txt = "Ground water @ El. "
                            If Xcur < DesignSections(nSection).MyWall(0).X Then
                                Txt = Txt & DesignSections(nSection).Water(iAns).Z(DesignSections(nSection).StageCur)
                                GoTo ConFinishProgramForm
                            ElseIf Xcur > DesignSections(nSection).MyWall(0).X + DesignSections(nSection).MyWall(0).W Then
                                Txt = Txt & DesignSections(nSection).Water(iAns).Zexc(DesignSections(nSection).StageCur)
                                GoTo ConFinishProgramForm
                            End If
                        Else

                            Txt = "Ground water @ El. "
                            ' The custom surface elevation is read at the cursor's X with
                            ' Y_Surface and rounded to 3 decimals.
                            Txt = Txt & System.Math.Round(DesignSections(nSection).Water(iAns).CustomSurface(nStage).Y_Surface(Xcur), 3)
                            If iAns2 >= 0 Then
                                Txt = Txt & " PT: x= " & System.Math.Round(DesignSections(nSection).Water(iAns).CustomSurface(nStage).PT(iAns2).X, 3) & " Y=" & System.Math.Round(DesignSections(nSection).Water(iAns).CustomSurface(nStage).PT(iAns2).Y, 3)
                            End If
                            GoTo ConFinishProgramForm
                        End If
                End Select
                Try
                    ' Slices are tested only when the stage has both slope-stability and general
                    ' results, a critical-surface display is on, and slice results are shown.
                    If DesignSections(nSection).Stages(nStage).SlopeStabIsCalculated And DesignSections(nSection).Stages(nStage).IsCalculated Then
                        If DrawMyResults(EnumSlopeStabResults.ShowCriticalSurface) Or DrawMyResults(EnumSlopeStabResults.ShowCriticalSurface_AttainedStability) Then
                            If Show_SliceResults Then
                                iAns = -1
                                iAns = DetectSlopeSurfacePixel(DesignSections(nSection).Stages(nStage).SlopeSur, MouseCur.X, MouseCur.Y, SelectedItemChanged)
                                If iAns >= 0 Then
                                    Txt = "Slice: " & iAns
                                    If Txt = "" Then Txt = " "
                                    If UserDoubleClick And ButtonIsLeft Then
                                        ' When the slice crosses a wall, the user can edit the
                                        ' wall instead. Yes jumps to GoEditWall, which runs the
                                        ' wall hit test at the cursor. No, or a slice clear of any
                                        ' wall, opens the slice result diagram as a modal dialog.
                                        If DesignSections(nSection).Stages(nStage).SlopeSur.Slices(iAns).WallIndex >= 0 And DesignSections(nSection).Stages(nStage).SlopeSur.Slices(iAns).WallIntersected Then
                                            Txt = "Slice coincides with wall. Would you like to edit the wall?"
                                            If MsgBox(Txt, MsgBoxStyle.YesNo, "Option: View slice or wall?") = MsgBoxResult.Yes Then
                                                GoTo GoEditWall
                                            End If
                                        Else
                                            Txt = "Slice: " & iAns
                                            If Txt = "" Then Txt = " "
                                        End If
                                        Dim newslicediag As FRM_ResultDiagram_new = New FRM_ResultDiagram_new(30, nSection, nStage, 0, iAns)
                                        newslicediag.ShowDialog() : newslicediag.Dispose()
                                        UpdateGenTreeNow = True
                                        UserDoubleClick = False
                                    End If
                                    GoTo ConFinishProgramForm
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try

' This label is also the target of the slice prompt above.
GoEditWall:

                iAns = DetectWallPixels(DesignSections(nSection), MouseCur.X, MouseCur.Y, SelectedItemChanged)
                Select Case iAns
                    Case Is = -1
                        GoTo MoveOnOther
                    Case Is >= 0
                        Txt = "Wall ID: " & iAns & ", " & DesignSections(nSection).MyWall(iAns).Name
                        Try
                            ' Find_iAtEL maps the cursor elevation Zcur to a wall section index,
                            ' and the moment is read there at the current stage with its sign
                            ' flipped. For example, M = -50 and S = 10 gives "M= 50 k-ft = 5
                            ' k-ft/ft". Any exception leaves only the wall ID and name.
                            MySectionI = Find_iAtEL(DesignSections(nSection).MyWall(iAns), Zcur)
                            Select Case DesignSections(nSection).MyInfo.UnitSystem
                                Case modGlobals.SystemUnit.English
                                    Txt = Txt & "M= " & System.Math.Round(-DesignSections(nSection).MyWall(iAns).M(MySectionI, DesignSections(nSection).StageCur), 1) _
                                    & " k-ft = " & System.Math.Round(-DesignSections(nSection).MyWall(iAns).M(MySectionI, DesignSections(nSection).StageCur) / DesignSections(nSection).MyWall(iAns).S, 2) & " k-ft/ft"
                                Case modGlobals.SystemUnit.Metric
                                    Txt = Txt & "M= " & System.Math.Round(-DesignSections(nSection).MyWall(iAns).M(MySectionI, DesignSections(nSection).StageCur), 1) _
                                    & " kN-m = " & System.Math.Round(-DesignSections(nSection).MyWall(iAns).M(MySectionI, DesignSections(nSection).StageCur) / DesignSections(nSection).MyWall(iAns).S, 2) & " kN-m/m"
                            End Select
                        Catch ex As Exception
                        End Try
                        ' CurrentWall, CurrentItemType and CurrentItemIndex all point at the wall
                        ' that was hit, for the general menu.
                        If ButtonIsRight Then
' Also entered from the wall element prompt above. In that case the wall text holds only the wall
' ID and name, without the moment.
MsgBoxOptionFor2sameWLcoor:
                            CurrentWall = iAns
                            CurrentGenMenuCommand = -1
                            GeneralActMenu.Tag = 0
                            GeneralActMenu.Show(Me, MouseCur)
                            Select Case CurrentGenMenuCommand
                            End Select
                            CurrentItemType = UniqueObjectType.Wall
                            CurrentItemIndex = iAns
                        End If
                        GoTo ConFinishProgramForm
                End Select
' Reached when no wall was hit.
MoveOnOther:

                iAns = DetectMSEwallPixel(DesignSections(nSection).MSEwalls, MouseCur.X, MouseCur.Y, SelectedItemChanged)
                Select Case iAns
                    Case -1
                    Case Is >= 0
                        Txt = "MSE Wall: " & iAns & ", " & DesignSections(nSection).MSEwalls(iAns).Name
                        If ButtonIsRight Then
                            CurrentGenMenuCommand = -1
                            GeneralActMenu.Tag = 0
                            CurrentItemIndex = iAns
                            GeneralActMenu.Show(Me, MouseCur)
                            Select Case CurrentGenMenuCommand
                            End Select
                            CurrentItemType = UniqueObjectType.MSEwall
                            CurrentItemIndex = iAns
                        End If
                        GoTo ConFinishProgramForm
                End Select
                ' Slope search grid and radius limits can be hit only while assumptions are shown
                ' and the current stage analyzes slope stability. Both are skipped while the
                ' PushAddSlopeRect command is active.
                If Show_Assumptions And DesignSections(nSection).Stages(DesignSections(nSection).StageCur).AnalyzeSlopeStability Then
                    If IsActive("PushAddSlopeRect") Then GoTo ConBoringCheck
                    iAns = DetectSlopeGridPixel(DesignSections(nSection).SlopeSR, MouseCur.X, MouseCur.Y, SelectedItemChanged)
                    Select Case iAns
                        Case Is >= 0 'found slope search grid
                            Txt = "Slope search grid"
                            ' A hover over the grid only sets the label. Only a double-click ends
                            ' the search, so the radius and later hit tests may replace the label.
                            ' The dialog opens on page 1 for the grid and page 2 for the radius.
                            If UserDoubleClick And ButtonIsLeft Then
                                Dim odfrm As FRM_SlopeOptions = New FRM_SlopeOptions(DesignSections(nSection).SlopeSR(0), nSection, 1)
                                Me.ParentForm.Invalidate()
                                DrawRoutines123()
                                UpdateGenTreeNow = True
                                UserDoubleClick = False
                                GoTo ConFinishProgramForm
                            End If
                    End Select
                    iAns = DetectSlopeRadiusPixel(DesignSections(nSection).SlopeSR, MouseCur.X, MouseCur.Y, SelectedItemChanged)
                    Select Case iAns
                        Case Is >= 0
                            Txt = "Slope search radius limits"
                            If UserDoubleClick And ButtonIsLeft Then
                                Dim odfrm As FRM_SlopeOptions = New FRM_SlopeOptions(DesignSections(nSection).SlopeSR(0), nSection, 2)
                                Me.ParentForm.Invalidate()
                                DrawRoutines123()
                                UpdateGenTreeNow = True
                                UserDoubleClick = False
                                GoTo ConFinishProgramForm
                            End If
                    End Select
                End If
ConBoringCheck:
                ' Borings are skipped when they are drawn at the side in custom line mode.
                If Not (ShowBoringOnSide And DesignSections(nSection).UseCustomLineMode) Then
                    iAns = DetectBoringPixel(Borings(DesignSections(nSection).BoringIndex), DesignSections(nSection).BoringIndex, MouseCur.X, MouseCur.Y, SelectedItemChanged)
                    Select Case iAns
                        Case -1
                        ' Only boring IDs of 1 or more count as hits. A result of 0 matches no arm
                        ' and is ignored.
                        Case Is >= 1
                            Txt = "Boring ID: " & iAns & ", " & Borings(iAns).Name
                            If ButtonIsRight Then
                                CurrentBoring = iAns
                                BoringsMenu.Show(Me, MouseCur)
                            ElseIf UserDoubleClick And ButtonIsLeft Then
                                ' The layer dialog uses the boring of nSectionCur, not of
                                ' nSection. It is placed so its centre lands on MouseCur; a
                                ' 400-pixel-wide form gets Left = X - 200.
                                Dim LyrFRM As LayerData = New LayerData(DesignSections(nSectionCur).BoringIndex, nSectionCur, True)
                                Try
                                    LyrFRM.Left = CInt(MouseCur.X - LyrFRM.Width / 2)
                                    LyrFRM.Top = CInt(MouseCur.Y - LyrFRM.Height / 2)
                                    LyrFRM.ShowDialog() : LyrFRM.Dispose()
                                Catch ex As Exception
                                End Try
                                UpdateGenTreeNow = True
                                UpdateTreeItem = 1
                                UserDoubleClick = False
                                Me.ParentForm.Invalidate()
                                DrawRoutines123()

                            End If
                    End Select
                End If
                ' A building's name is shown as the label. An empty name becomes a single space.
                Try
                    iAns = DetectBuildingsPixel(Buildings, MouseCur.X, MouseCur.Y, SelectedItemChanged)
                    Select Case iAns
                        Case Is >= 0
                            Txt = Buildings(iAns).Name
                            If Txt = "" Then Txt = " "
                            GoTo ConFinishProgramForm
                    End Select
                Catch ex As Exception
                End Try
                Try
                    iAns = -1
                    iAns = DetectUniformAreaPixel(UniformAreaSurcharges, MouseCur.X, MouseCur.Y, SelectedItemChanged)
                    Select Case iAns
                        Case Is >= 0
                            Txt = UniformAreaSurcharges(iAns).Name
                            GoTo ConFinishProgramForm
                    End Select
                Catch ex As Exception
                End Try
                ' This is reached only when no earlier branch jumped to the finish. A right-click
                ' there opens the general right-click menu.
                If ButtonIsRight Then CNTM_Right.Show(Me, MouseCur)

            End If
' Every hit that ends the search lands here. The support branch and the zoom skip land here as
' well.
ConFinishProgramForm:

            ' Panel 4 of the status bar shows the last label that was set, which may be empty or a
            ' single space.
            STB.Panels(4).Text = Txt

        Catch ex As Exception
        End Try
        ' Any dialog or menu path that set UpdateGenTreeNow causes one invalidate of the parent
        ' form here, and the flag is then cleared.
        If UpdateGenTreeNow Then
            Me.ParentForm.Invalidate()
            UpdateGenTreeNow = False
        End If

        ' The click flags are cleared on every path, including after an exception, so the next
        ' mouse move is not taken as the same click.
        UserDoubleClick = False
        ButtonIsLeft = False
        ButtonIsRight = False

    End Sub

End Class
