' Keeps linked design sections in step when stages are added, deleted or inserted, and when
' results or slope settings are refreshed. Each group routine finds the linked children of a
' section's parent and copies the parent into each child. It then edits each child before the
' parent and finally repairs repeated stage names. The single-section overloads do the stage edit
' and keep Nstages equal to the upper bound of Stages.
Option Strict Off
Option Explicit On

Partial Module MOD_DesignSections


#Region "Link functions"
    ''' <summary>
    ''' Collects, in ascending order, the indexes in the global DesignSections whose link flag is
    ''' set and whose LinkIndex equals the parent of nDES. The table stays Nothing when nothing
    ''' matches, which callers test before looping.
    ''' </summary>
    Public Sub FindAllChildrenIndexes(ByRef ChildrenIndexTable() As Integer, _
                                       ByVal nDES As Integer)
        ChildrenIndexTable = Nothing
        Dim i As Integer
        Dim N As Integer = DesignSections.GetUpperBound(0)
        ' Starting at -1 lets the first match size the table to index 0, and each later match
        ' grows it by one; matches at 2 and 5 give {2, 5}.
        Dim iCount As Integer = -1
        Dim nParent As Integer = GetMyDSparent(DesignSections, nDES)

        For i = 0 To N
            If DesignSections(i).LinkToDesignSection = True And _
                DesignSections(i).LinkIndex = nParent Then
                iCount = iCount + 1
                ReDim Preserve ChildrenIndexTable(iCount)
                ChildrenIndexTable(iCount) = i
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Clears calculated results of the section, then clears each linked child and re-copies the
    ''' parent into it; a failure on one child is swallowed and the loop moves on.
    ''' </summary>
    Public Sub ExamineAllLinks(ByRef nSection As Integer, ByRef DS() As DesignSection)
        Dim i As Integer, j As Integer
        Dim ChildrenIndexTable() As Integer
        FindAllChildrenIndexes(ChildrenIndexTable, nSection)
        Dim nDSparent As Integer = GetMyDSparent(DS, nSection)
        ResetCalculatedDesignSection(DS(nSection), False)

        If ChildrenIndexTable Is Nothing = False Then
            Dim mx As Integer = ChildrenIndexTable.GetUpperBound(0)
            For i = 0 To mx
                Try
                    j = ChildrenIndexTable(i)
                    ResetCalculatedDesignSection(DS(j), False)
                    ' Only the first six copy flags are True, so just part of the parent's data is
                    ' copied; the stage routines below use the same pattern.
                    Copy_DesignSection(DS(nDSparent), DS(j), True, True, True, True, True, True, False, False, False, False)
                Catch ex As Exception
                End Try
            Next i
        End If
    End Sub


    ''' <summary>
    ''' The range comes from the global DesignSections rather than from DS, so both arrays need the
    ''' same bounds.
    ''' </summary>
    Public Sub ResetALLDesignSections(ByRef DS() As DesignSection)
        Dim i As Integer
        Dim N As Integer = DesignSections.GetUpperBound(0)
        For i = 0 To N
            ResetCalculatedDesignSection(DS(i), False)
        Next i
    End Sub
    Public Sub ExamineAllLinksSlope(ByRef nSection As Integer, ByRef DS() As DesignSection)
        Dim i As Integer, j As Integer, k As Integer
        Dim ChildrenIndexTable() As Integer
        FindAllChildrenIndexes(ChildrenIndexTable, nSection)
        Dim nDSparent As Integer = GetMyDSparent(DS, nSection)
        ResetCalculatedDesignSectionSlope(DS(nSection))

        If ChildrenIndexTable Is Nothing = False Then
            Dim mx As Integer = ChildrenIndexTable.GetUpperBound(0)
            For i = 0 To mx
                Try
                    j = ChildrenIndexTable(i)
                    ResetCalculatedDesignSectionSlope(DS(j))

                    CopySlopeSearch(DS(nDSparent).SlopeSR(0), DS(j).SlopeSR(0), False)
                Catch ex As Exception
                End Try

                ' A separate Try lets the stage flags be copied even if the slope search copy
                ' failed; the bound comes from the parent, so a child with fewer stages stops at
                ' its own end.
                Try
                    'copy analysis settings
                    Dim lx As Integer = DS(nDSparent).Stages.GetUpperBound(0)
                    For k = 0 To lx
                        DS(j).Stages(k).AnalyzeSlopeStability = DS(nDSparent).Stages(k).AnalyzeSlopeStability
                    Next k

                    If DS(nDSparent).UseRightWall Then
                        Dim lrx As Integer = DS(nDSparent).StagesR.GetUpperBound(0)
                        For k = 0 To lrx
                            DS(j).StagesR(k).AnalyzeSlopeStability = DS(nDSparent).StagesR(k).AnalyzeSlopeStability
                        Next k
                    End If
                Catch ex As Exception
                End Try
            Next i
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Adds a stage to the whole linked group: children are refreshed from the parent and extended
    ''' first, then the parent, then repeated names are repaired in the parent and each child.
    ''' </summary>
    Public Sub AddStageDS(ByRef DS() As DesignSection, ByRef nSection As Integer)
        Dim i As Integer, j As Integer
        Dim ChildrenIndexTable() As Integer
        FindAllChildrenIndexes(ChildrenIndexTable, nSection)
        Dim nDSparent As Integer = GetMyDSparent(DS, nSection)

        ' PRIMA ESAMINO I FIGLI
        If ChildrenIndexTable Is Nothing = False Then
            Dim mx As Integer = ChildrenIndexTable.GetUpperBound(0)
            For i = 0 To mx
                Try
                    j = ChildrenIndexTable(i)
                    ' Copying first means the child's new stage is built from the parent's stages
                    ' as they were before the parent grew.
                    Copy_DesignSection(DS(nDSparent), DS(j), True, True, True, True, True, True, False, False, False, False)
                    AddStageDS(DS(j))
                Catch ex As Exception
                End Try
            Next i
        End If

        ' POI IL PROGENITORE
        ' PER AGGIUNGERE UNO STAGE E CORREGGERE LE STRUTTURE SOLO DEL
        ' PROGENITORE, E DI TRANSFERIRLE POI COLLEGATE AGLI ALTRI
        AddStageDS(DS(nDSparent))

        ExamineStageNames(DS(nDSparent))

        ' POI DI NUOVO I FIGLI
        If ChildrenIndexTable Is Nothing = False Then
            Dim mx As Integer = ChildrenIndexTable.GetUpperBound(0)
            For i = 0 To mx
                j = ChildrenIndexTable(i)
                ExamineStageNames(DS(j))
            Next i
        End If

    End Sub
    ''' <summary>
    ''' Appends a stage and makes it current; with stages 0..3, AddStage is asked for stage 4 and
    ''' Nstages and StageCur both end at 4.
    ''' </summary>
    Public Sub AddStageDS(ByRef DS As DesignSection)

        ResetCalculatedDesignSection(DS, False)
        DS.Nstages = DS.Stages.GetUpperBound(0)

        Call AddStage(DS.Stages, DS.Nstages + 1, DS)
        DS.Nstages = DS.Stages.GetUpperBound(0)
        DS.StageCur = DS.Nstages
        ' Right-side stages and the second water entry grow only with a right wall and a MyWall
        ' entry beyond index 0; errors there leave the left-side addition in place.
        If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then
            Try
                AddStage_ForStage(DS.StagesR, DS.Nstages, False)
                MODwater.AddStageForWater(DS.Water(1), DS.Nstages, DS.StagesR)
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Deletes stage MyN across the linked group, children first; with ResetStageCur, StageCur is
    ''' clamped to the new last index, so 5 with stages now 0..4 becomes 4.
    ''' </summary>
    Public Sub DeleteStageDS(ByRef DS() As DesignSection, ByRef nSection As Integer, ByRef MyN As Integer, ByRef ResetStageCur As Boolean)
        Dim i As Integer, j As Integer

        Dim ChildrenIndexTable() As Integer
        FindAllChildrenIndexes(ChildrenIndexTable, nSection)
        Dim nDSparent As Integer = GetMyDSparent(DS, nSection)

        ' PRIMA ESAMINO I FIGLI
        If ChildrenIndexTable Is Nothing = False Then
            Dim mx As Integer = ChildrenIndexTable.GetUpperBound(0)
            For i = 0 To mx
                Try
                    j = ChildrenIndexTable(i)
                    Copy_DesignSection(DS(nDSparent), DS(j), True, True, True, True, True, True, False, False, False, False)
                    Call DeleteStageDS(DS(j), MyN)
                    If ResetStageCur Then DS(j).StageCur = Math.Min(DS(j).StageCur, DS(j).Stages.GetUpperBound(0))
                Catch ex As Exception
                End Try
            Next i
        End If

        ' POI IL PROGENITORE
        ' PER AGGIUNGERE UNO STAGE E CORREGGERE LE STRUTTURE SOLO DEL
        ' PROGENITORE, E DI TRANSFERIRLE POI COLLEGATE AGLI ALTRI
        Call DeleteStageDS(DS(nDSparent), MyN)
        If ResetStageCur Then DS(nDSparent).StageCur = Math.Min(DS(nDSparent).StageCur, DS(nDSparent).Stages.GetUpperBound(0))

    End Sub
    ''' <summary>
    ''' Clears the global IsCalculated flag and keeps the pre-deletion count in Nsave for the wall
    ''' and water deletions. A main deletion error is shown in a message box; each right-side part
    ''' has its own Try.
    ''' </summary>
    Public Sub DeleteStageDS(ByRef DS As DesignSection, ByRef MyN As Integer)

        IsCalculated = False
        Dim Nsave As Integer
        Try
            DS.Nstages = DS.Stages.GetUpperBound(0)
            Nsave = DS.Nstages
            Call ModMain.DeleteStage(DS.Stages, MyN, DS)
        Catch ex As Exception
            Dim S As String
            S = "DEEP: ERROR DELETING STAGE"
            MsgBox(ex.ToString, , S)
        End Try
        If DS.UseRightWall Then
            Try
                ModMain.Del_Stage(DS.StagesR, MyN, False)
            Catch ex As Exception
            End Try
            Try
                Del_Stage_Wall(DS.MyWall(1), MyN, Nsave)
            Catch ex As Exception
            End Try
            Try
                Del_Stage_Water(DS.Water(1), MyN, Nsave)
            Catch ex As Exception
            End Try
        End If
        ResetCalculatedDesignSection(DS, False)
        DS.Nstages = DS.Stages.GetUpperBound(0)

    End Sub
    ''' <summary>
    ''' Inserts a stage at MyN across the linked group in the same order as AddStageDS.
    ''' </summary>
    Public Sub InsertStageDS(ByRef DS() As DesignSection, ByRef nSection As Integer, ByRef MyN As Integer)
        Dim i As Integer, j As Integer
        Dim ChildrenIndexTable() As Integer
        FindAllChildrenIndexes(ChildrenIndexTable, nSection)
        Dim nDSparent As Integer = GetMyDSparent(DS, nSection)

        ' PRIMA ESAMINO I FIGLI
        If ChildrenIndexTable Is Nothing = False Then
            Dim mx As Integer = ChildrenIndexTable.GetUpperBound(0)
            For i = 0 To mx
                Try
                    j = ChildrenIndexTable(i)
                    Copy_DesignSection(DS(nDSparent), DS(j), True, True, True, True, True, True, False, False, False, False)
                    Call InsertStage(DS(j).Stages, MyN, DS(j))
                    ResetCalculatedDesignSection(DS(j), False)
                Catch ex As Exception
                End Try
            Next i
        End If

        ' POI IL PROGENITORE
        ' PER AGGIUNGERE UNO STAGE E CORREGGERE LE STRUTTURE SOLO DEL
        ' PROGENITORE, E DI TRANSFERIRLE POI COLLEGATE AGLI ALTRI
        Call InsertStage(DS(nDSparent).Stages, MyN, DS(nDSparent))
        ResetCalculatedDesignSection(DS(nDSparent), False)

        ExamineStageNames(DS(nDSparent))
        ' POI DI NUOVO I FIGLI
        If ChildrenIndexTable Is Nothing = False Then
            Dim mx As Integer = ChildrenIndexTable.GetUpperBound(0)
            For i = 0 To mx
                j = ChildrenIndexTable(i)
                ExamineStageNames(DS(j))
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Compares every pair i &gt; j from the last stage down and renames the earlier duplicate. If
    ''' the name in upper case is the default label for i, stage j gets its own default label:
    ''' stages 2 and 3 both named "Stage 3" make stage 2 "Stage 2". Other repeats get an asterisk,
    ''' so "Excavation" becomes "Excavation*". Fewer than two stages are skipped.
    ''' </summary>
    Public Sub ExamineStageNames(ByRef DS As DesignSection)

        Dim i As Integer, j As Integer
        Dim Nstages As Integer = DS.Stages.GetUpperBound(0)
        If Nstages > 0 Then
            Dim STA As String = "STAGE "
            Dim sta2 As String = "Stage "
            If LangNumber = 1 Then
                STA = "FASE "
                sta2 = "Fase "
            End If

            For i = Nstages To 1 Step -1
                For j = i - 1 To 0 Step -1
                    If DS.Stages(i).Name = DS.Stages(j).Name Then
                        ' redo i miei nomi since I added stages

                        If DS.Stages(j).Name.ToUpper = STA & (i) Then
                            ' the Stage() for this stage was copied from stage #j
                            ' please rename this stage(j)
                            DS.Stages(j).Name = sta2 & (j)
                        Else
                            DS.Stages(j).Name = DS.Stages(j).Name & "*"
                        End If
                        ' The right-side stage at the same index takes the same name.
                        If DS.UseRightWall Then DS.StagesR(j).Name = DS.Stages(j).Name
                    End If
                Next j
            Next i
        End If
    End Sub
    ''' <summary>
    ''' On Error Resume Next lets the loop go on past a section whose translation fails.
    ''' </summary>
    Public Sub Translate_DSnames(ByVal Lnumber As Integer)
        Dim ii As Integer
        On Error Resume Next
        For ii = 0 To DesignSections.GetUpperBound(0)
            Call Translate_DS_Name(DesignSections(ii), Lnumber)
        Next
    End Sub
    ''' <summary>
    ''' Lnumber 1 turns "Stage"/"stage" into "Fase"/"fase"; any other value does the reverse.
    ''' Replace is case-sensitive, so "STAGE" is left as it is; right-side names change only with a
    ''' right wall.
    ''' </summary>
    Public Sub Translate_DS_Name(ByRef DS As DesignSection, ByRef Lnumber As Integer)

        Dim S As String, s2 As String, SL As String, sl2 As String, JJ As Integer, n As Integer, nr As Integer
        If Lnumber = 1 Then
            S = "Stage"
            s2 = "stage"
            SL = "Fase"
            sl2 = "fase"
        Else
            S = "Fase"
            s2 = "fase"
            SL = "Stage"
            sl2 = "stage"
        End If

        On Error Resume Next
        If DS.UseRightWall Then
            n = DS.Stages.GetUpperBound(0)
            For JJ = 0 To n
                DS.Stages(JJ).Name = DS.Stages(JJ).Name.Replace(S, SL)
                DS.Stages(JJ).Name = DS.Stages(JJ).Name.Replace(s2, sl2)
            Next
            nr = DS.StagesR.GetUpperBound(0)
            For JJ = 0 To nr
                DS.StagesR(JJ).Name = DS.StagesR(JJ).Name.Replace(S, SL)
                DS.StagesR(JJ).Name = DS.StagesR(JJ).Name.Replace(s2, sl2)
            Next
        Else
            n = DS.Stages.GetUpperBound(0)
            For JJ = 0 To n
                DS.Stages(JJ).Name = DS.Stages(JJ).Name.Replace(S, SL)
                DS.Stages(JJ).Name = DS.Stages(JJ).Name.Replace(s2, sl2)
            Next
        End If
    End Sub
End Module
