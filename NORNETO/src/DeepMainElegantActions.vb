Imports CBIOS4NET
Imports System.Media
Imports DEEPLL
Imports System.Drawing.Printing
Imports DevExpress
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI
Imports DEEP09.ProjectInfoModule
Imports ZedGraph
Imports DeepXcloud
Imports NORNETO.MOD_DeepAuth
Imports DEEP09.ModDeepStructure
Imports DEEP09.DEEPVIEWERDEF
Imports DEEP09.MOD_UTILITY
Imports DEEPNET.MOD_DeepNet
Imports DEEP09.EXAMINEGEO
Imports DEEP09.MOD_DEEPINP
Imports DEEP09.DEEP2CROSS


Partial Public Class DeepMainElegant
    Inherits Form

    ''' <summary>
    ''' Acts on the model-tree path in Ns for the requested ActionType. Ns(0) picks the top-level
    ''' group and the later entries pick child positions. ActionType -1 is help and 0 is add. Most
    ''' groups then use 2 for delete, 3 for activate and 4 for deactivate, but wall elements (Ns(0)
    ''' = 0, Ns(2) = 1) use 1, 2 and 3 for those. Every exception is swallowed, and every path
    ''' returns False.
    ''' </summary>
    Private Function SelectedTreeAllPath_Action(ByRef Ns() As Integer, ByRef ActionType As Integer) As Boolean
        ' Purpose: take action based on selected tree node and return to the calling program (MainDeepPopUpTreeNodeClicked) a false (thus/so the form will not be updated)
        Dim i As String
        Dim ShowSupportMemo As Boolean
        ' These integers are reused for unrelated jobs in different branches. Level4 and Level5
        ' hold item indices, stage bounds or dialog results. j holds a tree Tag index, a dialog
        ' result or a 3D group code. k holds a stage, an item index or the final loop counter.
        ' Each branch assigns what it reads, except Level1, which starts at the Integer default 0.
        Dim Level1, Level3, Level4, Level5, j, k, SPI, W_Index As Integer
        ' Found never decides the return value. It only marks state inside a branch. Some add
        ' paths pass it on to the add routine as a flag, such as AddNewFixity and
        ' AddNewSurfaceLineLoad. On those paths it is True when the target array could not be
        ' read.
        Dim Found As Boolean = False
        ' These hold the anchor point and far-end values for new items. They start at 0 and are
        ' not reset between uses. Each add path assigns the ones it passes on, apart from the few
        ' that pass a value left at its default.
        Dim Lfree, Angle, TipX, TipY As Double
        ' Holds the Type of the selected support, copied before the add. The Select below uses it
        ' to choose which add routine builds the new member.
        Dim StrutType As Integer
        ' result is never set to True anywhere in this method.
        Dim result As Boolean = False

        ' A throw that no inner Try catches jumps from anywhere in the groups to the Catch at the
        ' end. Control then goes on to the view refresh, so a half-finished action still redraws.
        ' The return value is False either way.
        Try
            ' Groups 1 and 3 do nothing, and group 2 handles borings.
            Select Case Ns(0)
                ' In this group Ns(1) is a tree position under the wall options, and Ns(2) picks
                ' the item kind. Ns(3) and Ns(4) pick the item. Kind 1 is wall elements, 2
                ' supports, 3 line loads, 4 surcharges, 5 prescribed loads and 6 moment loads.
                Case 0  ' 000 - Wall options
                    ' A negative Ns(1) skips all wall options.
                    If Ns(1) >= 0 Then
                        ' W_Index is the design section that owns tree entry Ns(1). It indexes
                        ' DesignSections for every wall-option action below.
                        W_Index = MOD_DesignSections.GetMyDSparent(DesignSections, Ns(1))
                        ' Ns(2) = 0, and any kind above 6, falls through with no change. Only the
                        ' final view refresh runs.
                        Select Case Ns(2)
                            Case 0
                            Case 1 ' Wall element
                                ' This guard only proves that Ns(2) exists. The branches below
                                ' also index Ns(3) or Ns(4), so a short path throws into whichever
                                ' Try is around that access.
                                If Ns.GetUpperBound(0) >= 2 Then
                                    ' Wall elements use the shifted numbering, with 1 for delete,
                                    ' 2 for activate and 3 for deactivate. An ActionType of 4 or
                                    ' more matches nothing here.
                                    Select Case ActionType
                                        Case -1 ' Help
                                            ' Help only sets Found. No model data changes, and the
                                            ' final refresh still runs.
                                            Found = True
                                        Case 0 ' Add wall element
                                            ' Ns is only checked for at least three entries. A
                                            ' path without Ns(3) throws here, outside any inner
                                            ' Try. The outer Catch takes it, and the views still
                                            ' refresh.
                                            If Ns(3) >= 0 Then
                                                ' The new element uses the X of wall Ns(3) and spans
                                                ' from its Top down to Top - L/2. With Top = 0 and L
                                                ' = 20, the range is 0 to -10.
                                                MOD_WallElements.AddNewWallElement(DesignSections(W_Index), Ns(3), DesignSections(W_Index).StageCur, _
                                                                                   DesignSections(W_Index).MyWall(Ns(3)).X, DesignSections(W_Index).MyWall(Ns(3)).Top, DesignSections(W_Index).MyWall(Ns(3)).Top - DesignSections(W_Index).MyWall(Ns(3)).L / 2)
                                                ' Every change to a design section's items in this
                                                ' group is followed by ExamineAllLinks on that
                                                ' section. The order is change, then re-examine,
                                                ' then tree refresh, so the tree is rebuilt from
                                                ' data that is already re-linked.
                                                MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                                ' The new element is taken to be the last entry of
                                                ' WallElements, so the upper bound gives its index.
                                                Dim wei As Integer = DesignSections(W_Index).WallElements.GetUpperBound(0)
                                                ' This form is only constructed; nothing here shows
                                                ' or disposes it.
                                                Dim FrmWallElement As New FRM_QuickWall(W_Index, wei, True, True)
                                                ' The tree refresh has its own Try, so a failure
                                                ' while redrawing neither undoes the add nor skips
                                                ' the final view refresh. Code 0 is the group code
                                                ' used for the wall options tree.
                                                Try
                                                    Update_TreeALL(TREE_ALL, False, 0, True)
                                                Catch ex As Exception

                                                End Try
                                            End If
                                        ' A delete needs a five-entry path down to the element
                                        ' node. When Ns(4) is missing, the throw stays inside this
                                        ' Try, and the tree is still refreshed below.
                                        Case 1 ' Delete wall element
                                            Try
                                                If Ns(4) >= 0 Then
                                                    k = Math.Max(0, DesignSections(W_Index).StageCur)
                                                    ' The tree position Ns(4) is not the array index.
                                                    ' The node's Tag holds the wall element index, so j
                                                    ' comes from the Tag. The lookup walks the tree with
                                                    ' W_Index at the second level.
                                                    j = TREE_ALL.Nodes.Item(Ns(0)).Nodes(W_Index).Nodes(Ns(2)).Nodes(Ns(3)).Nodes(Ns(4)).Tag
                                                    ' No and Cancel both leave the element in place.
                                                    Dim Ans As Boolean = CBool(MsgBox("Would you like to permenantly erase this wall element?", MsgBoxStyle.YesNoCancel, "Warning: Delete item?") = MsgBoxResult.Yes)
                                                    ' Ans is True only for Yes, so DeleteWallElement and
                                                    ' the link check run only after a confirmed answer.
                                                    If Ans Then
                                                        ' DeleteWallElement gets the element array, the
                                                        ' array index read from the node Tag, the section
                                                        ' itself and its index W_Index. The links are then
                                                        ' re-examined for that same section.
                                                        MOD_WallElements.DeleteWallElement(DesignSections(W_Index).WallElements, j, DesignSections(W_Index), W_Index)
                                                        MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                                    End If
                                                End If
                                            Catch ex As Exception
                                            End Try
                                            ' The tree refresh runs after every delete attempt,
                                            ' including a declined or failed one, so the tree
                                            ' always matches the data after this action.
                                            Try
                                                Update_TreeALL(TREE_ALL, False, 0, True)
                                            Catch exex As Exception
                                            End Try
                                        ' Activate and deactivate end with ExamineAllLinks but no
                                        ' Update_TreeALL. The only redraw for them is the
                                        ' refreshViews call at the end of the method.
                                        Case 2  ' Activate
                                            Try
                                                If Ns(4) >= 0 Then
                                                    k = Math.Max(DesignSections(W_Index).StageCur, 0)
                                                    j = TREE_ALL.Nodes.Item(Ns(0)).Nodes(W_Index).Nodes(Ns(2)).Nodes(Ns(3)).Nodes(Ns(4)).Tag
                                                    ' The flag changes only for the current stage; other
                                                    ' stages keep their values. Math.Max maps a negative
                                                    ' StageCur to stage 0.
                                                    DesignSections(W_Index).WallElements(j).IsActive(k) = True
                                                    MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        ' This mirrors Activate. It clears the flag at the current
                                        ' stage only, and the element's other stage flags stay as
                                        ' they were.
                                        Case 3   ' Deactivate
                                            Try
                                                If Ns(4) >= 0 Then
                                                    k = Math.Max(DesignSections(W_Index).StageCur, 0)
                                                    j = TREE_ALL.Nodes.Item(Ns(0)).Nodes(W_Index).Nodes(Ns(2)).Nodes(Ns(3)).Nodes(Ns(4)).Tag
                                                    DesignSections(W_Index).WallElements(j).IsActive(k) = False
                                                    MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                                End If
                                            Catch ex As Exception
                                            End Try
                                    End Select
                                End If
                            ' Ns(3) here is the support index itself and is used directly as the
                            ' Supports index. Wall elements, by contrast, read their index from
                            ' the node Tag.
                            Case 2
                                If Ns.GetUpperBound(0) >= 2 Then
                                    Select Case ActionType
                                        Case -1 ' Help
                                            Found = True
                                        Case 0  ' Add support: a horizontal free strut
                                            Found = False
                                            ' The Catch of this Try is the path for a section with
                                            ' no supports. Supports.GetUpperBound throws when the
                                            ' array is Nothing, and the Catch then adds a fixity
                                            ' instead of copying a template.
                                            Try
                                                ' SPI holds the last index before the add. The +1
                                                ' after the add assumes the new support was appended
                                                ' at the end, so SPI then indexes it.
                                                SPI = DesignSections(W_Index).Supports.GetUpperBound(0)
                                                ' The Type of the support at Ns(3) chooses the kind
                                                ' of the new member. Its Lfix, Lfree, Angle and
                                                ' Index give the new member's length, direction and
                                                ' template.
                                                StrutType = DesignSections(W_Index).Supports(Ns(3)).Type
                                                ' TipX is the wall's face, X plus W. With X = 0 and
                                                ' W = 1.5, TipX = 1.5 before any pile offset.
                                                TipX = DesignSections(W_Index).MyWall(0).X + DesignSections(W_Index).MyWall(0).W
                                                ' In Visual Basic, And binds tighter than Or. So the
                                                ' test reads (UsePileOffset And FixedBaseSStub) Or
                                                ' FixedBaseCantilever, and a FixedBaseCantilever
                                                ' wall gets PileOffset added whatever UsePileOffset
                                                ' holds.
                                                If DesignSections(W_Index).MyWall(0).UsePileOffset And DesignSections(W_Index).MyWall(0).WallType = WallTypeEnum.FixedBaseSStub _
                                                    Or DesignSections(W_Index).MyWall(0).WallType = WallTypeEnum.FixedBaseCantilever Then
                                                    TipX = TipX + DesignSections(W_Index).MyWall(0).PileOffset
                                                End If
                                                ' TipY is the mid-height of wall 0. With Top = 0 and
                                                ' L = 20, TipY = -10. Every new support in this
                                                ' branch starts at this height.
                                                TipY = DesignSections(W_Index).MyWall(0).Top - DesignSections(W_Index).MyWall(0).L / 2
                                                ' Lfree here holds the x coordinate of the far end
                                                ' of the new support, not a length. With TipX = 0,
                                                ' Lfix = 10, Lfree = 20 and Angle = 30°, it is 0 -
                                                ' 30 × cos(30°) ≈ -25.98.
                                                Lfree = TipX - (DesignSections(W_Index).Supports(Ns(3)).Lfix + DesignSections(W_Index).Supports(Ns(3)).Lfree) * Math.Cos(DesignSections(W_Index).Supports(Ns(3)).Angle * Math.PI / 180)
                                                ' Types 0 to 5 each call their own add routine. Any
                                                ' other Type adds nothing, yet the lines after the
                                                ' Select still run and SPI is still incremented.
                                                Select Case StrutType
                                                    Case 0 ' tieback
                                                        ' For a tieback, Angle holds the y coordinate of the
                                                        ' far end. With TipY = -15, a total length of 30 and
                                                        ' 30°, it is -15 - 30 × 0.5 = -30.
                                                        Angle = TipY - (DesignSections(W_Index).Supports(Ns(3)).Lfix + DesignSections(W_Index).Supports(Ns(3)).Lfree) * Math.Sin(DesignSections(W_Index).Supports(Ns(3)).Angle * Math.PI / 180)
                                                        With DesignSections(W_Index)
                                                            ' The template is taken from the global Tiebacks
                                                            ' list at the selected support's Index, not from the
                                                            ' Supports entry itself. Whalers and rakers use
                                                            ' Struts the same way, and slabs use Slabs.
                                                            AddNewTieback(.Supports, TipX, TipY, Lfree, Angle, .Supports(Ns(3)).Lfix, Tiebacks(.Supports(Ns(3)).Index), W_Index, 0, -1, .StageCur)
                                                        End With
                                                    Case 1 ' whaler
                                                        ' Whalers, rakers and slabs get an end elevation
                                                        ' equal to TipY, so the new member is horizontal.
                                                        Angle = TipY
                                                        With DesignSections(W_Index)
                                                            ' The strut add also receives the section's
                                                            ' UseRightWall. The raker add below is called with
                                                            ' the same arguments except that one.
                                                            AddNewStrut(.Supports, False, TipX, TipY, Lfree, Angle, .Supports(Ns(3)).Lfix, Struts(.Supports(Ns(3)).Index), W_Index, 0, .UseRightWall, .StageCur)
                                                        End With
                                                    Case 2 ' raker
                                                        Angle = TipY
                                                        AddNewRaker(DesignSections(W_Index).Supports, False, TipX, TipY, Lfree, Angle, DesignSections(W_Index).Supports(Ns(3)).Lfix, Struts(DesignSections(W_Index).Supports(Ns(3)).Index), W_Index, 0, DesignSections(W_Index).StageCur)
                                                    Case 3 ' slab
                                                        Angle = TipY
                                                        AddNewFloorSlab(DesignSections(W_Index).Supports, False, TipX, TipY, Lfree, Angle, DesignSections(W_Index).Supports(Ns(3)).Lfix, Slabs(DesignSections(W_Index).Supports(Ns(3)).Index), W_Index, DesignSections(W_Index).StageCur)
                                                    ' A fixity needs only the tip point. The far-end
                                                    ' values computed above are not passed to it.
                                                    Case 4 ' fixed base
                                                        AddNewFixity(DesignSections(W_Index).Supports, False, TipX, TipY, W_Index, DesignSections(W_Index).StageCur)
                                                    Case 5 'spring
                                                        ' The spring is placed at the tip point, and the
                                                        ' constant 1000 is passed as its value.
                                                        AddNewSpring(DesignSections(W_Index).Supports, False, TipX, TipY, 1000, W_Index, DesignSections(W_Index).StageCur)
                                                End Select

                                                Found = False
                                                ' After the increment, SPI is the old upper bound
                                                ' plus one. With three supports (upper bound 2), SPI
                                                ' becomes 3, the index the edit form opens on.
                                                SPI += 1
                                            Catch
                                                ' SPI goes from -1 to 0 after the fixity is added,
                                                ' so the edit form below opens on support 0.
                                                SPI = -1
                                                ' Found = True is the flag handed to AddNewFixity on
                                                ' this path. The normal fixed-base add above passes
                                                ' False.
                                                Found = True
                                                ' TipX and TipY are worked out again here, because
                                                ' the throw may have come before they were set
                                                ' above.
                                                TipX = DesignSections(W_Index).MyWall(0).X + DesignSections(W_Index).MyWall(0).W
                                                If DesignSections(W_Index).MyWall(0).UsePileOffset And DesignSections(W_Index).MyWall(0).WallType = WallTypeEnum.FixedBaseSStub _
                                                    Or DesignSections(W_Index).MyWall(0).WallType = WallTypeEnum.FixedBaseCantilever Then
                                                    TipX = TipX + DesignSections(W_Index).MyWall(0).PileOffset
                                                End If
                                                TipY = DesignSections(W_Index).MyWall(0).Top - DesignSections(W_Index).MyWall(0).L / 2
                                                ' When AddNewFixity throws as well, SPI stays -1,
                                                ' and the edit form below is still built with that
                                                ' index.
                                                Try
                                                    AddNewFixity(DesignSections(W_Index).Supports, Found, TipX, TipY, W_Index, DesignSections(W_Index).StageCur)
                                                    SPI += +1
                                                Catch
                                                End Try
                                            End Try
                                            ' Links are re-examined whether or not the add
                                            ' succeeded, and before the edit form is built.
                                            MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                            ' ShowSupportMemo is never assigned in this method, so
                                            ' it is passed as False.
                                            Dim FRM_Struts As New FRM_ModSupport(SPI, DesignSections(W_Index).StageCur, W_Index, ShowSupportMemo)
                                            ' Dispose runs on the support form as soon as its
                                            ' constructor returns. It sits in its own Try so that
                                            ' a failure there cannot skip the tree refresh.
                                            Try
                                                FRM_Struts.Dispose()  ' Be care full: this one created an endless loop because (sometimes) the FRM_ModTieback forces the main form to be in focus and then re-activated the selection sequence (which called this part again.
                                            Catch
                                            End Try
                                            Try
                                                Update_TreeALL(TREE_ALL, False, 0, True)
                                            Catch
                                            End Try
                                        ' Deleting uses Ns(3) as the support index, and the
                                        ' message shows the index and its rounded elevation before
                                        ' anything is erased.
                                        Case 2  ' Delete item
                                            Try
                                                If Ns(3) >= 0 Then
                                                    ' k only carries the support index into the message
                                                    ' text. The erase call below reads Ns(3) again.
                                                    k = Ns(3)
                                                    ' The support's Z is rounded to 2 decimals in the
                                                    ' message.
                                                    i = "This action will permanently erase support: " & k & " at elevation " & Math.Round(DesignSections(W_Index).Supports(Ns(3)).Z, 2) & vbNewLine
                                                    i = i & "Would you like to proceed?"
                                                    ' j is reused to hold the dialog result; only Yes
                                                    ' goes on to erase.
                                                    j = CInt(MsgBox(i, MsgBoxStyle.YesNoCancel, "Trench: Warning"))
                                                    If j = MsgBoxResult.Yes Then
                                                        ' Erase_Support is given the index, the section's
                                                        ' Supports array and the section itself, with True
                                                        ' as its last argument. The links are re-examined
                                                        ' only after a confirmed erase.
                                                        Erase_Support(Ns(3), DesignSections(W_Index).Supports, DesignSections(W_Index), True)
                                                        MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                                    End If
                                                End If
                                            Catch
                                            End Try
                                            Try
                                                Update_TreeALL(TREE_ALL, False, 0, True)
                                            Catch
                                            End Try
                                        ' The flag is set at Math.Max(StageCur, 0) on the support
                                        ' at Ns(3). A Supports array that is too short throws
                                        ' inside this Try, and nothing changes.
                                        Case 3  ' Activate
                                            Try
                                                If Ns(3) >= 0 Then
                                                    k = Math.Max(DesignSections(W_Index).StageCur, 0)
                                                    DesignSections(W_Index).Supports(Ns(3)).IsActive(k) = True
                                                    MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        Case 4   ' Deactivate
                                            Try
                                                If Ns(3) >= 0 Then
                                                    k = Math.Max(DesignSections(W_Index).StageCur, 0)
                                                    DesignSections(W_Index).Supports(Ns(3)).IsActive(k) = False
                                                    MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        ' This delete case and the edit case 1 for supports take
                                        ' no action.
                                        Case 5 ' Delete item
                                    End Select
                                End If
                            ' Unlike the two kinds above, line loads have no check on the length
                            ' of Ns. A path too short for Ns(3) throws inside the inner Try of
                            ' delete, activate or deactivate.
                            Case 3
                                Select Case ActionType
                                    Case -1 ' Help
                                        Found = True
                                    ' The add runs in order: probe the array, add, re-read the
                                    ' index, re-link, open the edit form, then refresh the tree.
                                    Case 0  ' Add one line load
                                        Found = False
                                        Try
                                            ' Found marks an unallocated LineLoads array
                                            ' (GetUpperBound throws on Nothing). It is passed on
                                            ' so the add can create the array.
                                            k = DesignSections(W_Index).LineLoads.GetUpperBound(0)
                                            Found = False
                                        Catch
                                            Found = True
                                            k = -1
                                        End Try
                                        Try
                                            ' The load sits midway between ProjectInfo.Left and
                                            ' the wall. With Left = -50 and wall X = 0, TipX =
                                            ' -25.
                                            TipX = 0.5 * (DesignSections(W_Index).ProjectInfo.Left + DesignSections(W_Index).MyWall(0).X)
                                            ' The line load goes at the wall's Top elevation,
                                            ' which is the ground level that TipY uses here.
                                            TipY = DesignSections(W_Index).MyWall(0).Top
                                            AddNewSurfaceLineLoad(DesignSections(W_Index).LineLoads, Found, TipX, TipY, 1, 0, W_Index)
                                            ' k is re-read after the add. If the add throws, k
                                            ' keeps its earlier value, so the form opens on the
                                            ' last existing load, or not at all when k is -1.
                                            k = DesignSections(W_Index).LineLoads.GetUpperBound(0)
                                            MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                        Catch
                                        End Try
                                        ' The edit form opens only for a valid index. After a
                                        ' successful add, k is the new load's index.
                                        If k >= 0 Then
                                            Dim FRM_LineLoad As New FRM_EditLineLoad(k, DesignSections(W_Index).StageCur, W_Index)
                                            Try
                                                ' The line load form is released as soon as it is
                                                ' constructed.
                                                FRM_LineLoad.Dispose()
                                            Catch
                                            End Try
                                        End If
                                        Try
                                            Update_TreeALL(TREE_ALL, False, 0, True)
                                        Catch
                                        End Try
                                    ' Editing a line load takes no action here; the case exists so
                                    ' ActionType 1 matches.
                                    Case 1 ' edit item
                                    Case 2    ' Delete one line load
                                        Try
                                            If Ns(3) >= 0 Then
                                                ' k carries the load index into the message text.
                                                ' The erase itself reads Ns(3).
                                                k = Ns(3)
                                                i = "This action will permanently erase line load: " & k & vbNewLine
                                                i = i & "Would you like to proceed?"
                                                ' Only Yes erases; No and Cancel both keep the load.
                                                j = CInt(MsgBox(i, MsgBoxStyle.YesNoCancel, "Trench: Warning"))
                                                If j = MsgBoxResult.Yes Then
                                                    ' Erase_LineLoad gets only the index and the array.
                                                    ' ExamineAllLinks then runs for the section.
                                                    Erase_LineLoad(Ns(3), DesignSections(W_Index).LineLoads)
                                                    MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                                End If
                                            End If
                                        Catch
                                        End Try
                                        Try
                                            Update_TreeALL(TREE_ALL, False, 0, True)
                                        Catch
                                        End Try
                                    ' The flag is set at stage Math.Max(StageCur, 0) of the load
                                    ' at Ns(3). An index out of range is swallowed by the Try.
                                    Case 3 ' Activate linear load
                                        Try
                                            If Ns(3) >= 0 Then
                                                k = Math.Max(DesignSections(W_Index).StageCur, 0)
                                                DesignSections(W_Index).LineLoads(Ns(3)).IsActive(k) = True
                                                MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                            End If
                                        Catch
                                        End Try
                                    Case 4 ' Deactivate linear load
                                        Try
                                            If Ns(3) >= 0 Then
                                                k = Math.Max(DesignSections(W_Index).StageCur, 0)
                                                DesignSections(W_Index).LineLoads(Ns(3)).IsActive(k) = False
                                                MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                            End If
                                        Catch
                                        End Try
                                    Case 5
                                End Select
                            Case 4
                                Select Case ActionType
                                    Case -1 ' Help
                                        Found = True
                                    ' Unlike line loads, the surcharge add does not pass Found to
                                    ' AddNewSurfaceSurcharge.
                                    Case 0 ' Add surcharge load
                                        Found = False
                                        Try
                                            ' k is -1 when Surcharges is Nothing, because
                                            ' GetUpperBound throws into the Catch.
                                            k = DesignSections(W_Index).Surcharges.GetUpperBound(0)
                                        Catch
                                            k = -1
                                        End Try
                                        Try
                                            ' The strip starts at the first point of stage 0's
                                            ' left surface. A stage 0 without a SurfaceL array
                                            ' throws here, and the surcharge is not added.
                                            TipX = DesignSections(W_Index).Stages(0).SurfaceL(0).X
                                            TipY = DesignSections(W_Index).MyWall(0).Top
                                            ' Lfree is the wall X, the far end of a strip that
                                            ' starts at the left surface point TipX. Angle has not
                                            ' been assigned on this path, so 0 is passed.
                                            Lfree = DesignSections(W_Index).MyWall(0).X
                                            ' most likely the problem here is when it renders, it will try to access stage 1 which is not there
                                            AddNewSurfaceSurcharge(DesignSections(W_Index).Surcharges, TipX, TipY, Lfree, Angle, 1.0F, 0.0F, W_Index)

                                            k = DesignSections(W_Index).LineLoads.GetUpperBound(0)
                                            MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                        Catch ex As Exception
                                        End Try
                                        ' The surcharge form's index comes from the path, not from
                                        ' k. This check always holds on this branch, because Ns(2)
                                        ' was already read to get here.
                                        If Ns.GetUpperBound(0) >= 2 Then
                                            Try
                                                ' Modest trial to correct the problem described above:
                                                If Ns.GetUpperBound(0) = 2 Then
                                                    k = 0
                                                Else
                                                    ' On a deeper path the form opens one past the
                                                    ' selected item. With Ns = {0, 1, 4, 2}, k = 3.
                                                    k = Ns(3) + 1
                                                End If
                                                ' The form is built and disposed inside this Try. An
                                                ' index the form rejects goes no further than the
                                                ' Catch below.
                                                Dim FRMsurfaceload As New FRM_EditSurfaceLoad(k, DesignSections(W_Index).StageCur, W_Index)
                                                Try
                                                    FRMsurfaceload.Dispose()
                                                Catch
                                                End Try
                                            Catch
                                            End Try
                                        End If
                                        Try
                                            Update_TreeALL(TREE_ALL, False, 0, True)
                                        Catch
                                        End Try
                                    ' Editing a surcharge takes no action here.
                                    Case 1 ' Edit surcharge
                                    Case 2 ' Delete surcharge
                                        Try
                                            If Ns(3) >= 0 Then
                                                k = Ns(3)
                                                i = "This action will permanently erase surcharge load: " & k & vbNewLine
                                                i = i & "Would you like to proceed?"
                                                j = CInt(MsgBox(i, MsgBoxStyle.YesNoCancel, "Trench: Warning"))
                                                If j = MsgBoxResult.Yes Then
                                                    ' Erase_Surcharge gets only the index and the array.
                                                    ' Only a Yes answer reaches it.
                                                    Erase_Surcharge(Ns(3), DesignSections(W_Index).Surcharges)
                                                    MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                                End If
                                            End If
                                        Catch
                                        End Try
                                        Try
                                            Update_TreeALL(TREE_ALL, False, 0, True)
                                        Catch
                                        End Try
                                    ' The flag is set at stage Math.Max(StageCur, 0) of the
                                    ' surcharge at Ns(3). An index out of range is swallowed by
                                    ' the Try.
                                    Case 3 ' Activate surcharge
                                        Try
                                            If Ns(3) >= 0 Then
                                                k = Math.Max(DesignSections(W_Index).StageCur, 0)
                                                DesignSections(W_Index).Surcharges(Ns(3)).IsActive(k) = True
                                                MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                            End If
                                        Catch
                                        End Try
                                    Case 4 ' deactivate surcharge
                                        Try
                                            If Ns(3) >= 0 Then
                                                k = Math.Max(DesignSections(W_Index).StageCur, 0)
                                                DesignSections(W_Index).Surcharges(Ns(3)).IsActive(k) = False
                                                MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                            End If
                                        Catch
                                        End Try
                                End Select
                            Case 5
                                Select Case ActionType
                                    Case -1 ' Help
                                        Found = True
                                    ' For prescribed loads, Found records whether the array
                                    ' exists. The add below is called with fixed numbers and does
                                    ' not read Found.
                                    Case 0  ' Add one prescribed loads
                                        Found = False
                                        Try
                                            ' k is -1 when PrescribedLoads is Nothing.
                                            k = DesignSections(W_Index).PrescribedLoads.GetUpperBound(0)
                                            Found = False
                                        Catch
                                            Found = True
                                            k = -1
                                        End Try
                                        Try
                                            ' The prescribed load is placed at half the wall
                                            ' length below Top and at half the wall width from X.
                                            ' With X = 0 and W = 2, TipX = 1.
                                            TipY = DesignSections(W_Index).MyWall(0).Top - DesignSections(W_Index).MyWall(0).L / 2
                                            TipX = DesignSections(W_Index).MyWall(0).X + DesignSections(W_Index).MyWall(0).W / 2
                                            ' The current stage and the last stage index are both
                                            ' passed, so the add sees the full stage range.
                                            MOD_PrescribedConditions.Add_PrescribedLoad(DesignSections(W_Index).PrescribedLoads, 0, TipX, 0, TipY, 0, 1, DesignSections(W_Index).StageCur, DesignSections(W_Index).Stages.GetUpperBound(0))

                                            ' k is re-read only after a successful add. If the add
                                            ' throws, k stays at the earlier upper bound, or at
                                            ' -1.
                                            k = DesignSections(W_Index).PrescribedLoads.GetUpperBound(0)
                                        Catch

                                        End Try
                                        ' Links are re-examined even when the add threw.
                                        MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                        If k >= 0 Then
                                            ' FRM_Prescribed is constructed with the new index,
                                            ' the current stage, two zeros and the section. No
                                            ' Dispose follows it here.
                                            Dim FRM_Prescribed As New FRM_Prescribed(k, DesignSections(W_Index).StageCur, 0, 0, W_Index)
                                            ' Currently, activated from the property grid under the tree
                                        End If
                                        Try
                                            Update_TreeALL(TREE_ALL, False, 0, True)
                                        Catch
                                        End Try
                                    ' Editing a prescribed load takes no action here.
                                    Case 1 ' edit item
                                    Case 2    ' Delete one prescribed condition
                                        Try
                                            If Ns(3) >= 0 Then
                                                k = Ns(3)
                                                i = "This action will permanently erase prescribed condition: " & k & vbNewLine
                                                i = i & "Would you like to proceed?"
                                                j = CInt(MsgBox(i, MsgBoxStyle.YesNoCancel, "Trench: Warning"))
                                                If j = MsgBoxResult.Yes Then
                                                    ' Here the delete passes k, which equals Ns(3), to
                                                    ' Delete_PrescribedLoad together with the array.
                                                    MOD_PrescribedConditions.Delete_PrescribedLoad(DesignSections(W_Index).PrescribedLoads, k)
                                                    MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                                End If
                                            End If
                                        Catch
                                        End Try
                                        Try
                                            Update_TreeALL(TREE_ALL, False, 0, True)
                                        Catch
                                        End Try
                                    ' The flag is set at stage Math.Max(StageCur, 0) of the
                                    ' prescribed load at Ns(3).
                                    Case 3 ' Activate prescribed load
                                        Try
                                            If Ns(3) >= 0 Then
                                                k = Math.Max(DesignSections(W_Index).StageCur, 0)
                                                DesignSections(W_Index).PrescribedLoads(Ns(3)).IsActive(k) = True
                                                MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                            End If
                                        Catch
                                        End Try
                                    Case 4 ' Deactivate prescribed load
                                        Try
                                            If Ns(3) >= 0 Then
                                                k = Math.Max(DesignSections(W_Index).StageCur, 0)
                                                DesignSections(W_Index).PrescribedLoads(Ns(3)).IsActive(k) = False
                                                MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                            End If
                                        Catch
                                        End Try

                                End Select
                            Case 6
                                Select Case ActionType
                                    Case -1 ' Help
                                        Found = True
                                    ' A moment load is placed at the wall's mid-height. The array
                                    ' is probed first, so the first load is built directly and
                                    ' later loads are added through element 0.
                                    Case 0  ' Add one moment load
                                        Found = False
                                        Try
                                            ' When MomentLoads is Nothing, the Catch sets Found to
                                            ' True. That takes the branch below which builds
                                            ' element 0 by hand.
                                            k = DesignSections(W_Index).MomentLoads.GetUpperBound(0)
                                        Catch
                                            Found = True
                                            k = -1
                                        End Try
                                        Try
                                            TipX = DesignSections(W_Index).Stages(0).SurfaceL(0).X
                                            TipY = DesignSections(W_Index).MyWall(0).Top - DesignSections(W_Index).MyWall(0).L / 2
                                            ' This overwrite leaves TipX at the wall X, and
                                            ' AddMomentLoad below is passed 0, not TipX.
                                            TipX = DesignSections(W_Index).MyWall(0).X
                                            ' An array that is allocated but empty does not throw
                                            ' above, so Found stays False. MomentLoads(0) then
                                            ' throws, k stays -1 and no form opens.
                                            If Not Found Then
                                                ' AddMomentLoad is called through element 0 and
                                                ' receives the whole array, so element 0 must exist.
                                                DesignSections(W_Index).MomentLoads(0).AddMomentLoad(DesignSections(W_Index).MomentLoads, DesignSections(W_Index).StageCur, 0, TipY, DesignSections(W_Index).MyWall(0))
                                            Else
                                                ' ReDim Preserve on a Nothing array creates a
                                                ' one-element array for the first moment load.
                                                ReDim Preserve DesignSections(W_Index).MomentLoads(0)
                                                ' The first moment load is named "Moment 0". It
                                                ' receives the current stage, the last stage index,
                                                ' 0, TipY and wall 0.
                                                DesignSections(W_Index).MomentLoads(0) = New MOD_PARATIE.MomentLoad("Moment 0", DesignSections(W_Index).StageCur, DesignSections(W_Index).Stages.GetUpperBound(0), 0, TipY, DesignSections(W_Index).MyWall(0))
                                            End If
                                            ' After either path, k is the last moment load index,
                                            ' so the form opens on the load just added.
                                            k = DesignSections(W_Index).MomentLoads.GetUpperBound(0)
                                        Catch

                                        End Try
                                        ' FRM_MomentLoad is only constructed with the index, stage
                                        ' and section. Nothing here disposes it.
                                        If k >= 0 Then
                                            Dim FRM_MomentLoad As New FRM_MomentLoad(k, DesignSections(W_Index).StageCur, W_Index)
                                        End If
                                        Try
                                            Update_TreeALL(TREE_ALL, False, 0, True)
                                        Catch
                                        End Try
                                    Case 2 ' Delete momen load
                                        Try
                                            If Ns(3) >= 0 Then
                                                k = Ns(3)
                                                i = "This action will permanently erase moment load: " & k & vbNewLine
                                                i = i & "Would you like to proceed?"
                                                j = CInt(MsgBox(i, MsgBoxStyle.YesNoCancel, "Trench: Warning"))
                                                If j = MsgBoxResult.Yes Then
                                                    ' Like the add, the delete runs through element 0
                                                    ' and receives the whole array and the index k. So
                                                    ' element 0 must exist even when k points elsewhere.
                                                    DesignSections(W_Index).MomentLoads(0).DeleteMomentLoad(DesignSections(W_Index).MomentLoads, k)
                                                    MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                                End If
                                            End If
                                        Catch

                                        End Try
                                        Try
                                            Update_TreeALL(TREE_ALL, False, 0, True)
                                        Catch
                                        End Try

                                    ' The flag is set at stage Math.Max(StageCur, 0) of the moment
                                    ' load at Ns(3), with a link check after it.
                                    Case 3
                                        Try
                                            If Ns(3) >= 0 Then
                                                k = Math.Max(DesignSections(W_Index).StageCur, 0)
                                                DesignSections(W_Index).MomentLoads(Ns(3)).IsActive(k) = True
                                                MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                            End If
                                        Catch

                                        End Try
                                    ' This mirrors the activate case: it clears the flag at the
                                    ' current stage and then re-examines the links.
                                    Case 4
                                        Try
                                            If Ns(3) >= 0 Then
                                                k = Math.Max(DesignSections(W_Index).StageCur, 0)
                                                DesignSections(W_Index).MomentLoads(Ns(3)).IsActive(k) = False
                                                MOD_DesignSections.ExamineAllLinks(W_Index, DesignSections)
                                            End If
                                        Catch

                                        End Try
                                End Select
                        End Select
                    End If
                ' result is already False, so this group changes nothing but still reaches the
                ' final refresh.
                Case 1  ' 1 - Bracings
                    result = False
                ' In the borings group, only help and add do anything. Edit, delete, activate and
                ' deactivate are empty cases.
                Case 2  ' where the two levels are specified right away (instead of the tree double click)

                    Select Case ActionType
                        Case -1 ' Help
                            Found = True
                        Case 0      ' Add new boring (as two child nodes have been selected)
                            ' A header-only path (one entry) adds nothing.
                            If Ns.GetUpperBound(0) > 0 Then
                                ' The layer form gets the selected child index plus one.
                                Level5 = Ns(1) + 1
                                ' LayerData receives the selected child position plus one and the
                                ' current design section index nDesignSection. Nothing in the path
                                ' names the section.
                                Dim FRM_Layers As New LayerData(Level5, nDesignSection, False)
                                Try
                                    FRM_Layers.Dispose()
                                Catch

                                End Try
                                Try
                                    ' This tree refresh passes group code 1, and the boring list
                                    ' is rebuilt after it.
                                    Update_TreeALL(TREE_ALL, False, 1, True)
                                Catch

                                End Try
                                Try
                                    ' BoringIndex counts from 1 and the list counts from 0. A
                                    ' section with BoringIndex 3 selects list entry 2.
                                    Level4 = DesignSections(nDesignSection).BoringIndex - 1
                                    ' Found that this update was added to solve some issue with the boring list not being updated.
                                    ' Doing it improperly forced the boring list number to become unnecessarily rified 
                                    Update_BoringListElegant(ListBoringDS, Borings)
                                    ' The selection is set only after Update_BoringListElegant has
                                    ' refilled the list, so the index refers to the rebuilt
                                    ' entries.
                                    ListBoringDS.SelectedIndex = Level4
                                Catch

                                End Try
                            End If
                        Case 1 ' Edit item
                        Case 2 ' Delete item
                        Case 3 ' Activate
                        Case 4 ' Deactivate
                    End Select
                ' Group 3 takes no action for any ActionType.
                Case 3
                Case 4  ' Wall sections
                    Select Case ActionType
                        Case -1 ' Help
                            Found = True
                        Case 0 ' Add section
                            ' This holds for any non-empty Ns, so even the header path adds a
                            ' section.
                            If Ns.GetUpperBound(0) >= 0 Then
                                Try
                                    ' Add_WallSection receives only the global WallSections array.
                                    ' It is not tied to any design section here.
                                    Add_WallSection(WallSections)
                                Catch ex As Exception
                                End Try
                            End If
                        Case 1
                            ' Edit section
                        Case 2
                            ' Delete section
                            Try
                                ' A delete runs only on a section node (exactly two entries),
                                ' never on the header.
                                If Ns.GetUpperBound(0) = 1 Then
                                    Dim ReallyDelete As Boolean = CBool(MsgBox("Do you really want to permenantly erase this wall section?", MsgBoxStyle.YesNoCancel, "Warning: Erase section?") = MsgBoxResult.Yes)
                                    If ReallyDelete Then
                                        ' Delete_WallSection gets WallSections, DesignSections and
                                        ' the selected position Ns(1). Only a Yes answer reaches
                                        ' it.
                                        Delete_WallSection(WallSections, DesignSections, Ns(1))
                                    End If
                                End If

                            Catch ex As Exception
                            End Try
                        Case 3 ' Activate
                        Case 4 ' Deactivate
                        Case 5
                    End Select
                    Try
                        ' This refresh runs after every wall-section action, including help.
                        Update_TreeALL(TREE_ALL, False, 22, True)
                    Catch
                    End Try
                ' This group edits the global support tables, not a design section's placed
                ' supports. Ns(1) picks the table: 0 tiebacks, 1 struts, 2 slabs, 3 helical
                ' anchors, 4 wale sections, 5 no action, 6 concrete lagging.
                Case 5 ' Supports
                    Select Case ActionType
                        Case -1 ' Help
                            Found = True
                        Case 0  ' Add new tiebacks
                            If Ns.GetUpperBound(0) >= 0 Then
                                Select Case Ns(1)
                                    Case 0  ' Tieback
                                        ' The new entry is seeded from the current last entry by
                                        ' assignment, renamed, and then indexed by k. A Nothing or
                                        ' empty Tiebacks array throws before the ReDim or at
                                        ' Tiebacks(k). That happens outside any inner Try, so the
                                        ' outer Catch ends the action. The same holds for the
                                        ' struts, slabs and wales below.
                                        k = Tiebacks.GetUpperBound(0)
                                        ' ReDim Preserve keeps every existing entry and adds one
                                        ' slot at k + 1, which is then filled from entry k.
                                        ReDim Preserve Tiebacks(k + 1)
                                        Tiebacks(k + 1) = Tiebacks(k)
                                        Tiebacks(k + 1).Name = "New tieback " & CStr(k + 1)
                                        k += 1
                                        ' Ns(1) is 0 in this branch.
                                        Dim FRM_Tiebacks As New FRM_Tiebacks(Ns(1), nDesignSection, Math.Max(0, k))
                                        Try
                                            FRM_Tiebacks.Dispose()
                                        Catch
                                        End Try
                                        Try
                                            ' Each table refreshes its own tree group: 3 for
                                            ' tiebacks, 4 struts, 5 slabs, 31 helicals, 6 wales
                                            ' and 29 concrete lagging.
                                            Update_TreeALL(TREE_ALL, False, 3, True)
                                        Catch
                                        End Try
                                    Case 1 ' whaler
                                        ' Struts follow the same pattern as tiebacks: grow by one,
                                        ' fill from the last entry, rename, then open the form on
                                        ' the new index.
                                        k = Struts.GetUpperBound(0)
                                        ReDim Preserve Struts(k + 1)
                                        Struts(k + 1) = Struts(k)
                                        Struts(k + 1).Name = "New strut " & CStr(k + 1)
                                        k += 1
                                        ' FRM_Struts takes only the new index, with no design
                                        ' section argument.
                                        Dim FRM_Struts As New FRM_Struts(Math.Max(0, k))
                                        Try
                                            FRM_Struts.Dispose()
                                        Catch
                                        End Try
                                        Try
                                            Update_TreeALL(TREE_ALL, False, 4, True)
                                        Catch
                                        End Try
                                    Case 2 ' slabs
                                        ' Slabs follow the same grow, fill and rename steps. A
                                        ' Nothing array throws before the ReDim, and the outer
                                        ' Catch ends the action.
                                        k = Slabs.GetUpperBound(0)
                                        ReDim Preserve Slabs(k + 1)
                                        Slabs(k + 1) = Slabs(k)
                                        Slabs(k + 1).Name = "New slab " & CStr(k + 1)
                                        k += 1
                                        ' The last argument False selects slab editing. The
                                        ' concrete lagging branch passes True to the same form.
                                        Dim FRM_Slabs As New FRM_Slabs(nDesignSection, Math.Max(0, k), False)
                                        Try
                                            FRM_Slabs.Dispose()
                                        Catch
                                        End Try
                                        Try
                                            Update_TreeALL(TREE_ALL, False, 5, True)
                                        Catch
                                        End Try
                                    Case 3 ' improved helicals
                                        ' Helical anchors grow by one slot, filled by a new
                                        ' Helical_Anchor that Copy then fills from entry k.
                                        k = HelicalAnchors.GetUpperBound(0)
                                        ReDim Preserve HelicalAnchors(k + 1)
                                        ' A fresh Helical_Anchor is created before Copy, so the
                                        ' new slot is not Nothing when Copy runs.
                                        HelicalAnchors(k + 1) = New Helical_Anchor
                                        HelicalAnchors(k).Copy(HelicalAnchors(k), HelicalAnchors(k + 1))
                                        HelicalAnchors(k + 1).Name = "New helical " & CStr(k + 1)
                                        k += 1
                                        ' The helical form gets the new index and the current
                                        ' design section.
                                        Dim FRM_Helicals As New FRM_Helical(k, nDesignSection)
                                        Try
                                            FRM_Helicals.Dispose()
                                        Catch
                                        End Try
                                        Try
                                            Update_TreeALL(TREE_ALL, False, 31, True)
                                        Catch
                                        End Try
                                    Case 4 ' Wales
                                        ' Wale sections use the same grow, fill and rename steps
                                        ' as the other tables.
                                        k = WaleSections.GetUpperBound(0)
                                        ReDim Preserve WaleSections(k + 1)
                                        WaleSections(k + 1) = WaleSections(k)
                                        WaleSections(k + 1).Name = "New Wale Section " & CStr(k + 1)
                                        k += 1
                                        ' After the increment, Level4 equals k, the index of the
                                        ' new wale section.
                                        Level4 = WaleSections.GetUpperBound(0)
                                        Dim FRM_WaleSections As New FRM_WaleSections(Level4)
                                        Try
                                            FRM_WaleSections.Dispose()
                                        Catch
                                        End Try
                                        Try
                                            Update_TreeALL(TREE_ALL, False, 6, True)
                                        Catch
                                        End Try
                                    Case 5 ' secant segments
                                    ' There are no support implemented

                                    Case 6
                                        ' Concrete lagging sections live in MOD_Lagging. A Nothing
                                        ' or empty array throws here, outside any inner Try.
                                        k = MOD_Lagging.ConcreteLaggingSections.GetUpperBound(0)
                                        ReDim Preserve MOD_Lagging.ConcreteLaggingSections(k + 1)
                                        ' The new lagging entry is built with a name first and
                                        ' then passed to Copy. Its MySlab.Name is set last, so
                                        ' that name comes from this line.
                                        MOD_Lagging.ConcreteLaggingSections(k + 1) = New ConcreteLagging("Concrete lag " & CStr(k + 1))
                                        MOD_Lagging.ConcreteLaggingSections(k + 1).Copy(MOD_Lagging.ConcreteLaggingSections(k + 1), MOD_Lagging.ConcreteLaggingSections(k))
                                        MOD_Lagging.ConcreteLaggingSections(k + 1).MySlab.Name = "New concrete lag" & CStr(k + 1)
                                        k += 1
                                        Dim FRM_Slabs As New FRM_Slabs(nDesignSection, Math.Max(0, k), True) ' Yes, this is using the Slab interface 
                                        Try
                                            FRM_Slabs.Dispose()
                                        Catch
                                        End Try
                                        Try
                                            Update_TreeALL(TREE_ALL, False, 29, True)
                                        Catch
                                        End Try
                                End Select
                            End If
                        Case 1  ' Edit item
                        Case 2  ' Delete item
                        Case 3 ' Activate
                        Case 4 ' Deactivate
                        Case 5
                    End Select
                ' Footings are one global array, but placement uses the design section
                ' nDesignSection for stages, wall and current stage.
                Case 6  ' 6 - Footings
                    Select Case ActionType
                        Case -1 ' Help
                            Found = True
                        Case 0 ' Add footing
                            ' Level5 is the last design section index, and it bounds the loop that
                            ' follows.
                            Level5 = DesignSections.GetUpperBound(0)
                            Level4 = 0

                            ' Level1 ends as the largest stage upper bound over all design
                            ' sections, and never below 0. For sections with 3 and 5 stages, it is
                            ' 4.
                            Do While Level4 <= Level5
                                Level1 = Math.Max(Level1, DesignSections(Level4).Stages.GetUpperBound(0))
                                Level4 += 1
                            Loop
                            ' The footing sits midway between the start of the left surface and
                            ' the wall. With SurfaceL(0).X = -40 and wall X = 0, TipX = -20.
                            TipX = 0.5 * (DesignSections(nDesignSection).Stages(0).SurfaceL(0).X + DesignSections(nDesignSection).MyWall(0).X)
                            Try
                                ' When Footings is Nothing, GetUpperBound throws here. The Catch
                                ' below then rebuilds the footing as index 0.
                                Level4 = Footings.GetUpperBound(0)
                                Level4 += 1
                                ' ReDim Preserve adds exactly one slot, at Level4, which is the
                                ' old upper bound plus one.
                                ReDim Preserve Footings(Level4)
                                ' TipY is the ground elevation at TipX for the current stage. A
                                ' negative StageCur makes the Stages index throw.
                                TipY = Y_Surface(DesignSections(nDesignSection).StageCur, TipX, DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur), DesignSections(nDesignSection).MyWall(0))
                                ' Default_Footing fills the new slot. It receives Level1, the
                                ' largest stage bound over all sections, so the footing's stage
                                ' data can cover the section with the most stages.
                                Default_Footing(TipX, TipY, Footings(Level4), Level4, DesignSections(nDesignSection).StageCur, DesignSections(nDesignSection).Stages, _
                                            DesignSections(nDesignSection).MyInfo.UnitSystem, DesignSections(nDesignSection).MyWall(0), Level1)
                                ' y is set again after Default_Footing so the footing keeps the
                                ' computed surface elevation.
                                Footings(Level4).y = TipY
                                ' Level5 is reused here to hold the last footing index, which the
                                ' edit form uses below.
                                Level5 = Footings.GetUpperBound(0)
                            Catch
                                ' This runs when Footings is Nothing or anything above throws. The
                                ' footing is then built as index 0.
                                ReDim Preserve Footings(0)
                                Level4 = 0
                                TipY = Y_Surface(DesignSections(nDesignSection).StageCur, TipX, DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur), DesignSections(nDesignSection).MyWall(0))
                                Default_Footing(TipX, TipY, Footings(Level4), Level4, DesignSections(nDesignSection).StageCur, DesignSections(nDesignSection).Stages, _
                                            DesignSections(nDesignSection).MyInfo.UnitSystem, DesignSections(nDesignSection).MyWall(0), Level1)
                                Footings(Level4).y = TipY
                                Level5 = Footings.GetUpperBound(0)
                            End Try
                            ' The form opens on Level5, the last footing index.
                            If Ns.GetUpperBound(0) >= 0 And Footings.GetUpperBound(0) >= 0 Then
                                ' FRM_Footing gets the footing index, the project's unit system,
                                ' the current stage and the section. Nothing here disposes it.
                                Dim FRM_Footing As New FRM_Footing(1, Level5, MODprojectInfo.GeneralInfo.UnitSystem, DesignSections(nDesignSection).StageCur, False, 0, 0, 0, nDesignSection)
                            End If
                            ' This Try has an empty body and does nothing.
                            Try

                            Catch
                            End Try
                            Try
                                ' The footing tree group refreshes with code 7, both after an add
                                ' and after a delete.
                                Update_TreeALL(TREE_ALL, False, 7, True)
                            Catch

                            End Try
                        Case 1
                        ' Ns(1) is taken as the footing's index in the global Footings array.
                        Case 2  ' Delete footing
                            Try
                                Level5 = Footings.GetUpperBound(0)
                                If Ns(1) >= 0 Then
                                    Level5 = Ns(1)
                                    ' Ns(1) is the footing index itself, and the confirmation
                                    ' shows its name.
                                    i = "This action will permanently erase footing: " & Level5 & " named: " & Footings(Level5).Name & vbNewLine
                                    i = i & "Would you like to proceed?"
                                    ' Level4 is reused to hold the dialog result, and only Yes
                                    ' leads to EraseFooting.
                                    Level4 = CInt(MsgBox(i, MsgBoxStyle.YesNoCancel, "Trench: Warning"))
                                    If Level4 = MsgBoxResult.Yes Then
                                        ' Footings are global; the stages, wall and stage used
                                        ' come from nDesignSection, not from the tree path.
                                        EraseFooting(Footings, Level5, DesignSections(nDesignSection).Stages, DesignSections(nDesignSection).MyWall(0), DesignSections(nDesignSection).StageCur)
                                    End If
                                End If

                            Catch
                            End Try
                            Try
                                Update_TreeALL(TREE_ALL, False, 7, True)
                            Catch
                            End Try
                        ' Activating a footing sets its flag at Math.Max(StageCur, 0) of
                        ' nDesignSection. There is no link check and no tree refresh; only the
                        ' final view refresh redraws.
                        Case 3  ' Activate one footing
                            Try
                                If Ns(1) >= 0 Then
                                    Level5 = Math.Max(DesignSections(nDesignSection).StageCur, 0)
                                    Footings(Ns(1)).IsActive(Level5) = True
                                End If
                            Catch
                            End Try

                        ' This mirrors activation. It clears the flag at the current stage only.
                        Case 4 ' Deactivate one footing
                            Try
                                If Ns(1) >= 0 Then
                                    Level5 = Math.Max(DesignSections(nDesignSection).StageCur, 0)
                                    Footings(Ns(1)).IsActive(Level5) = False
                                End If
                            Catch
                            End Try

                    End Select
                Case 7  ' 7 - Buildings
                    Select Case ActionType
                        Case -1 ' Help
                            Found = True
                        ' A building is placed midway between the start of stage 0's left surface
                        ' and the wall, at the wall's Y.
                        Case 0 ' Add building
                            Found = False
                            Try
                                ' Level5 is -1 when Buildings is Nothing. The add then still runs
                                ' with Found set to True.
                                Level5 = Buildings.GetUpperBound(0)
                            Catch
                                Found = True
                                Level5 = -1
                            End Try
                            Try
                                TipX = 0.5 * (DesignSections(nDesignSection).Stages(0).SurfaceL(0).X + DesignSections(nDesignSection).MyWall(0).X)
                                TipY = DesignSections(nDesignSection).MyWall(0).Y
                                Lfree = DesignSections(nDesignSection).MyWall(0).X
                                ' AddNewBuilding receives only the point and the design section
                                ' index.
                                AddNewBuilding(TipX, TipY, nDesignSection)
                                ' After a successful add, Level5 is the new building's index. If
                                ' the add throws, Level5 keeps its earlier value.
                                Level5 += 1
                            Catch
                            End Try
                            ' The tree refreshes only when at least one building exists. A
                            ' Buildings array that is still Nothing throws here, and the outer
                            ' Catch takes it.
                            If Buildings.GetUpperBound(0) >= 0 Then
                                Try
                                    Update_TreeALL(TREE_ALL, False, 8, True)
                                Catch
                                End Try
                            End If
                        Case 1
                        ' Ns(1) is taken as the building index. The confirmation shows its index
                        ' and its name.
                        Case 2  ' Delete building
                            Try
                                If Ns(1) >= 0 Then
                                    Level5 = Ns(1)
                                    i = "This action will permanently erase building: " & Level5 & " named: " & Buildings(Level5).Name & vbNewLine
                                    i = i & "Would you like to proceed?"
                                    Level4 = CInt(MsgBox(i, MsgBoxStyle.YesNoCancel, "Trench: Warning"))
                                    If Level4 = MsgBoxResult.Yes Then
                                        ' EraseBuilding gets the global array and the index.
                                        ' Buildings are not tied to a design section here.
                                        EraseBuilding(Buildings, Level5)
                                    End If
                                End If

                            Catch
                            End Try
                            Try
                                Update_TreeALL(TREE_ALL, False, 8, True)
                            Catch
                            End Try
                        ' Activation and deactivation for buildings end without a tree refresh.
                        ' Only the final view refresh redraws.
                        Case 3
                            ' Activate a building
                            Try
                                If Ns(1) >= 0 Then
                                    ' A negative StageCur is treated as stage 0.
                                    Dim ActiveStage As Integer = Math.Max(DesignSections(nDesignSection).StageCur, 0)
                                    Buildings(Ns(1)).IsActive(ActiveStage) = True
                                End If
                            Catch
                            End Try
                        Case 4
                            ' Deactivate a building
                            Try
                                If Ns(1) >= 0 Then
                                    Dim ActiveStage As Integer = Math.Max(DesignSections(nDesignSection).StageCur, 0)
                                    Buildings(Ns(1)).IsActive(ActiveStage) = False
                                End If
                            Catch
                            End Try

                        Case 5
                    End Select
                ' For this group's add, Ns(1) picks the kind: 0 uniform area surcharges, 1 point
                ' loads, 2 vehicles and 3 surcharge grids. Each kind has its own array and tree
                ' code (18, 20, 21 and 19).
                Case 8 ' Surcharges
                    Select Case ActionType
                        Case -1
                            Found = True
                        Case 0
                            Select Case Ns(1)
                                Case 0 ' Add a surface surcharge
                                    Try
                                        ' Level5 is the last stage index of the current section.
                                        ' It sizes the per-stage elevation array and is passed to
                                        ' the edit form.
                                        Level5 = DesignSections(nDesignSection).Stages.GetUpperBound(0)
                                        ' MainSurL holds one ground elevation at TipX per stage,
                                        ' from 0 to the last stage. With three stages, it holds
                                        ' three values.
                                        Dim MainSurL(Level5) As Double
                                        TipX = 0.5 * (DesignSections(nDesignSection).MyWall(0).X + DesignSections(nDesignSection).Stages(0).SurfaceL(0).X)
                                        ' The new surcharge starts at the wall's Y.
                                        TipY = DesignSections(nDesignSection).MyWall(0).Y
                                        ' Yes, define the geometry right here since all surcharges are assumed to be horizontal strip surcharges at the left surface !!
                                        For Level4 = 0 To Level5 ' calculate the ground surface information
                                            MainSurL(Level4) = Y_Surface(Level4, TipX, DesignSections(nDesignSection).Stages(Level4), DesignSections(nDesignSection).MyWall(0))
                                        Next
                                        ' The uniform surcharge add gets the current stage, the
                                        ' per-stage ground elevations and the point TipX, TipY.
                                        UniformAreaSurcharge_Add(UniformAreaSurcharges, DesignSections(nDesignSection).StageCur, MainSurL, TipX, TipY)
                                        Level4 = UniformAreaSurcharges.GetUpperBound(0)
                                        ' FRM_AreaSurcharge gets the new item's index, the last in
                                        ' the array, and the stage bound. Nothing here disposes
                                        ' it.
                                        Dim FRM_UniformAreaSurcharge As New FRM_AreaSurcharge(Level4, Level5)
                                    Catch
                                    End Try
                                    Try
                                        Update_TreeALL(TREE_ALL, False, 18, True)
                                    Catch ex As Exception
                                    End Try
                                ' A point load is placed like the area surcharge: midway between
                                ' the wall and stage 0's left surface, with one ground elevation
                                ' per stage.
                                Case 1 ' Add a point load
                                    Try
                                        Level5 = DesignSections(nDesignSection).Stages.GetUpperBound(0)
                                        Dim MainSurL(Level5) As Double
                                        TipX = 0.5 * (DesignSections(nDesignSection).MyWall(0).X + DesignSections(nDesignSection).Stages(0).SurfaceL(0).X)
                                        TipY = DesignSections(nDesignSection).MyWall(0).Y
                                        For Level4 = 0 To Level5 ' calculate the ground surface information
                                            MainSurL(Level4) = Y_Surface(Level4, TipX, DesignSections(nDesignSection).Stages(Level4), DesignSections(nDesignSection).MyWall(0))
                                        Next
                                        ' PointLoad_Add gets the same inputs as the area surcharge
                                        ' add, with PointLoads as the target array.
                                        PointLoad_Add(PointLoads, DesignSections(nDesignSection).StageCur, MainSurL, TipX, TipY)
                                        Level4 = PointLoads.GetUpperBound(0)
                                        Dim FRM_PointLoad As New FRM_3DPointLoads(Level4, Level5)
                                    Catch
                                    End Try
                                    Try
                                        Update_TreeALL(TREE_ALL, False, 20, True)
                                    Catch

                                    End Try
                                ' Vehicles use the same placement and the same per-stage
                                ' elevations, collected in VehSurL.
                                Case 2 ' Add vehicle(s)
                                    Try
                                        Level5 = DesignSections(nDesignSection).Stages.GetUpperBound(0)
                                        Dim VehSurL(Level5) As Double
                                        TipX = 0.5 * (DesignSections(nDesignSection).MyWall(0).X + DesignSections(nDesignSection).Stages(0).SurfaceL(0).X)
                                        TipY = DesignSections(nDesignSection).MyWall(0).Y
                                        For Level4 = 0 To Level5 ' calculate the ground surface information
                                            VehSurL(Level4) = Y_Surface(Level4, TipX, DesignSections(nDesignSection).Stages(Level4), DesignSections(nDesignSection).MyWall(0))
                                        Next
                                        Vehicle_Add(Vehicles, DesignSections(nDesignSection).StageCur, VehSurL, TipX, TipY)
                                        Level4 = Vehicles.GetUpperBound(0)
                                        ' FRM_Vehicles gets the last vehicle index and the stage
                                        ' bound. Nothing here disposes it.
                                        Dim FRM_Vehicles As New FRM_Vehicles(Level4, Level5)
                                    Catch
                                    End Try
                                    Try
                                        Update_TreeALL(TREE_ALL, False, 21, True)
                                    Catch ex As Exception

                                    End Try
                                ' A surcharge grid is placed like the other surcharges, but only
                                ' one elevation reaches the add.
                                Case 3 ' Add surcharge grid
                                    Try
                                        Level5 = DesignSections(nDesignSection).Stages.GetUpperBound(0)
                                        Dim MainSurchargeL(Level5) As Double
                                        TipX = 0.5 * (DesignSections(nDesignSection).MyWall(0).X + DesignSections(nDesignSection).Stages(0).SurfaceL(0).X)
                                        TipY = DesignSections(nDesignSection).MyWall(0).Y
                                        For Level4 = 0 To Level5 ' calculate the ground surface information
                                            MainSurchargeL(Level4) = Y_Surface(Level4, TipX, DesignSections(nDesignSection).Stages(Level4), DesignSections(nDesignSection).MyWall(0))
                                        Next
                                        ' Only the stage-0 elevation, MainSurchargeL(0), is
                                        ' passed; the other stages are computed but not handed on
                                        ' here.
                                        SurchargeGrid_Add(SurchargeGrids, DesignSections(nDesignSection).StageCur, Level5, MainSurchargeL(0), TipX, TipY, 5, 5, 1, 1)
                                        Level4 = SurchargeGrids.GetUpperBound(0)
                                        ' FRM_SurchargeGrid gets only the index of the last grid.
                                        Dim FRM_UniformSurchargeGrids As New FRM_SurchargeGrid(Level4)
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        Update_TreeALL(TREE_ALL, False, 19, True)
                                    Catch
                                    End Try
                            End Select
                        ' Delete: the item at Ns(2) when Ns has exactly three entries. No
                        ' confirmation dialog is shown.
                        Case 2
                            ' Only a three-entry path, the group, the kind and the item, reaches
                            ' the deletes. Shorter or longer paths delete nothing.
                            If Ns.GetUpperBound(0) = 2 Then
                                ' Delete
                                Select Case Ns(1)
                                    Case 0
                                        Try
                                            ' Each delete passes the global array and Ns(2). A
                                            ' failed delete is swallowed, and the tree for that
                                            ' kind is refreshed afterward.
                                            UniformAreaSurcharge_Delete(UniformAreaSurcharges, Ns(2))
                                        Catch
                                        End Try
                                        Try
                                            Update_TreeALL(TREE_ALL, False, 18, True)
                                        Catch
                                        End Try
                                    Case 1
                                        Try
                                            PointLoad_Delete(PointLoads, Ns(2))
                                        Catch

                                        End Try
                                        ' This refresh has no Try of its own; a failure goes to
                                        ' the outer Catch, and the views are still refreshed.
                                        Update_TreeALL(TREE_ALL, False, 20, True)
                                    Case 2
                                        Try
                                            Vehicle_Delete(Vehicles, Ns(2))
                                        Catch
                                        End Try
                                        Try
                                            Update_TreeALL(TREE_ALL, False, 21, True)
                                        Catch
                                        End Try
                                    Case 3
                                        Try
                                            ' The grid delete is followed by a tree refresh with
                                            ' code 19, like the grid add.
                                            SurchargeGrid_Delete(SurchargeGrids, Ns(2))
                                        Catch

                                        End Try
                                        Try
                                            Update_TreeALL(TREE_ALL, False, 19, True)
                                        Catch
                                        End Try
                                End Select
                            End If
                        Case 3 ' Activate surcharge
                            ' Activation needs the same three-entry path as the delete. A path of
                            ' another length changes nothing.
                            If Ns.GetUpperBound(0) = 2 Then
                                Select Case Ns(1)
                                    Case 0
                                        Try
                                            ' The stage is clamped to the item's own IsActive
                                            ' range. With IsActive(0..2) and StageCur = 5, stage 2
                                            ' is set. A negative StageCur or an empty IsActive
                                            ' gives a negative Level4, and nothing changes.
                                            Level4 = Math.Min(UniformAreaSurcharges(Ns(2)).IsActive.GetUpperBound(0), DesignSections(nDesignSection).StageCur)
                                            If Level4 >= 0 Then
                                                UniformAreaSurcharges(Ns(2)).IsActive(Level4) = True
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    Case 1
                                        Try
                                            ' Point loads are clamped to their own IsActive range
                                            ' in the same way as area surcharges.
                                            Level4 = Math.Min(PointLoads(Ns(2)).IsActive.GetUpperBound(0), DesignSections(nDesignSection).StageCur)
                                            If Level4 >= 0 Then
                                                PointLoads(Ns(2)).IsActive(Level4) = True
                                            End If
                                        Catch
                                        End Try
                                    Case 2
                                        Try
                                            ' Vehicles use the same clamp. With IsActive(0..1) and
                                            ' StageCur 3, stage 1 is set.
                                            Level4 = Math.Min(Vehicles(Ns(2)).IsActive.GetUpperBound(0), DesignSections(nDesignSection).StageCur)
                                            If Level4 >= 0 Then
                                                Vehicles(Ns(2)).IsActive(Level4) = True
                                            End If
                                        Catch
                                        End Try
                                    Case 3
                                        Try
                                            ' Surcharge grids use the same clamp on their IsActive
                                            ' range before setting the flag.
                                            Level4 = Math.Min(SurchargeGrids(Ns(2)).IsActive.GetUpperBound(0), DesignSections(nDesignSection).StageCur)
                                            If Level4 >= 0 Then
                                                SurchargeGrids(Ns(2)).IsActive(Level4) = True
                                            End If
                                        Catch
                                        End Try
                                End Select
                            End If
                        Case 4 ' Deactivate surcharge
                            If Ns.GetUpperBound(0) = 2 Then
                                Select Case Ns(1)
                                    Case 0
                                        Try
                                            ' Deactivation uses the same clamp as activation and
                                            ' clears only that one stage flag.
                                            Level4 = Math.Min(UniformAreaSurcharges(Ns(2)).IsActive.GetUpperBound(0), DesignSections(nDesignSection).StageCur)
                                            If Level4 >= 0 Then
                                                UniformAreaSurcharges(Ns(2)).IsActive(Level4) = False
                                            End If
                                        Catch
                                        End Try
                                    Case 1
                                        Try
                                            Level4 = Math.Min(PointLoads(Ns(2)).IsActive.GetUpperBound(0), DesignSections(nDesignSection).StageCur)
                                            If Level4 >= 0 Then
                                                PointLoads(Ns(2)).IsActive(Level4) = False
                                            End If
                                        Catch
                                        End Try
                                    Case 2
                                        Try
                                            Level4 = Math.Min(Vehicles(Ns(2)).IsActive.GetUpperBound(0), DesignSections(nDesignSection).StageCur)
                                            If Level4 >= 0 Then
                                                Vehicles(Ns(2)).IsActive(Level4) = False
                                            End If
                                        Catch
                                        End Try
                                    Case 3
                                        Try
                                            Level4 = Math.Min(SurchargeGrids(Ns(2)).IsActive.GetUpperBound(0), DesignSections(nDesignSection).StageCur)
                                            If Level4 >= 0 Then
                                                SurchargeGrids(Ns(2)).IsActive(Level4) = False
                                            End If
                                        Catch
                                        End Try
                                End Select
                            End If
                    End Select
                ' Group 9 holds the 3D items. Ns(1) picks the kind, 0 to 8, in the order listed
                ' above. Tree refresh codes are 9 plus Ns(1).
                Case 9
                    ' Add Nodes, NodesVAR, WallPerimeters, WaleSegments, Anchor3D, Strut3D, Slabs3D
                    Select Case ActionType
                        ' Add only sets Found. Nothing is created, and the return value stays
                        ' False.
                        Case 0 ' Add
                            ' Add needs at least two entries. Ns(1) values 0 to 8 set Found, and
                            ' other values leave it unchanged.
                            If Ns.GetUpperBound(0) >= 1 Then
                                Select Case Ns(1)
                                    Case 0
                                        Found = True
                                    Case 1
                                        Found = True
                                    Case 2
                                        Found = True
                                    Case 3
                                        Found = True
                                    Case 4
                                        Found = True
                                    Case 5
                                        Found = True
                                    Case 6
                                        Found = True
                                    Case 7
                                        Found = True
                                    Case 8
                                        Found = True
                                End Select
                            Else
                                Found = False
                            End If
                        Case 1 ' edit
                            ' Editing needs at least two entries. Nodes, variable nodes,
                            ' perimeters and the 3D surface open their forms only on a deeper
                            ' path. Kinds 4 to 8 also open their form on the header path when
                            ' their array is empty, seeding element 0 first.
                            If Ns.GetUpperBound(0) > 0 Then
                                Select Case Ns(1)
                                    Case 0
                                        ' The form opens only on a deeper path (more than two
                                        ' entries) and only when NODES has at least one node. A
                                        ' Nothing NODES throws, and the outer Catch takes it.
                                        If Ns.GetUpperBound(0) > 1 And NODES.GetUpperBound(0) >= 0 Then
                                            ' FRM_Nodes takes no arguments. It is constructed and
                                            ' then disposed at once.
                                            Dim FRM_Nodes As New FRM_Nodes()
                                            Try
                                                FRM_Nodes.Dispose()
                                            Catch
                                            End Try
                                        End If
                                    Case 1
                                        ' Variable nodes are gated on NODES_VAR. A Nothing array
                                        ' throws, and the outer Catch takes it.
                                        If Ns.GetUpperBound(0) > 1 And NODES_VAR.GetUpperBound(0) >= 0 Then
                                            Dim FRM_Nodes As New FRM_NodesVAR()
                                            Try
                                                FRM_Nodes.Dispose()
                                            Catch

                                            End Try
                                        End If

                                    Case 2
                                        If Ns.GetUpperBound(0) > 1 And Perimeters3D.GetUpperBound(0) >= 0 Then
                                            ' The perimeter form opens on the selected item Ns(2).
                                            ' It is gated on Perimeters3D having at least one
                                            ' entry.
                                            Dim FRM_Perimeters As New FRM_3DPerimeters(Ns(2))
                                            Try
                                                FRM_Perimeters.Dispose()
                                            Catch
                                            End Try
                                        End If
                                    Case 3
                                        If Ns.GetUpperBound(0) > 1 And NODES.GetUpperBound(0) >= 0 Then
                                            ' The 3D surface form is gated on NODES and uses the
                                            ' stage count of design section 0.
                                            Dim FRM_Nodes As New FRM_3DSurface(0, DesignSections(0).Stages.GetUpperBound(0))
                                            Try
                                                FRM_Nodes.Dispose()
                                            Catch
                                            End Try
                                        End If
                                    Case 4
                                        Try
                                            ' When WallPerimeters is Nothing, GetUpperBound
                                            ' throws, and Level4 becomes -1.
                                            Level4 = WallPerimeters.GetUpperBound(0)
                                        Catch ex As Exception
                                            Level4 = -1
                                        End Try
                                        ' With no wall perimeters, element 0 is seeded with one
                                        ' segment from node 0 to node 1 before the form opens.
                                        ' ReDim Preserve on a Nothing array creates it. Its
                                        ' IsActive(0) is left at the Boolean default, False.
                                        If Level4 < 0 Then
                                            Level5 = 0
                                            ReDim Preserve WallPerimeters(Level5)
                                            ' The seeded perimeter is named from its index, "Wall
                                            ' perimeter 0". It points at perimeter 0, design
                                            ' section 0 and wall 0.
                                            WallPerimeters(Level5).Name = "Wall perimeter " & CStr(Level5)
                                            WallPerimeters(Level5).UsePerimeterOnly = False
                                            WallPerimeters(Level5).PER_Index = 0
                                            ReDim WallPerimeters(Level5).IsActive(0)
                                            WallPerimeters(Level5).DS_Index = 0
                                            WallPerimeters(Level5).W_Index = 0
                                            ReDim WallPerimeters(Level5).SEGS(0)
                                            WallPerimeters(Level5).SEGS(0).Name = "S0"
                                            WallPerimeters(Level5).SEGS(0).N1 = 0
                                            WallPerimeters(Level5).SEGS(0).N2 = 1
                                            WallPerimeters(Level5).SEGS(0).L1 = 1
                                            WallPerimeters(Level5).SEGS(0).L2 = 1
                                            ' When seeded, the form opens on element 0. When
                                            ' perimeters exist, it opens on the selected item
                                            ' Ns(2) below.
                                            Dim FRM_WallPerimeter As New FRM_WallPerimeter(Level5)
                                            Try
                                                FRM_WallPerimeter.Dispose()
                                            Catch
                                            End Try
                                        Else
                                            ' When perimeters already exist, a header-only path
                                            ' opens no form, but the tree still refreshes after
                                            ' it.
                                            If Ns.GetUpperBound(0) > 1 And WallPerimeters.GetUpperBound(0) >= 0 Then
                                                Dim FRM_WallPerimeter As New FRM_WallPerimeter(Ns(2))
                                                Try
                                                    FRM_WallPerimeter.Dispose()
                                                Catch
                                                End Try
                                            End If
                                        End If
                                        Try
                                            ' Both calls target tree group 9 + Ns(1), so the 3D
                                            ' groups use codes 9 to 17. For wall perimeters (Ns(1)
                                            ' = 4), the code is 13. The first call passes True
                                            ' then False, and the second passes False then True.
                                            Update_TreeALL(TREE_ALL, True, 9 + Ns(1), False)
                                            Update_TreeALL(TREE_ALL, False, 9 + Ns(1), True)
                                        Catch
                                        End Try
                                    Case 5
                                        Try
                                            ' When WaleSegments is Nothing, the GetUpperBound
                                            ' throw is caught and Level4 becomes -1.
                                            Level4 = WaleSegments.GetUpperBound(0)
                                        Catch ex As Exception
                                            Level4 = -1
                                        End Try
                                        If Level4 < 0 Then
                                            Level5 = 0
                                            ReDim Preserve WaleSegments(Level5)
                                            ' The first wale segment is active at stage 0 and
                                            ' linked to support index 0.
                                            WaleSegments(Level5).Name = "Wale_Seg: " & CStr(0) ' Shift also in the increase in number
                                            WaleSegments(Level5).UserActive = True
                                            ReDim WaleSegments(Level5).IsActive(0)
                                            WaleSegments(Level5).IsActive(0) = True
                                            WaleSegments(Level5).SP_Index = 0
                                            WaleSegments(Level5).UseWallSegment = False
                                            WaleSegments(Level5).N1 = 0
                                            ' N2 is capped at the last node index, so a single
                                            ' node gives N2 = 0. If NODES is Nothing, this throws
                                            ' outside the inner Try, and the outer Catch takes it.
                                            WaleSegments(Level5).N2 = Math.Min(1, NODES.GetUpperBound(0))
                                            ' FRM_WaleSegments takes no index. The same form opens
                                            ' after seeding and for an existing segment.
                                            Dim FRM_WaleSegments As New FRM_WaleSegments
                                            Try
                                                FRM_WaleSegments.Dispose()
                                            Catch
                                            End Try
                                        Else
                                            ' When segments already exist, the form opens only on
                                            ' a path deeper than the header.
                                            If Ns.GetUpperBound(0) > 1 And WaleSegments.GetUpperBound(0) >= 0 Then
                                                Dim FRM_WaleSegments As New FRM_WaleSegments
                                                Try
                                                    FRM_WaleSegments.Dispose()
                                                Catch

                                                End Try
                                            End If
                                        End If
                                        Try
                                            Update_TreeALL(TREE_ALL, True, 9 + Ns(1), False)
                                            Update_TreeALL(TREE_ALL, False, 9 + Ns(1), True)
                                        Catch
                                        End Try
                                    Case 6
                                        Try
                                            ' When Anchors3D is Nothing, Level4 becomes -1, and
                                            ' the first anchor is seeded below.
                                            Level4 = Anchors3D.GetUpperBound(0)
                                        Catch ex As Exception
                                            Level4 = -1
                                        End Try
                                        If Level4 < 0 Then
                                            Level5 = 0
                                            ReDim Preserve Anchors3D(Level5)
                                            Anchors3D(Level5).Name = "Anch3D_" & CStr(Level5)
                                            ' The first 3D anchor starts at node 0.
                                            Anchors3D(Level5).N1 = 0
                                            ' A new 3D anchor starts with Lfree 10, Lfix 10,
                                            ' AutoAngle on and angleZ 20. It is active at stage 0.
                                            Anchors3D(Level5).Lfree = 10
                                            Anchors3D(Level5).Lfix = 10
                                            ReDim Anchors3D(Level5).IsActive(0)
                                            Anchors3D(Level5).IsActive(0) = True
                                            Anchors3D(Level5).AutoAngle = True
                                            Anchors3D(Level5).angleZ = 20
                                            ' FRM_3DAnchors takes no index, whether it opens after
                                            ' seeding or on an existing anchor.
                                            Dim FRM_Anchors3D As New FRM_3DAnchors()
                                            Try
                                                FRM_Anchors3D.Dispose()
                                            Catch
                                            End Try
                                        Else
                                            If Ns.GetUpperBound(0) > 1 And Anchors3D.GetUpperBound(0) >= 0 Then
                                                Dim FRM_Anchors3D As New FRM_3DAnchors()
                                                Try
                                                    FRM_Anchors3D.Dispose()
                                                Catch

                                                End Try
                                            End If
                                        End If
                                        Try
                                            Update_TreeALL(TREE_ALL, True, 9 + Ns(1), False)
                                            Update_TreeALL(TREE_ALL, False, 9 + Ns(1), True)
                                        Catch
                                        End Try
                                    Case 7
                                        Try
                                            ' When Struts3D is Nothing, Level4 becomes -1, and the
                                            ' first strut is seeded below.
                                            Level4 = Struts3D.GetUpperBound(0)
                                        Catch ex As Exception
                                            Level4 = -1
                                        End Try
                                        ' A new 3D strut spans nodes 0 to 1, with both wale links
                                        ' off, and is active at stage 0.
                                        If Level4 < 0 Then
                                            Level5 = 0
                                            ReDim Preserve Struts3D(Level5)
                                            Struts3D(Level5).Name = "Strut3D_" & CStr(Level5)
                                            Struts3D(Level5).N1 = 0
                                            Struts3D(Level5).N2 = 1
                                            Struts3D(Level5).UseWaleN1 = False
                                            Struts3D(Level5).UseWaleN2 = False
                                            ReDim Struts3D(Level5).IsActive(0)
                                            Struts3D(Level5).IsActive(0) = True
                                            Struts3D(Level5).UserActive = True
                                            ' After seeding, the strut form opens on index 0. For
                                            ' existing struts it opens on Ns(2).
                                            Dim FRM_Struts3D As New FRM_3DStruts(Level5)
                                            Try
                                                FRM_Struts3D.Dispose()
                                            Catch
                                            End Try
                                        Else
                                            If Ns.GetUpperBound(0) > 1 And Struts3D.GetUpperBound(0) >= 0 Then
                                                Dim FRM_Struts3D As New FRM_3DStruts(Ns(2))
                                                Try
                                                    FRM_Struts3D.Dispose()
                                                Catch
                                                End Try
                                            End If
                                        End If
                                        Try
                                            Update_TreeALL(TREE_ALL, True, 9 + Ns(1), False)
                                            Update_TreeALL(TREE_ALL, False, 9 + Ns(1), True)
                                        Catch
                                        End Try
                                    Case 8
                                        Try
                                            ' When Slabs3D is Nothing, Level4 becomes -1, and the
                                            ' first slab is seeded below.
                                            Level4 = Slabs3D.GetUpperBound(0)
                                        Catch ex As Exception
                                            Level4 = -1
                                        End Try
                                        If Level4 < 0 Then
                                            Level5 = 0
                                            ReDim Preserve Slabs3D(Level5)
                                            Slabs3D(Level5).Name = "Slabs_" & CStr(Level5)
                                            ' The slab points at the last perimeter; with no
                                            ' perimeters, PER_Index is -1.
                                            Slabs3D(Level5).PER_Index = Perimeters3D.GetUpperBound(0)
                                            ' The first 3D slab starts with Type 0, UserActive on
                                            ' and an active flag at stage 0.
                                            Slabs3D(Level5).Type = 0
                                            Slabs3D(Level5).UserActive = True
                                            ReDim Slabs3D(Level5).IsActive(0)
                                            Slabs3D(Level5).IsActive(0) = True
                                            ' Both 3D slab form calls pass the stage bound of
                                            ' design section 0, whichever section is current.
                                            Dim FRM_Slabs3D As New FRM_3Dslabs(Level5, DesignSections(0).Stages.GetUpperBound(0))
                                            Try
                                                FRM_Slabs3D.Dispose()
                                            Catch
                                            End Try
                                        Else
                                            If Ns.GetUpperBound(0) > 1 And Slabs3D.GetUpperBound(0) >= 0 Then
                                                Dim FRM_Slabs3D As New FRM_3Dslabs(Ns(2), DesignSections(0).Stages.GetUpperBound(0))
                                                Try
                                                    FRM_Slabs3D.Dispose()
                                                Catch
                                                End Try
                                            End If
                                        End If
                                        Try
                                            Update_TreeALL(TREE_ALL, True, 9 + Ns(1), False)
                                            Update_TreeALL(TREE_ALL, False, 9 + Ns(1), True)
                                        Catch
                                        End Try
                                End Select
                            End If
                        Case 2 ' delete
                            ' A path deeper than two entries deletes one item, Ns(2). A two-entry
                            ' header path deletes every item of that kind.
                            If Ns.GetUpperBound(0) > 1 Then
                                ' Level5 is reused here to hold the dialog result.
                                Level5 = CInt(MsgBox("This action will permanently erase the selected item" & vbNewLine & "Do you want to proceed?", MsgBoxStyle.YesNoCancel, "Trench: Warning"))
                                ' Any answer other than Yes, including Cancel, jumps straight to
                                ' the return. That skips the view refresh below, so nothing is
                                ' redrawn when the user declines.
                                If Level5 <> MsgBoxResult.Yes Then GoTo 10
                                ' j equals Ns(1) for 0 to 8. Any other value deletes nothing, but
                                ' the tree is still refreshed.
                                Select Case Ns(1)
                                    Case 0
                                        j = 0
                                        ' Call3D_ItemDelete takes the group code and the item
                                        ' index. The same call repeats for each kind from 0 to 8.
                                        Call3D_ItemDelete(j, Ns(2))
                                    Case 1
                                        j = 1
                                        Call3D_ItemDelete(j, Ns(2))
                                    Case 2
                                        j = 2
                                        Call3D_ItemDelete(j, Ns(2))
                                    Case 3
                                        j = 3
                                        Call3D_ItemDelete(j, Ns(2))
                                    Case 4
                                        j = 4
                                        Call3D_ItemDelete(j, Ns(2))
                                    Case 5
                                        j = 5
                                        Call3D_ItemDelete(j, Ns(2))
                                    Case 6
                                        j = 6
                                        Call3D_ItemDelete(j, Ns(2))
                                    Case 7
                                        j = 7
                                        Call3D_ItemDelete(j, Ns(2))
                                    Case 8
                                        j = 8
                                        Call3D_ItemDelete(j, Ns(2))
                                End Select

                                ' After a single delete, the tree group 9 + Ns(1) is refreshed
                                ' with the same pair of calls as the edit path.
                                Try
                                    Update_TreeALL(TREE_ALL, True, 9 + Ns(1), False)
                                    Update_TreeALL(TREE_ALL, False, 9 + Ns(1), True)
                                Catch
                                End Try
                            ElseIf Ns.GetUpperBound(0) = 1 Then  ' To call every element in header to be deleted
                                ' Header deletes for kinds 0 to 4 match but do nothing. The tree
                                ' for that group is still refreshed below.
                                Select Case Ns(1)
                                    Case 0
                                    Case 1
                                    Case 2
                                    Case 3
                                    Case 4
                                    Case 5
                                        ' Deleting runs from the last index down to 0, so each
                                        ' removal leaves the items still to be deleted at their
                                        ' original indices. Header-level deletes have no
                                        ' confirmation dialog, and only groups 5 to 8 remove
                                        ' anything.
                                        For Level3 = WaleSegments.GetUpperBound(0) To 0 Step -1
                                            j = 5
                                            Call3D_ItemDelete(j, Level3)
                                        Next
                                    Case 6
                                        ' The same reverse loop clears all 3D anchors. When
                                        ' Anchors3D is Nothing, GetUpperBound throws, and the
                                        ' outer Catch ends the action.
                                        For Level3 = Anchors3D.GetUpperBound(0) To 0 Step -1
                                            j = 6
                                            Call3D_ItemDelete(j, Level3)
                                        Next
                                    Case 7
                                        ' All 3D struts are removed from the last index down to 0,
                                        ' as for wale segments.
                                        For Level3 = Struts3D.GetUpperBound(0) To 0 Step -1
                                            j = 7
                                            Call3D_ItemDelete(j, Level3)
                                        Next
                                    Case 8
                                        ' All 3D slabs are removed from the last index down to 0,
                                        ' as for the other kinds.
                                        For Level3 = Slabs3D.GetUpperBound(0) To 0 Step -1
                                            j = 8
                                            Call3D_ItemDelete(j, Level3)
                                        Next
                                End Select
                                ' The header delete refreshes the same tree group as the
                                ' single-item delete.
                                Try
                                    Update_TreeALL(TREE_ALL, True, 9 + Ns(1), False)
                                    Update_TreeALL(TREE_ALL, False, 9 + Ns(1), True)
                                Catch
                                End Try
                            End If
                        Case 3 ' Activate
                        Case 4 ' Deactivate
                    End Select
            End Select
        Catch ex As Exception

        End Try
        ' This runs after every path except a declined 3D delete, including after the outer Catch.
        ' An empty MdiChildren gives an upper bound of -1, so the loop does not run. k is reused
        ' as the loop counter.
        Try
            ' refreshViews runs first. Each open MDI child is then redrawn with Refresh, so every
            ' window shows the changed model.
            refreshViews()
            ' The loop reads MdiChildren, the child windows of this MDI form, in index order.
            For k = 0 To MdiChildren.GetUpperBound(0)
                MdiChildren(k).Refresh()
            Next
        Catch

        End Try
10:
        ' Every path reaches this line with result still False, both the normal end and the label
        ' 10 jump.
        Return result
    End Function
End Class
