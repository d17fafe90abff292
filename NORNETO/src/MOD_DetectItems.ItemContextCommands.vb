' Routes a context-menu command on one design-section item to either a stage-activation change or
' an edit form. For any command other than 3, Handle_ItemContextCommand picks the item by ItemType
' and passes it to Handle_ItemOptions as a late-bound Object. The item comes from the
' MOD_Surcharges arrays or from the DesignSection. Handle_ItemOptions then rewrites entries of the
' item's IsActive array, which is indexed by stage. Command 3 instead opens the edit form matching
' a ModMain.SoilObjects member and sets UpdateGenTreeNow when the form reports new values. Both
' routines catch every exception and do nothing with it, so a failing lookup ends the command
' without a message.
Imports System.Math
Partial Module MOD_DetectItems


    ''' <summary>
    ''' ItemIndex must be valid in the collection that ItemType selects, and MyN is the stage passed
    ''' on to the toggle as its start or end stage.
    ''' </summary>
    Sub Handle_ItemContextCommand(ByVal ItemType As Integer, ByVal ItemIndex As Integer, ByRef CommandType As Integer, ByRef MyN As Integer, ByRef nStageMax As Integer, ByRef DS As MOD_DesignSections.DesignSection)
        Dim MyDSparent As Integer

        Try
            ' In this branch ItemType is compared with plain integers 0 to 10, while the edit
            ' branch compares it with ModMain.SoilObjects members.
            If CommandType <> 3 Then
                Select Case ItemType
                    Case 0 'surcharge
                        ' Items 0 to 2 come from the shared MOD_Surcharges arrays, not from DS, so
                        ' toggling them does not read the section passed in.
                        Handle_ItemOptions(MOD_Surcharges.PointLoads(ItemIndex), CommandType, MyN, nStageMax, ItemIndex)
                    Case 1 'vehicle
                        Handle_ItemOptions(MOD_Surcharges.Vehicles(ItemIndex), CommandType, MyN, nStageMax, ItemIndex)
                    Case 2 'rectangular area surcharge
                        Handle_ItemOptions(MOD_Surcharges.UniformAreaSurcharges(ItemIndex), CommandType, MyN, nStageMax, ItemIndex)
                    Case 3 ' soil nail
                        Handle_ItemOptions(DS.SoilNails(ItemIndex), CommandType, MyN, nStageMax, ItemIndex)
                    Case 4 'wall_element
                        Handle_ItemOptions(DS.WallElements(ItemIndex), CommandType, MyN, nStageMax, ItemIndex)
                    Case 5 'wall
                        Handle_ItemOptions(DS.MyWall(ItemIndex), CommandType, MyN, nStageMax, ItemIndex)
                    Case 6 'nail facing panel
                        Handle_ItemOptions(DS.SoilNailFacings(ItemIndex), CommandType, MyN, nStageMax, ItemIndex)
                    Case 7 'Soil reinforcement
                        Handle_ItemOptions(DS.SoilReinforcements(ItemIndex), CommandType, MyN, nStageMax, ItemIndex)
                    Case 8 'moment load
                        Handle_ItemOptions(DS.MomentLoads(ItemIndex), CommandType, MyN, nStageMax, ItemIndex)
                    Case 9 'MSE walls
                        Handle_ItemOptions(DS.MSEwalls(ItemIndex), CommandType, MyN, nStageMax, ItemIndex)
                    Case 10
                        Handle_ItemOptions(DS.PrescribedLoads(ItemIndex), CommandType, MyN, nStageMax, ItemIndex)
                End Select


            Else 'edit object
                Select Case ItemType
                    ' Each case builds its form from the item index and stage, and sometimes from
                    ' the parent section index that GetMyDSparent returns; a True result from the
                    ' form's value-collecting call raises UpdateGenTreeNow for code that watches
                    ' that flag.
                    Case ModMain.SoilObjects.LINELOAD
                        MyDSparent = GetMyDSparent(DesignSections, nDesignSection)
                        Dim FRM As New FRM_EditLineLoad(ItemIndex, MyN, MyDSparent)
                        If FRM.GetValues Then UpdateGenTreeNow = True
                    Case ModMain.SoilObjects.VEHICLE
                        MyDSparent = GetMyDSparent(DesignSections, MyDSparent)
                        Dim FRM As New FRM_Vehicles(ItemIndex, MyN)
                        If FRM.GetVals Then UpdateGenTreeNow = True
                    Case ModMain.SoilObjects.AREA_SURCHARGE
                        MyDSparent = GetMyDSparent(DesignSections, MyDSparent)

                        Dim FRM As New FRM_AreaSurcharge(ItemIndex, MyN)
                        If FRM.GetVals Then UpdateGenTreeNow = True
                    Case ModMain.SoilObjects.SOIL_NAIL
                        MyDSparent = GetMyDSparent(DesignSections, MyDSparent)
                        Dim FRM As New FRM_SoilNail(ItemIndex, MyN, nDesignSection, False)
                        If FRM.GetValues Then UpdateGenTreeNow = True
                    Case ModMain.SoilObjects.WALL_SECTION
                        MyDSparent = GetMyDSparent(DesignSections, nDesignSection)
                        ' The last argument is the only difference between the two wall cases:
                        ' True for WALL_SECTION and False for WALL_SECTION_DEF.
                        Dim FRM As New FRM_QuickWall(MyDSparent, ItemIndex, False, True)
                        If FRM.Getvalues Then UpdateGenTreeNow = True
                    Case ModMain.SoilObjects.WALL_SECTION_DEF
                        MyDSparent = GetMyDSparent(DesignSections, nDesignSection)
                        Dim FRM As New FRM_QuickWall(MyDSparent, ItemIndex, False, False)
                        If FRM.Getvalues Then UpdateGenTreeNow = True
                    Case ModMain.SoilObjects.SN_FACING
                        MyDSparent = GetMyDSparent(DesignSections, nDesignSection)

                        Dim FRM As New FRM_SoilNailFacing(ItemIndex, MyN, MyDSparent, False)
                        If FRM.GetVals Then UpdateGenTreeNow = True
                    Case ModMain.SoilObjects.SOIL_REINFORCEMENT
                        MyDSparent = GetMyDSparent(DesignSections, nDesignSection)

                        Dim FRM As New FRM_Soil_Reinforcement(ItemIndex, MyN, MyDSparent, False)
                        If FRM.GetValues Then UpdateGenTreeNow = True
                    Case ModMain.SoilObjects.MOMENTLOAD
                        MyDSparent = GetMyDSparent(DesignSections, nDesignSection)
                        Dim FRM As New FRM_MomentLoad(ItemIndex, MyN, nDesignSection)
                        If FRM.GetValues Then UpdateGenTreeNow = True
                    Case ModMain.SoilObjects.MSE_WALL
                        MyDSparent = GetMyDSparent(DesignSections, MyDSparent)

                        Dim FRM As New FRM_MseWall(ItemIndex)
                        If FRM.GetValues Then UpdateGenTreeNow = True
                    Case ModMain.SoilObjects.PRESCRIBED_SECTION
                        MyDSparent = GetMyDSparent(DesignSections, nDesignSection)

                        ' The prescribed-load form also receives the item's WallIndex and Z, read
                        ' from DS, so ItemIndex must be valid in DS.PrescribedLoads before the
                        ' form is built.
                        Dim FRM As New FRM_Prescribed(ItemIndex, MyN, DS.PrescribedLoads(ItemIndex).WallIndex, DS.PrescribedLoads(ItemIndex).Z, MyDSparent)
                        If FRM.getValues Then UpdateGenTreeNow = True
                End Select
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Works on any object that exposes an IsActive array indexed by stage, with members resolved
    ''' at run time; MyN1 is clamped to the last index, so a stage past the end acts on the last
    ''' stage.
    ''' </summary>
    Sub Handle_ItemOptions(ByRef O As Object, ByRef CommandType As Integer, ByRef MyN1 As Integer, ByRef MyNmax As Integer, ByRef ItemIndex As Integer)
        ' MyN1 is the stage from which on the surcharge is activated/deactivated
        Dim MyIndex As Integer, j As Integer, N1 As Integer, n2 As Integer, MyCommand As String

        Try
            ' n2 is the last stage index; for example, IsActive sized 0..5 with MyN1 = 9 gives N1
            ' = 5.
            n2 = O.IsActive.getUpperBound(0)
            N1 = Min(MyN1, n2)
            Select Case CommandType
                Case 1 'Activate_Item
                    O.IsActive(N1) = True
                Case 2 'DeActivate_Item
                    O.IsActive(N1) = False
                Case 3
                    O.LaunchEdit(ItemIndex)
                ' Cases 4 and 5 cover N1 through the last stage: with N1 = 3 and n2 = 5, stages 3,
                ' 4 and 5 change.
                Case 4 'Activate
                    For j = N1 To n2
                        O.IsActive(j) = True
                    Next
                Case 5 'DeActivate
                    For j = N1 To n2
                        O.IsActive(j) = False
                    Next
                ' Cases 6 and 7 cover stage 0 through N1 inclusive and leave later stages as they
                ' were.
                Case 6 ' activate all stages
                    For j = 0 To N1
                        O.IsActive(j) = True
                    Next
                Case 7 'deactivate all stages
                    For j = 0 To N1
                        O.IsActive(j) = False
                    Next
                ' Cases 8 and 9 ignore MyN1 and cover every stage from 0 to n2.
                Case 8 ' activate all stages up to the end
                    N1 = n2
                    For j = 0 To N1
                        O.IsActive(j) = True
                    Next
                Case 9 'deactivate all stages up to the end
                    N1 = n2
                    For j = 0 To N1
                        O.IsActive(j) = False
                    Next
            End Select
        Catch ex As Exception

        End Try
    End Sub
End Module
