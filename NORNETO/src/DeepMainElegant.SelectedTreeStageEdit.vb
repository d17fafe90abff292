' Opens the editor that matches the selected tree node and then refreshes that node from the
' edited data. The node's tag holds an element kind and an index, separated by an underscore. The
' kind picks a dialog or the water-data routine for stage MyN of design section nDS. The same kind
' then picks the helper that rebuilds the node's text and the rule for its icon. Each step sits in
' its own Try block that discards exceptions, so a failure stops only that step; a water change
' also rebuilds the whole tree and the section's GUI.
Option Strict Off
Option Explicit On

Imports System.Math



Partial Public Class DeepMainElegant
    Inherits System.Windows.Forms.Form


    Private Sub SelectedTreeStageEdit(ByVal MyN As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByVal nDS As Integer, ByRef TR As TreeView)
        Dim TreeElType As String
        Dim IND2 As Integer
        Dim CHANGES_QUICKWALL_SDSO As Boolean
        Dim CHANGES_WATER As Boolean
        Try
            ' Adding a newline gives the index text an end marker, so tag "SP_3" yields kind "SP"
            ' and index text "3". If the tag has no underscore, IndexOf returns -1, Substring
            ' throws, and TreeElType stays Nothing.
            Dim TAG As String = TR.SelectedNode.Tag & vbNewLine
            Dim Ind As Integer = TAG.IndexOf("_")
            TreeElType = TAG.Substring(0, Ind)
            Dim Ind1 As Integer = Ind + 1
            Ind = TAG.IndexOf(vbNewLine)
            ' Option Strict Off converts the index text to Integer implicitly; non-numeric text
            ' throws here, and no dialog opens.
            IND2 = TAG.Substring(Ind1, Ind - Ind1)
            Dim Myint As Integer = IND2
            Select Case TreeElType.ToUpper


                Case "ST"
                    Try
                    Catch ex As Exception
                    End Try
                Case "WEL"
                    Dim ASK As Boolean = True
                    ' Nothing is called on the form between its construction and Dispose.
                    Dim DE As New FRM_QuickWall(nDS, IND2, CHANGES_QUICKWALL_SDSO, ASK)
                    Try
                        DE.Dispose()
                    Catch
                    End Try
                Case "WAT"

                    Dim WL As New WaterData(False, IND2, nDS, MyN, "SelectedTreeStageEdit")
                    ' Only the water path sets CHANGES_WATER, which later triggers the full tree
                    ' rebuild and GUI update.
                    If WL.GetValues Then CHANGES_WATER = True

                Case "SP"
                    Dim FORM_SU As New FRM_ModSupport(IND2, MyN, nDS, CHANGES_QUICKWALL_SDSO)
                    Try
                        FORM_SU.Dispose()
                    Catch
                    End Try
                Case "SUR"
                    Dim FORM_SU As New FRM_EditSurfaceLoad(IND2, MyN, nDS)
                    Try
                        FORM_SU.Dispose()
                    Catch
                    End Try
                Case "LLOAD"
                    Dim FORM_LI As New FRM_EditLineLoad(IND2, MyN, nDS)
                    Try
                        FORM_LI.Dispose()
                    Catch
                    End Try
                Case "PRE"
                    ' The wall index and Z of prescribed load IND2 are read before the form opens;
                    ' a bad index throws and is swallowed by the outer Catch.
                    Dim FORM_PR As New FRM_Prescribed(IND2, MyN, DS.PrescribedLoads(IND2).WallIndex, DS.PrescribedLoads(IND2).Z, nDS)
                    Try
                        FORM_PR.Dispose()
                    Catch
                    End Try

                Case "MATCHANGE"

                    Dim FRMMATchanges As New FRM_matChange(nDS, MyN)
                    Try
                        FRMMATchanges.Dispose()
                    Catch
                    End Try
                Case "SOILCHANGE"

                    Dim FRMSOILchanges As New FRM_ChangeCommand(-1, nDS, MyN, IND2)
                    Try
                        FRMSOILchanges.Dispose()
                    Catch ex As Exception

                    End Try
            End Select
        Catch ex As Exception

        End Try

        Dim Typ_Str As String
        Dim imIndex As Integer
        Try
            Dim TT As String = TreeElType.ToUpper
            ' The node's current text and icon are the defaults, so kinds without a case here,
            ' such as WEL, MATCHANGE and SOILCHANGE, keep them. If TreeElType is Nothing, ToUpper
            ' throws and the node is left unchanged.
            Typ_Str = TR.SelectedNode.Text
            imIndex = TR.SelectedNode.ImageIndex
            Select Case TT

                Case "ST"
                    Typ_Str = GET_ClassicalAssumptions(DS.Stages(MyN), " ")
                    imIndex = 46
                Case "WAT"
                    Typ_Str = Get_WaterStageTreeText(nDS, MyN, IND2, DesignSections)

                    imIndex = 46

                    ' Modes 1 to 4 map to icons 47 to 50; any other mode keeps 46.
                    Select Case DesignSections(nDS).Water(IND2).Mode(MyN)
                        Case 1
                            imIndex += 1
                        Case 2
                            imIndex += 2
                        Case 3
                            imIndex += 3
                        Case 4
                            imIndex += 4

                    End Select
                Case "SP"
                    Typ_Str = Get_SupportStageTreeText(nDS, MyN, IND2, DesignSections)

                    imIndex = 0
                    ' An inactive support gets icon 0; an active support of type 2 gets 51 + 2 =
                    ' 53.
                    If DS.Supports(IND2).IsActive(MyN) Then imIndex = 51 + DS.Supports(IND2).Type
                Case "SUR"

                    Typ_Str = Get_SurchargeStageTreeText(nDS, MyN, IND2, DesignSections)

                    imIndex = 0
                    If DS.Surcharges(IND2).IsActive(MyN) Then
                        ' Active surcharges use 58 on the wall and 57 otherwise; line loads use 60
                        ' and 59, and prescribed loads use 61.
                        If DS.Surcharges(IND2).IsOnWall Then imIndex = 58 Else imIndex = 57


                    End If

                Case "LLOAD"

                    Typ_Str = Get_LineLoadStageTreeText(nDS, MyN, IND2, DesignSections)
                    imIndex = 0
                    If DS.LineLoads(IND2).IsActive(MyN) Then
                        If DS.LineLoads(IND2).IsOnWall Then imIndex = 60 Else imIndex = 59


                    End If
                Case "PRE"

                    Typ_Str = Get_PrescribedStageTreeText(nDS, MyN, IND2, DesignSections)
                    imIndex = 0
                    If DS.PrescribedLoads(IND2).IsActive(MyN) Then
                        imIndex = 61


                    End If


            End Select
            ' An empty text from a helper removes the node instead of relabelling it.
            If Typ_Str <> "" Then
                TR.SelectedNode.Text = Typ_Str
                TR.SelectedNode.SelectedImageIndex = imIndex
                TR.SelectedNode.ImageIndex = imIndex
            Else
                TR.SelectedNode.Remove()
            End If
        Catch ex As Exception
        End Try
        Try

            ' This uses the form-level section index and its current stage, not the nDS and MyN
            ' parameters.
            Update_CALC_TOOL_TabsGen(DesignSections(nDesignSection).StageCur)
        Catch ex As Exception
        End Try


        If CHANGES_WATER Then
            Try
                ' The tree is rebuilt before the GUI update on the next step, and only after a
                ' water edit.
                Update_TreeALL(TR, False, 0, True)
            Catch

            End Try
        End If
        Try
            If CHANGES_WATER Then UpdateNewGUIdesignSection(DesignSections(nDesignSection), DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur))
        Catch ex As Exception

        End Try
    End Sub


End Class
