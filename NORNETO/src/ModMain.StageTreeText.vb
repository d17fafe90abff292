' Rebuilds the stage branch of a design-section tree, reached by the path
' Nodes(0).Nodes(section).Nodes(0).Nodes(stage). Update_GenTreeStageAssumptions first clears that
' branch, then adds an assumptions line and a water line, then one node for each item whose text
' comes back non-empty. The Get_*StageTreeText helpers build that text by comparing an item's
' IsActive flag at the stage with the flag at the previous stage, so only ADD and REMOVE events
' produce a node. Each node gets an image index chosen from the item's state and a Tag of a prefix
' plus the item's array index. AddNewTieback appends a support built from two points, sets its
' angle and default lengths, and then rechecks the section's supports and refreshes its bitmaps.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports CBIOS4NET
Imports System.Runtime.InteropServices.Marshal
Imports DEEPEX_Module
Imports NORNETO.MODelements
Imports NORNETO.MOD_BoltedMode
Imports NORNETO.globalConstants

Partial Module ModMain

    ''' <summary>
    ''' i indexes DS and the section node, and i1 indexes both DS(i).Stages and the stage node. The
    ''' order of the additions fixes the child layout: the assumptions node is always child 0 and
    ''' the water node is always child 1, followed by the item nodes grouped by category.
    ''' </summary>
    Sub Update_GenTreeStageAssumptions(ByRef i As Integer, ByRef i1 As Integer, ByRef DS() As MOD_DesignSections.DesignSection, ByRef TR As System.Windows.Forms.TreeView)
        Dim Text As String
        Dim dummy As Integer
        Dim Index As Integer
        Dim nIcon As Integer
        Try

            ' Children are removed from the last one to the first, so a removal never shifts the
            ' index of a node the loop has yet to visit. If the node path does not exist, the
            ' exception is swallowed and the code below runs anyway.
            Dim ns As Integer = TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes.Count - 1
            For ii = ns To 0 Step -1
                TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(ii).Remove()


            Next
        Catch ex As Exception

        End Try

        ' The branch is empty at this point, so the node added here is child 0, which is why the
        ' next lines address Nodes(0).
        Text = GET_ClassicalAssumptions(DS(i).Stages(i1), " ")
        TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes.Add(Text)
        TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(0).ImageIndex = 46
        TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(0).SelectedImageIndex = 46
        TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(0).Tag = "ST_" & CStr(i1)
        nIcon = 46
        ' The water mode of set 0 at this stage picks the label and adds an offset to base icon
        ' 46, so mode 3 gives icon 49. For any other mode nIcon stays 46.
        Select Case DS(i).Water(0).Mode(i1)
            Case 1
                ' LangNumber 1 selects the Italian labels; every other value selects the English
                ' ones.
                If LangNumber <> 1 Then Text = "Hydrostatic: "
                If LangNumber = 1 Then Text = "Idrostatico"
                nIcon = nIcon + 1
            Case 2
                If LangNumber <> 1 Then Text = "1D Flow: "
                If LangNumber = 1 Then Text = "Flusso 1D: "
                nIcon = nIcon + 2
            Case 3
                If LangNumber <> 1 Then Text = "Flow net: "
                If LangNumber = 1 Then Text = "Flusso 2D: "
                nIcon = nIcon + 3
            Case 4
                If LangNumber <> 1 Then Text = "Water User: "
                If LangNumber = 1 Then Text = "Utente: "
                nIcon = nIcon + 4
        End Select
        ' ZL and ZR are Water(0).Z and Water(0).Zexc at stage i1, rounded to 2 decimals, so
        ' 3.14159 is shown as 3.14.
        Text = Text & " ZL= " & CStr(Math.Round(DS(i).Water(0).Z(i1), 2)) & _
" , ZR= " & CStr(Math.Round(DS(i).Water(0).Zexc(i1), 2))
        TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes.Add(Text)
        TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(1).ImageIndex = nIcon
        TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(1).SelectedImageIndex = nIcon
        ' The water node is child 1 and its tag always names water set 0, whatever the stage.
        TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(1).Tag = "WAT_0"


        Try

            ' Each wall element builds its own text. An empty string means the element has no
            ' entry at this stage and is skipped. An exception ends only this category's loop, so
            ' the later categories are still listed.
            For Index = 0 To DS(i).WallElements.GetUpperBound(0)

                Text = ""
                Text = DS(i).WallElements(Index).Get_StageTreeText(i, i1, Index, DS)

                If Text <> "" Then
                    TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes.Add(Text)
                    nIcon = 0
                    ' Only an element active at this stage gets a real icon: 20 when its WallIndex
                    ' is 0, otherwise 21. Inactive elements, such as ones just removed, keep icon
                    ' 0.
                    If DS(i).WallElements(Index).IsActive(i1) = True Then
                        If DS(i).WallElements(Index).WallIndex = 0 Then
                            nIcon = 20
                        Else
                            nIcon = 21
                        End If
                    End If
                    ' The node just added is always the last child, so Count - 1 gives its index
                    ' whatever number of nodes came before it.
                    dummy = TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes.Count - 1
                    TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).ImageIndex = nIcon
                    TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).SelectedImageIndex = nIcon
                    TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).Tag = "WEL_" & CStr(Index)
                    Text = ""
                End If
            Next
        Catch Err As Exception

        End Try
        Try

            For Index = 0 To DS(i).Supports.GetUpperBound(0)

                Text = ""
                Text = Get_SupportStageTreeText(i, i1, Index, DS)

                If Text <> "" Then
                    TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes.Add(Text)
                    nIcon = 0
                    If DS(i).Supports(Index).IsActive(i1) = True Then
                        ' The icon is offset by the support type, so an active support of Type 2
                        ' gets icon 53. An inactive support, shown here only when it is removed,
                        ' gets 0.
                        nIcon = 51 + DS(i).Supports(Index).Type

                    End If
                    dummy = TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes.Count - 1
                    TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).ImageIndex = nIcon
                    TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).SelectedImageIndex = nIcon
                    TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).Tag = "SP_" & CStr(Index)
                    Text = ""
                End If
            Next
        Catch Err As Exception

        End Try
        Try

            For Index = 0 To DS(i).Surcharges.GetUpperBound(0)

                Text = ""
                Text = Get_SurchargeStageTreeText(i, i1, Index, DS)

                If Text <> "" Then
                    TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes.Add(Text)
                    nIcon = 0
                    If DS(i).Surcharges(Index).IsActive(i1) = True Then
                        ' An active surcharge gets icon 58 when IsOnWall is set and 57 otherwise.
                        If DS(i).Surcharges(Index).IsOnWall = True Then
                            nIcon = 58
                        Else
                            nIcon = 57
                        End If
                    End If
                    dummy = TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes.Count - 1
                    TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).ImageIndex = nIcon
                    TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).SelectedImageIndex = nIcon
                    TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).Tag = "SUR_" & CStr(Index)
                    Text = ""
                End If
            Next
        Catch Err As Exception

        End Try
        Try

            For Index = 0 To DS(i).LineLoads.GetUpperBound(0)

                Text = ""
                Text = Get_LineLoadStageTreeText(i, i1, Index, DS)

                If Text <> "" Then
                    TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes.Add(Text)
                    nIcon = 0
                    If DS(i).LineLoads(Index).IsActive(i1) = True Then
                        ' An active line load gets icon 60 when IsOnWall is set and 59 otherwise.
                        If DS(i).LineLoads(Index).IsOnWall = True Then
                            nIcon = 60
                        Else
                            nIcon = 59
                        End If
                    End If
                    dummy = TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes.Count - 1
                    TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).ImageIndex = nIcon
                    TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).SelectedImageIndex = nIcon
                    TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).Tag = "LLOAD_" & CStr(Index)
                    Text = ""
                End If
            Next
        Catch Err As Exception

        End Try

        'prescribed displacements
        Try

            For Index = 0 To DS(i).PrescribedLoads.GetUpperBound(0)

                Text = ""
                Text = Get_PrescribedStageTreeText(i, i1, Index, DS)

                If Text <> "" Then
                    nIcon = 0
                    ' Unlike the other categories, the icon is chosen before the node is added.
                    ' Only active prescribed items get icon 61.
                    If DS(i).PrescribedLoads(Index).IsActive(i1) = True Then
                        nIcon = 61
                    End If
                    TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes.Add(Text)
                    dummy = TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes.Count - 1
                    TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).ImageIndex = nIcon
                    TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).SelectedImageIndex = nIcon
                    TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).Tag = "PRE_" & CStr(Index)
                    Text = ""
                End If
            Next
        Catch Err As Exception

        End Try

        Try
            ' Material changes all share icon 77, so it is set once, outside the loop.
            nIcon = 77

            For Index = 0 To DS(i).MAT_Changes.GetUpperBound(0)
                Text = ""
                ' Material changes are listed by matching their ActStage to this stage, not by
                ' comparing activity flags between stages.
                If DS(i).MAT_Changes(Index).ActStage = i1 Then
                    Text = "Mat change" & ": " & DS(i).MAT_Changes(Index).ID
                    If Text <> "" Then
                        TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes.Add(Text)
                        dummy = TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes.Count - 1
                        TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).ImageIndex = nIcon
                        TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).SelectedImageIndex = nIcon
                        TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).Tag = "MATCHANGE_" & CStr(Index)
                        Text = ""
                    End If
                End If
            Next

        Catch Err As Exception

        End Try
        Try
            For Index = 0 To DS(i).Soil_Changes.GetUpperBound(0)
                Text = ""
                ' Soil changes are matched to the stage through nACT. Their label starts with the
                ' name of the soil found at Soil_Index in MODsoils.Soils, followed by the text
                ' from RETURN_SoilChangeString in the project's unit system.
                nIcon = 78

                If DS(i).Soil_Changes(Index).nACT = i1 Then
                    Text = "Soil " & MODsoils.Soils(DS(i).Soil_Changes(Index).Soil_Index).Name & ": "

                    Text = Text & MOD_PARATIE.RETURN_SoilChangeString(DS(i).Soil_Changes(Index), DS(i).Soil_Changes(Index).Soil_Index, i1, MODprojectInfo.GeneralInfo.UnitSystem, MODsoils.Soils)

                    If Text <> "" Then

                        TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes.Add(Text)
                        dummy = TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes.Count - 1
                        TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).ImageIndex = nIcon
                        TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).SelectedImageIndex = nIcon
                        TR.Nodes(0).Nodes(i).Nodes(0).Nodes(i1).Nodes(dummy).Tag = "SOILCHANGE_" & CStr(Index)

                        Text = ""
                    End If

                End If
            Next
        Catch e As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns "" when the support's state does not change at stage i1. At stage 0 an active
    ''' support counts as added. At a later stage, a flag going from False to True gives an ADD line
    ''' and a flag going from True to False gives a REMOVE line; for example, IsActive(1)=False and
    ''' IsActive(2)=True gives "ADD Support: ..." at stage 2. Any exception, such as an index out of
    ''' range, also ends in "".
    ''' </summary>
    Function Get_SupportStageTreeText(ByRef i As Integer, ByRef i1 As Integer, ByRef i6 As Integer, ByRef DS() As MOD_DesignSections.DesignSection) As String
        Get_SupportStageTreeText = ""
        Dim TXT As String = ""
        Dim IsADD As Boolean


        Try
            If i1 = 0 Then
                If DS(i).Supports(i6).IsActive(i1) = True Then
                    ' The elevation is rounded to 3 decimals. A WallIndex of -1 matches the empty
                    ' Case, so nothing follows " to ".
                    TXT = "ADD Support: " & CStr(i6) & ", EL= " & CStr(Math.Round(DS(i).Supports(i6).Z, 3)) & " to "
                    Select Case DS(i).Supports(i6).WallIndex
                        Case -1
                        Case 0
                            TXT = TXT & "Wall 0: " & DS(i).MyWall(0).Name & " "
                        Case 1
                            TXT = TXT & "Wall 1: " & DS(i).MyWall(1).Name & " "
                    End Select

                    ' The end wall is appended only when the section uses its right wall, and only
                    ' when WallIndexEnd is 0 or 1.
                    If DS(i).UseRightWall = True Then
                        Select Case DS(i).Supports(i6).WallIndexEnd
                            Case -1
                            Case 0
                                TXT = TXT & "and Wall 0: " & DS(i).MyWall(0).Name & " "
                            Case 1
                                TXT = TXT & "and Wall 1: " & DS(i).MyWall(1).Name & " "
                        End Select

                    End If
                End If
            Else
                TXT = ""
                ' This needs IsActive(i1 - 1) to exist, which is why stage 0 is handled on its own
                ' above.
                If DS(i).Supports(i6).IsActive(i1) = DS(i).Supports(i6).IsActive(i1 - 1) Then

                Else
                    If DS(i).Supports(i6).IsActive(i1) = True Then
                        TXT = "ADD Support: " & CStr(i6) & ", EL= " & CStr(Math.Round(DS(i).Supports(i6).Z, 3)) & " to "
                        Select Case DS(i).Supports(i6).WallIndex
                            Case -1
                            Case 0
                                TXT = TXT & "Wall 0: " & DS(i).MyWall(0).Name & " "
                            Case 1
                                TXT = TXT & "Wall 1: " & DS(i).MyWall(1).Name & " "
                        End Select

                        If DS(i).UseRightWall = True Then
                            Select Case DS(i).Supports(i6).WallIndexEnd
                                Case -1
                                Case 0
                                    TXT = TXT & "and Wall 0: " & DS(i).MyWall(0).Name & " "
                                Case 1
                                    TXT = TXT & "and Wall 1: " & DS(i).MyWall(1).Name & " "
                            End Select

                        End If

                    Else

                        TXT = "REMOVE Support: " & CStr(i6) & ", EL= " & CStr(Math.Round(DS(i).Supports(i6).Z, 3)) & " from "
                        Select Case DS(i).Supports(i6).WallIndex
                            Case -1
                            Case 0
                                TXT = TXT & "Wall 0: " & DS(i).MyWall(0).Name & " "
                            Case 1
                                TXT = TXT & "Wall 1: " & DS(i).MyWall(1).Name & " "
                        End Select

                        If DS(i).UseRightWall = True Then
                            Select Case DS(i).Supports(i6).WallIndexEnd
                                Case -1
                                Case 0
                                    TXT = TXT & "and Wall 0: " & DS(i).MyWall(0).Name & " "
                                Case 1
                                    TXT = TXT & "and Wall 1: " & DS(i).MyWall(1).Name & " "
                            End Select

                        End If

                    End If
                End If
            End If
        Catch e As Exception

        End Try
        ' An empty TXT leaves the "" assigned at the start of the function, and the caller reads
        ' "" as "no node".
        If TXT <> "" Then Get_SupportStageTreeText = TXT

    End Function

    ''' <summary>
    ''' Builds the same water line as the inline code in Update_GenTreeStageAssumptions, but for
    ''' water set i6, and with "Simple flow" as the English label for mode 2. " ZL= " is always
    ''' appended, so the result is never empty.
    ''' </summary>
    Function Get_WaterStageTreeText(ByRef i As Integer, ByRef i1 As Integer, ByRef i6 As Integer, ByRef DS() As MOD_DesignSections.DesignSection) As String
        Get_WaterStageTreeText = ""
        Dim TXT As String
        Dim Text As String
        Dim nIcon As Integer
        nIcon = 46
        Select Case DS(i).Water(i6).Mode(i1)
            Case 1
                If LangNumber <> 1 Then Text = "Hydrostatic: "
                If LangNumber = 1 Then Text = "Idrostatico: "

                nIcon = nIcon + 1
            Case 2
                If LangNumber <> 1 Then Text = "Simple flow: "
                If LangNumber = 1 Then Text = "Flusso 1D: "

                nIcon = nIcon + 2
            Case 3
                If LangNumber <> 1 Then Text = "Flow net: "
                If LangNumber = 1 Then Text = "Flusso 2D: "

                nIcon = nIcon + 3
            Case 4
                If LangNumber <> 1 Then Text = "Water User: "
                If LangNumber = 1 Then Text = "Utente: "

                nIcon = nIcon + 4
        End Select
        Text = Text & " ZL= " & CStr(Math.Round(DS(i).Water(i6).Z(i1), 2)) & " , ZR= " & CStr(Math.Round(DS(i).Water(i6).Zexc(i1), 2))
        If Text <> "" Then Get_WaterStageTreeText = Text

    End Function

    ''' <summary>
    ''' Follows the same stage-change rules as the support text. The ADD line shows qZ and qX from
    ''' row 0 of the load arrays at stage i1, rounded to 3 decimals. The REMOVE line gives only the
    ''' index and the wall.
    ''' </summary>
    Function Get_SurchargeStageTreeText(ByRef i As Integer, ByRef i1 As Integer, ByRef i6 As Integer, ByRef DS() As MOD_DesignSections.DesignSection) As String
        Get_SurchargeStageTreeText = ""
        Dim TXT As String
        Dim IsADD As Boolean


        ' Stage 0 has no previous stage to compare with, so an active surcharge there is always
        ' reported as added.
        If i1 = 0 Then
            If DS(i).Surcharges(i6).IsActive(i1) = True Then
                TXT = "ADD Surcharge: " & CStr(i6) & ", qZ= " & _
                  CStr(Math.Round(DS(i).Surcharges(i6).qZ(0, i1), 3)) & " qX= " & _
                  CStr(Math.Round(DS(i).Surcharges(i6).qX(0, i1), 3))

                Select Case DS(i).Surcharges(i6).WallIndex
                    Case -1

                    Case 0
                        TXT = TXT & "to Wall 0: " & DS(i).MyWall(0).Name & " "


                    Case 1
                        TXT = TXT & "to Wall 1: " & DS(i).MyWall(1).Name & " "

                End Select
            End If

        Else
            TXT = ""
            ' Equal flags in consecutive stages mean no change, so TXT stays "" and no node is
            ' created.
            If DS(i).Surcharges(i6).IsActive(i1) = DS(i).Surcharges(i6).IsActive(i1 - 1) Then


            Else
                If DS(i).Surcharges(i6).IsActive(i1) = True Then
                    TXT = "ADD Surcharge: " & CStr(i6) & ", qZ= " & _
                      CStr(Math.Round(DS(i).Surcharges(i6).qZ(0, i1), 3)) & " qX= " & _
                      CStr(Math.Round(DS(i).Surcharges(i6).qX(0, i1), 3))

                    Select Case DS(i).Surcharges(i6).WallIndex
                        Case -1

                        Case 0
                            TXT = TXT & "to Wall 0: " & DS(i).MyWall(0).Name & " "


                        Case 1
                            TXT = TXT & "to Wall 1: " & DS(i).MyWall(1).Name & " "

                    End Select
                Else
                    TXT = "REMOVE Surcharge: " & CStr(i6)

                    Select Case DS(i).Surcharges(i6).WallIndex
                        Case -1

                        Case 0
                            TXT = TXT & "from Wall 0: " & DS(i).MyWall(0).Name & " "


                        Case 1
                            TXT = TXT & "from Wall 1: " & DS(i).MyWall(1).Name & " "

                    End Select
                End If
            End If
        End If
        If TXT <> "" Then Get_SurchargeStageTreeText = TXT

    End Function

    ''' <summary>
    ''' Follows the same stage-change rules as the surcharge text. At stage 0 the values are
    ''' labelled Pz and Px; at later stages the same Pz(i1) and Px(i1) values are labelled qZ and
    ''' qX.
    ''' </summary>
    Function Get_LineLoadStageTreeText(ByRef i As Integer, ByRef i1 As Integer, ByRef i6 As Integer, ByRef DS() As MOD_DesignSections.DesignSection) As String
        Get_LineLoadStageTreeText = ""
        Dim TXT As String
        Dim Txt2 As String
        Dim IsADD As Boolean


        If i1 = 0 Then
            If DS(i).LineLoads(i6).IsActive(i1) = True Then
                TXT = "ADD Line Load: " & CStr(i6) & ", Pz= " & _
                  CStr(Math.Round(DS(i).LineLoads(i6).Pz(i1), 3)) & " Px= " & _
                  CStr(Math.Round(DS(i).LineLoads(i6).Px(i1), 3))

                Select Case DS(i).LineLoads(i6).WallIndex
                    Case -1

                    Case 0
                        TXT = TXT & "to Wall 0: " & DS(i).MyWall(0).Name & " "


                    Case 1
                        TXT = TXT & "to Wall 1: " & DS(i).MyWall(1).Name & " "

                End Select
            End If

        Else
            TXT = ""
            ' An inactive line load at stage 0 returns "". At a later stage, only a flip of
            ' IsActive relative to stage i1 - 1 produces text.
            If DS(i).LineLoads(i6).IsActive(i1) = DS(i).LineLoads(i6).IsActive(i1 - 1) Then


            Else
                If DS(i).LineLoads(i6).IsActive(i1) = True Then
                    TXT = "ADD Line Load: " & CStr(i6) & ", qZ= " & _
                      CStr(Math.Round(DS(i).LineLoads(i6).Pz(i1), 3)) & " qX= " & _
                      CStr(Math.Round(DS(i).LineLoads(i6).Px(i1), 3))

                    Select Case DS(i).LineLoads(i6).WallIndex
                        Case -1

                        Case 0
                            TXT = TXT & "to Wall 0: " & DS(i).MyWall(0).Name & " "


                        Case 1
                            TXT = TXT & "to Wall 1: " & DS(i).MyWall(1).Name & " "

                    End Select
                Else
                    TXT = "REMOVE Line Load: " & CStr(i6)

                    Select Case DS(i).LineLoads(i6).WallIndex
                        Case -1

                        Case 0
                            TXT = TXT & "from Wall 0: " & DS(i).MyWall(0).Name & " "


                        Case 1
                            TXT = TXT & "from Wall 1: " & DS(i).MyWall(1).Name & " "

                    End Select
                End If
            End If
        End If
        If TXT <> "" Then Get_LineLoadStageTreeText = TXT

    End Function

    ''' <summary>
    ''' IsToShow is set only when an ADD or REMOVE line was built. The type and value suffix below
    ''' is added only in that case, so an unchanged item still returns "".
    ''' </summary>
    Function Get_PrescribedStageTreeText(ByRef i As Integer, ByRef i1 As Integer, ByRef i6 As Integer, ByRef DS() As MOD_DesignSections.DesignSection) As String
        Get_PrescribedStageTreeText = ""
        Dim TXT As String
        Dim TXT2 As String
        Dim IsADD As Boolean
        Dim IsToShow As Boolean = False
        If i1 = 0 Then
            If DS(i).PrescribedLoads(i6).IsActive(i1) = True Then
                TXT = "ADD Prescribed: " & CStr(i6) & ", Z= " & _
                  CStr(Math.Round(DS(i).PrescribedLoads(i6).Z, 3))

                Select Case DS(i).PrescribedLoads(i6).WallIndex
                    Case -1

                    Case 0
                        TXT = TXT & "to Wall 0: " & DS(i).MyWall(0).Name & " "


                    Case 1
                        TXT = TXT & "to Wall 1: " & DS(i).MyWall(1).Name & " "

                End Select
                IsToShow = True
            End If

        Else
            TXT = ""
            If DS(i).PrescribedLoads(i6).IsActive(i1) = DS(i).PrescribedLoads(i6).IsActive(i1 - 1) Then


            Else
                If DS(i).PrescribedLoads(i6).IsActive(i1) = True Then
                    TXT = "ADD Prescribed: " & CStr(i6) & ", Z= " & _
                      CStr(Math.Round(DS(i).PrescribedLoads(i6).Z, 3))

                    Select Case DS(i).PrescribedLoads(i6).WallIndex
                        Case -1

                        Case 0
                            TXT = TXT & "to Wall 0: " & DS(i).MyWall(0).Name & " "


                        Case 1
                            TXT = TXT & "to Wall 1: " & DS(i).MyWall(1).Name & " "

                    End Select
                Else
                    TXT = "REMOVE Prescribed: " & CStr(i6)

                    Select Case DS(i).PrescribedLoads(i6).WallIndex
                        Case -1

                        Case 0
                            TXT = TXT & "from Wall 0: " & DS(i).MyWall(0).Name & " "


                        Case 1
                            TXT = TXT & "from Wall 1: " & DS(i).MyWall(1).Name & " "

                    End Select
                End If
                IsToShow = True
            End If
        End If

        If IsToShow = True Then
            ' Direction 3 skips the REL/ABS prefix. For the other directions, Type 0 adds " REL: "
            ' and Type 1 adds " ABS: ".
            If DS(i).PrescribedLoads(i6).iDIR <> 3 Then
                Select Case DS(i).PrescribedLoads(i6).Type
                    Case 0
                        TXT = TXT & " REL: "
                    Case 1
                        TXT = TXT & " ABS: "
                End Select
            End If
            ' The value is rounded to 3 decimals and given a unit that depends on direction:
            ' project length unit UnitD for 1, degrees for 2, and UnitM/UnitL for 3. For example,
            ' Type 1, iDIR 1 and VAL 0.01234 append " ABS:  DX= 0.012 " followed by UnitD.
            Select Case DS(i).PrescribedLoads(i6).iDIR
                Case 1
                    TXT = TXT & " DX= " & CStr(Math.Round(DS(i).PrescribedLoads(i6).VAL, 3)) & " " & MODprojectInfo.GeneralInfo.UnitD
                Case 2
                    TXT = TXT & " ROT: " & CStr(Math.Round(DS(i).PrescribedLoads(i6).VAL, 3)) & " deg"
                Case 3
                    TXT = TXT & " Moment: " & CStr(Math.Round(DS(i).PrescribedLoads(i6).VAL, 3)) & " " & MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL
            End Select
        End If

        If TXT <> "" Then Get_PrescribedStageTreeText = TXT

    End Function

    ''' <summary>
    ''' The point (MyX1, MyY1) becomes the support's position, and the second point sets its angle
    ''' and length. StageCur and the last stage index are passed on to the activation and end-fix
    ''' helpers.
    ''' </summary>
    Sub AddNewTieback(ByRef MySPR() As Support, ByVal MyX1 As Double, ByVal MyY1 As Double, ByVal MyX2 As Double, ByVal MyY2 As Double, ByVal Lfix As Double, ByVal MyT As MOD_Tiebacks.Tieback, ByVal nSectionCur As Integer, ByRef MyWallIndex As Integer, ByRef MyWallIndexEnd As Integer, ByRef StageCur As Integer)
        Dim Stage, nSupport, nStageMax As Integer
        Dim Dip, dist As Double
        nStageMax = DesignSections(nSectionCur).Stages.GetUpperBound(0)

        ' When the array is Nothing, RedimMySupports creates it and nSupport stays 0, so the new
        ' support is written to element 0. Otherwise the array grows by one slot and its existing
        ' supports are kept.
        If MySPR Is Nothing Then
            RedimMySupports(MySPR, DesignSections(nSectionCur))
        Else
            nSupport = MySPR.GetUpperBound(0)
            nSupport = nSupport + 1
            ReDim Preserve MySPR(nSupport)
        End If
        ' The per-stage arrays must be sized before wL is filled for stages 0 to nStageMax.
        Redim_Support_Nstages(MySPR(nSupport), nStageMax, MyWallIndex)
        For Stage = 0 To nStageMax
            MySPR(nSupport).wL(Stage) = 0.6
        Next
        MySPR(nSupport).Z = MyY1
        MySPR(nSupport).X = MyX1
        MySPR(nSupport).Type = 0
        MySPR(nSupport).Index = 0
        ' Atan returns only -90 to 90 degrees, so 180 is added when the second point lies to the
        ' right. For example, with head (0,0) and end (4,-3): Atan(3/-4) = -36.87 degrees, plus
        ' 180 gives 143.13. With end (-4,-3) the result stays 36.87.
        Dip = Math.Atan((MyY1 - MyY2) / (MyX1 - MyX2))
        Dip = Dip * 180 / Math.PI
        If MyX2 > MyX1 Then
            Dip = Dip + 180
        End If
        ' Equal Y values override the result: 180 when the end point is to the right, else 0. When
        ' the X values are equal and the Y values differ, the Double division gives an infinity
        ' and Atan yields 90 or -90.
        If MyY1 = MyY2 Then
            If MyX1 < MyX2 Then
                Dip = 180
            Else
                Dip = 0
            End If
        End If
        MySPR(nSupport).Angle = Math.Round(Dip, 2)
        ' S defaults to 10 when the section's unit system is 1 and to 3 otherwise.
        If DesignSections(nSectionCur).MyInfo.UnitSystem = 1 Then
            MySPR(nSupport).S = 10
        Else
            MySPR(nSupport).S = 3
        End If
        ' This is the straight-line distance between the two points, used for the default lengths
        ' below.
        dist = Math.Pow(Math.Pow(MyX1 - MyX2, 2) + Math.Pow(MyY1 - MyY2, 2), 0.5)
        MySPR(nSupport).Kx = 0
        MySPR(nSupport).Rfix = 50
        MySPR(nSupport).IsPermanent = False

        MySPR(nSupport).WallIndex = MyWallIndex
        MySPR(nSupport).WallIndexEnd = MyWallIndexEnd

        ' Only a support whose WallIndexEnd is below 0 gets default lengths here. The distance is
        ' split 60/40, so a distance of 10 gives Lfree 6 and Lfix 4.
        If MySPR(nSupport).WallIndexEnd < 0 Then
            MySPR(nSupport).Lfree = Math.Round(dist * 0.6, 2)
            MySPR(nSupport).Lfix = Math.Round(dist * 0.4, 2)
        End If
        ' An index of -1 links no wale beam at either end.
        MySPR(nSupport).WaleBeamIndex = -1
        MySPR(nSupport).WaleBeamIndexEnd = -1

        ActivateSupportForStages(MySPR(nSupport), True, False, StageCur, nStageMax, nStageMax)
        SetSupportEndFix(MySPR(nSupport), True, True, 0, nStageMax, nStageMax)


        ' The coordinates are rechecked for the new support alone. The lengths are then rechecked
        ' over the section's whole Supports array, and only after that are the section's bitmaps
        ' redrawn.
        Recheck_SupportCoord(DesignSections(nSectionCur).MyWall, MySPR(nSupport), DesignSections(nSectionCur).Stages, DesignSections(nSectionCur))
        Recheck_SupportLengths(DesignSections(nSectionCur).Supports, DesignSections(nSectionCur).MyWall, DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).ProjectInfo, DesignSections(nSectionCur))
        MOD_DesignSections.UpdateBitmapsNow(DesignSections, False, nSectionCur)


    End Sub
End Module
