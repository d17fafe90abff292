' Compiled only when the conditional constant ZalreRelVer equals "2009", these routines remove or
' insert one construction stage across every per-stage array of a design section. The delete
' routines move each entry after the removed index down one slot and then shrink the array.
' InsertStage first grows the stage lists, then copies each stage one slot upward from the end
' down to the insertion point, and finally shifts the stage indices held by walls, loads,
' footings, buildings, crews and soil changes. The copy helpers duplicate surface profiles and
' pressure diagrams between stages.
#If ZalreRelVer = "2009" Then
Imports NORNETO.ZalreRelModule
Imports NORNETO.MOD_Buildings
Imports correlationControl
Imports NORNETO.MODwater

Partial Module ModMain
    ''================ delete Line Load of a Stage===========================================
    Public Sub Del_Stage_LineLoads(ByRef L() As LineLoad, ByVal MyN As Integer, ByVal nST As Integer)
        Dim I As Integer
        Dim J As Integer
        Dim J1 As Integer
        Dim N1 As Integer
        Dim n11 As Integer
        Dim n12 As Integer
        Dim N2 As Integer
        ' nST is the current upper stage index. Example: nST=4 and MyN=1 gives slots 1..3 taking
        ' 2..4, and each array then shrinks to 0..3. When MyN equals nST nothing is moved or
        ' resized.
        n12 = L.GetUpperBound(0)
        If MyN < nST Then
            For J = 0 To n12

                For I = MyN To nST - 1
                    J1 = I + 1
                    L(J).IsActive(I) = L(J).IsActive(J1)
                    L(J).Px(I) = L(J).Px(J1)
                    L(J).Pz(I) = L(J).Pz(J1)
                    L(J).Z(I) = L(J).Z(J1)
                Next I
                I = nST - 1
                ReDim Preserve L(J).IsActive(I)
                ReDim Preserve L(J).Px(I)
                ReDim Preserve L(J).Pz(I)
                ReDim Preserve L(J).Z(I)
            Next J

        End If
    End Sub

    ''================ delete Surcharge of a Stage===========================================
    Public Sub Del_Stage_Surcharges(ByRef S() As Surcharge, ByVal MyN As Integer, ByVal nST As Integer)
        Dim I As Integer
        Dim J As Integer
        Dim J1 As Integer
        Dim N1 As Integer
        Dim n11 As Integer
        Dim n12 As Integer
        Dim N2 As Integer
        ' Each field is stored as a 2-by-stage array. The stage is the last dimension because
        ' ReDim Preserve can only change the last dimension. That is why the shrink below keeps
        ' the first bound at 1.
        n12 = S.GetUpperBound(0)
        If MyN < nST Then
            For J = 0 To n12

                For I = MyN To nST - 1
                    J1 = I + 1
                    S(J).IsActive(I) = S(J).IsActive(J1)
                    S(J).qX(0, I) = S(J).qX(0, J1)
                    S(J).qX(1, I) = S(J).qX(1, J1)
                    S(J).qZ(0, I) = S(J).qZ(0, J1)
                    S(J).qZ(1, I) = S(J).qZ(1, J1)
                    S(J).Z(0, I) = S(J).Z(0, J1)
                    S(J).Z(1, I) = S(J).Z(1, J1)
                Next I
                I = nST - 1
                ReDim Preserve S(J).IsActive(I)
                ReDim Preserve S(J).qX(1, I)
                ReDim Preserve S(J).qZ(1, I)
                ReDim Preserve S(J).Z(1, I)
            Next J

        End If
    End Sub

    ''================ delete Water head of a Stage===========================================
    Public Sub Del_Stage_Water(ByRef W As GroundWater, ByVal MyN As Integer, ByVal nST As Integer)
        Dim I As Integer
        Dim n11 As Integer
        Dim J1 As Integer
        Dim n12 As Integer
        Dim N1 As Integer
        Dim n2 As Integer
        Dim ERR As Exception
        ' Only the shift depends on MyN < nST. The shrink below runs every time, so deleting the
        ' last stage (MyN = nST) just trims that final slot.
        If MyN < nST Then


            For I = MyN To nST - 1
                J1 = I + 1
                W.Dexc(I) = W.Dexc(J1)
                W.Z(I) = W.Z(J1)
                W.Zexc(I) = W.Zexc(J1)
                W.Type(I) = W.Type(J1)
                W.Mode(I) = W.Mode(J1)
                W.UseLining(I) = W.UseLining(J1)
                W.UpdatePressures(I) = W.UpdatePressures(J1)
                W.ConstantHead(I) = W.ConstantHead(J1)
                W.UsePorePressureLines(I) = W.UsePorePressureLines(J1)
                ' Any exception from the custom surface copy is swallowed. The remaining fields
                ' and stages still shift.
                Try
                    W.CustomSurface(I).Copy(W.CustomSurface(J1), W.CustomSurface(I))
                Catch ERR
                End Try
            Next I
        End If
        I = nST - 1
        ReDim Preserve W.Dexc(I)
        ReDim Preserve W.Z(I)
        ReDim Preserve W.Zexc(I)
        ReDim Preserve W.Type(I)
        ReDim Preserve W.Mode(I)
        ReDim Preserve W.UseLining(I)
        ReDim Preserve W.UpdatePressures(I)
        ReDim Preserve W.ConstantHead(I)
        ReDim Preserve W.CustomSurface(I)
        ReDim Preserve W.UsePorePressureLines(I)
    End Sub

    ''================ insert new Stage in position MyN===========================================
    ' If the new stage is inserted in the last position the values of the
    '    last stage are considered constant and are assigned to the rest of the stages
    Public Sub InsertStage(ByRef ST() As Stage, ByVal MyN As Integer, ByRef DS As DesignSection)

        Dim N1 As Integer
        Dim J1 As Integer

        Dim II As Integer

        Dim n11 As Integer
        Dim n12 As Integer
        Dim iC As Integer
        Dim nF As Integer

        ' N1 keeps the old last index. StageName is captured only when appending after the last
        ' stage, because that name is moved to the new final slot at the end.
        DS.Nstages = ST.GetUpperBound(0)
        N1 = DS.Nstages
        Dim StageName As String
        If MyN = N1 Then
            StageName = DS.Stages(MyN).Name
        End If
        DS.Nstages = DS.Nstages + 1
        J1 = DS.Nstages
        ' AddStage grows DS.Stages by one slot. The right-wall stages and water, when used, are
        ' grown the same way so all stage lists keep equal length.
        AddStage(DS.Stages, DS.Nstages, DS)
        If DS.UseRightWall Then
            Try
                AddStage_ForStage(DS.StagesR, J1, False)
                AddStageForWater(DS.Water(1), DS.StagesR.GetUpperBound(0), DS.StagesR)
            Catch ERR As Exception
            End Try
        End If

        If (MyN) < N1 Then
            ' The loop runs from the top down so each source slot is read before it is
            ' overwritten. Example: N1=3 and MyN=1 give Nstages=4 and copies 3→4, 2→3, 1→2. Slot 1
            ' keeps its old data until renamed below.
            For iC = DS.Nstages To MyN + 1 Step -1
                DS.Stages(iC).Name = DS.Stages(iC - 1).Name
                CopyStage_Surface(ST, iC - 1, iC)
                CopyStage_Wall(DS.MyWall(0), iC - 1, iC)
                If DS.UseRightWall Then
                    Try
                        CopyStage_Surface(DS.StagesR, iC - 1, iC)
                    Catch ERR As Exception
                    End Try
                    Try
                        CopyStage_Wall(DS.MyWall(1), iC - 1, iC)
                    Catch ERR As Exception
                    End Try
                    Try
                        CopyStage_Water(DS.Water(1), iC - 1, iC)
                    Catch ERR As Exception
                    End Try
                End If
                ' Each subsystem has its own Try so one failure does not stop the others.
                ' GetUpperBound on a Nothing array throws, which skips that copy through the
                ' Catch.
                Try
                    n11 = DS.Surcharges.GetUpperBound(0)
                    CopyStage_Surcharges(DS.Surcharges, iC - 1, iC)
                    AdjustSurfaceLoads(DS)
                Catch ERR As Exception
                End Try
                Try
                    n11 = DS.LineLoads.GetUpperBound(0)
                    CopyStage_LineLoads(DS.LineLoads, iC - 1, iC)
                Catch ERR As Exception
                End Try
                Try
                    CopyStage_Water(DS.Water(0), iC - 1, iC)
                Catch ERR As Exception
                End Try
                Try
                    CopyStage_Supports(DS.Supports, iC - 1, iC)
                Catch ERR As Exception
                End Try
            Next iC
            ' Once the shift loop ends, objects that track stages by index get their own
            ' InsertStage at MyN.
            Try
                n12 = Footings.GetUpperBound(0)
                For iC = 0 To n12
                    Insert_Stage_For_Footing(Footings(iC), MyN, DS.Stages, DS.MyWall(0))
                Next iC
            Catch ERR As Exception
            End Try
            Try
                DS.WallElements(0).InsertStage(MyN, DS.WallElements)
            Catch ERR As Exception
            End Try
            Try
                DS.WaleBeams(0).InsertStage(MyN, False, DS.WaleBeams)
            Catch
            End Try
            ' The inserted stage becomes zero-length. It starts and ends at the start date of slot
            ' MyN+1, which now holds the former stage MyN.
            Try
                DS.Stages(MyN).Stage_StartDate = DS.Stages(MyN + 1).Stage_StartDate
                DS.Stages(MyN).Stage_EndDate = DS.Stages(MyN + 1).Stage_StartDate
                DS.Stages(MyN).Stage_Duration = 0
                DS.Stages(MyN).Stage_Overlap = 0
            Catch
            End Try
            Try
                Insert_StageForCrews(MOD_ProjectManagement.TEAM, MyN)
            Catch
            End Try
            Try
                n11 = Buildings.GetUpperBound(0)
                For iC = 0 To n11
                    InsertStage_ForBuilding(Buildings(iC), MyN, ST, DS.MyWall(0))
                Next iC
            Catch
            End Try
            ' IsActive is shifted up one slot but not resized, so it must already reach the new
            ' upper stage index. IsActive(MyN) keeps its previous value. One exception ends the
            ' shifting for all remaining loads.
            Try
                n11 = DS.PrescribedLoads.GetUpperBound(0)
                For iC = 0 To n11
                    If MyN < DS.Stages.GetUpperBound(0) Then
                        For II = DS.Stages.GetUpperBound(0) To MyN + 1 Step -1
                            DS.PrescribedLoads(iC).IsActive(II) = DS.PrescribedLoads(iC).IsActive(II - 1)
                        Next II
                    End If
                Next iC
            Catch

            End Try
            Try
                n11 = DS.MomentLoads.GetUpperBound(0)
                For iC = 0 To n11
                    DS.MomentLoads(iC).InsertStage(MyN)
                Next iC
            Catch
            End Try
            ' nACT moves only when it is at or after the insertion point, while nFIN is raised for
            ' every change. Example: with MyN=2, nACT 2 and nFIN 4 become 3 and 5, while nACT 1
            ' stays 1.
            Try
                n11 = DS.Soil_Changes.GetUpperBound(0)
                For iC = 0 To n11
                    If DS.Soil_Changes(iC).nACT >= MyN Then
                        DS.Soil_Changes(iC).nACT += 1
                    End If
                    DS.Soil_Changes(iC).nFIN += 1
                Next iC
            Catch ERR As Exception
            End Try

        End If
        ' When appending (MyN = N1), the loop above was skipped, so the old last stage keeps its
        ' data but gets this default name. The block below then gives the new final slot the saved
        ' name. Example: a last stage "Excavation" at index 3 becomes "New stage 3", and index 4
        ' is named "Excavation".
        DS.Stages(MyN).Name = "New stage " & CStr(MyN)
        If DS.UseRightWall Then DS.StagesR(MyN).Name = DS.Stages(MyN).Name


        If MyN = N1 Then
            n11 = DS.Stages.GetUpperBound(0)
            DS.Stages(n11).Name = StageName
            If DS.UseRightWall Then DS.StagesR(n11).Name = StageName
        End If

    End Sub

    Public Sub CopyStage_Surface(ByRef ST() As Stage, ByVal MyN1 As Integer, MyN2 As Integer)


        Dim N1 As Integer
        Dim I As Integer
        Dim n11 As Integer
        Dim n12 As Integer
        Dim N2 As Integer
        Dim n21 As Integer
        ' The target surfaces take the source length, truncating or extending via Preserve. The
        ' source arrays must exist, because GetUpperBound on Nothing throws to the caller.
        n11 = ST(MyN1).SurfaceL.GetUpperBound(0)
        n21 = ST(MyN1).SurfaceR.GetUpperBound(0)
        ReDim Preserve ST(MyN2).SurfaceL(n11)
        ReDim Preserve ST(MyN2).SurfaceR(n21)

        For I = 0 To n11
            ST(MyN2).SurfaceL(I) = ST(MyN1).SurfaceL(I)
        Next I
        For I = 0 To n21
            ST(MyN2).SurfaceR(I) = ST(MyN1).SurfaceR(I)
        Next I

        'PRESSURES

        'Drained Pressure
        n11 = ST(MyN1).DR_PRESS.Y.GetUpperBound(0)
        ' ReDim without Preserve is enough here because every entry of Y and P is overwritten from
        ' the source.
        ReDim ST(MyN2).DR_PRESS.Y(n11)
        ReDim ST(MyN2).DR_PRESS.P(n11)
        For I = 0 To n11
            ST(MyN2).DR_PRESS.Y(I) = ST(MyN1).DR_PRESS.Y(I)
            ST(MyN2).DR_PRESS.P(I) = ST(MyN1).DR_PRESS.P(I)
        Next I

        'Undrained Prerssures After Excavation LEFT
        n11 = ST(MyN1).UPRESSL.Y.GetUpperBound(0)
        ReDim ST(MyN2).UPRESSL.Y(n11)
        ReDim ST(MyN2).UPRESSL.P(n11)
        For I = 0 To n11
            ST(MyN2).UPRESSL.Y(I) = ST(MyN1).UPRESSL.Y(I)
            ST(MyN2).UPRESSL.P(I) = ST(MyN1).UPRESSL.P(I)
        Next
        n11 = ST(MyN1).UPRESSR.Y.GetUpperBound(0)
        ReDim ST(MyN2).UPRESSR.Y(n11)
        ReDim ST(MyN2).UPRESSR.P(n11)
        For I = 0 To n11
            ST(MyN2).UPRESSR.Y(I) = ST(MyN1).UPRESSR.Y(I)
            ST(MyN2).UPRESSR.P(I) = ST(MyN1).UPRESSR.P(I)
        Next I
        ' The method settings are copied after the surfaces and pressures, using fixed flags.
        CopyStage_Methods(ST(MyN1), ST(MyN2), False, True, False)
    End Sub

    ''' <summary>
    ''' This works like CopyStage_Surface but takes two Stage variables, and copying the methods is
    ''' optional.
    ''' </summary>
    Public Sub CopyStage_Surfaces(ByRef ST1 As Stage, ByRef ST2 As Stage, ByRef CopyMethodsB As Boolean)


        Dim N1 As Integer
        Dim I As Integer
        Dim n11 As Integer
        Dim n12 As Integer
        Dim N2 As Integer
        n11 = ST1.SurfaceL.GetUpperBound(0)
        n12 = ST1.SurfaceR.GetUpperBound(0)
        ReDim Preserve ST2.SurfaceL(n11)
        ReDim Preserve ST2.SurfaceR(n12)

        For I = 0 To n11
            ST2.SurfaceL(I) = ST1.SurfaceL(I)
        Next I
        For I = 0 To n12
            ST2.SurfaceR(I) = ST1.SurfaceR(I)
        Next I
        ' Here the methods copy runs before the pressures. A missing pressure array only aborts
        ' the pressure part, through the Try below.
        If CopyMethodsB = True Then CopyStage_Methods(ST1, ST2, False, True, False)
        Try
            'DRAIN PRESURE
            n11 = ST1.DR_PRESS.Y.GetUpperBound(0)
            ReDim ST2.DR_PRESS.Y(n11)
            ReDim ST2.DR_PRESS.P(n11)
            For I = 0 To n11
                ST2.DR_PRESS.Y(I) = ST1.DR_PRESS.Y(I)
                ST2.DR_PRESS.P(I) = ST1.DR_PRESS.P(I)
            Next
            'UNDRAINED PRESSURES LEFT
            n11 = ST1.UPRESSL.Y.GetUpperBound(0)
            ReDim ST2.UPRESSL.Y(n11)
            ReDim ST2.UPRESSL.P(n11)
            For I = 0 To n11
                ST2.UPRESSL.Y(I) = ST1.UPRESSL.Y(I)
                ST2.UPRESSL.P(I) = ST1.UPRESSL.P(I)
            Next
            'UNDRAINED PRESSURES RIGHT
            n11 = ST1.UPRESSR.Y.GetUpperBound(0)

            ReDim ST2.UPRESSR.Y(n11)
            ReDim ST2.UPRESSR.P(n11)
            For I = 0 To n11
                ST2.UPRESSR.Y(I) = ST1.UPRESSR.Y(I)
                ST2.UPRESSR.P(I) = ST1.UPRESSR.P(I)
            Next
        Catch ERR As Exception
        End Try

    End Sub

    Public Sub Copy_Surface(ByRef S1() As Dpoint, ByRef S2() As Dpoint)
        Dim I As Integer
        Dim n As Integer
        ' An empty source (upper bound -1) returns early and leaves S2 untouched. Otherwise S2 is
        ' resized to S1's length and only X and Y are copied, field by field.
        n = S1.GetUpperBound(0)
        If n < 0 Then Exit Sub
        ReDim Preserve S2(n)
        For I = 0 To n
            S2(I).X = S1(I).X
            S2(I).Y = S1(I).Y
        Next I
    End Sub
End Module
#End If
