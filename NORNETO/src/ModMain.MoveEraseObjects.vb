' Shifts a design section's geometry by a horizontal offset DX and a vertical offset DZ, and
' removes single entries from support, surcharge, line-load and surface-point arrays. Move_All is
' the entry point for shifting: it checks its flags and hands each chosen group to the matching
' Move_ routine, which adds the offsets in place through ByRef parameters. Each Erase_ routine
' copies every entry after the removed one down by one slot and then shrinks the array.
' Recheck_SupportCoord places supports again from the first wall after such edits. Two string
' helpers cut text up to a given delimiter character.
Imports System.Math

Imports DEEP

Imports DEEP.ModExtTools
Imports System.Convert
Imports NORNETO.ModBorings

Partial Module ModMain

    ''' <summary>
    ''' Places each support at the right face of the first wall (X + W), adding the pile offset for
    ''' wall type 0 with UsePileOffset or for wall type 3. For supports of type 1 or 3 with
    ''' AutoLength set in any stage, the free length is twice the distance from that face (plus
    ''' offset) to the last right surface point of stage 0. Example: surface end 20, wall X 0, W
    ''' 0.6, offset 0.4 gives XFrw 19 and Lfree 38. Any exception is swallowed, so a failure partway
    ''' leaves the earlier supports already updated.
    ''' </summary>
    Public Sub Recheck_SupportCoord(ByRef MyW() As Wall, ByRef MySP() As Support, ByRef MyST() As Stage, ByRef DS As MOD_DesignSections.DesignSection)
        Dim i As Integer
        Dim k As Integer
        Dim j As Integer
        Dim NPile As Integer
        Dim XRpile As Double
        Dim Xf As Double
        Dim Offset As Double
        Dim ns As Integer
        Dim XFrw As Double
        If (MyW(0).UsePileOffset And MyW(0).WallType = 0) Or MyW(0).WallType = 3 Then
            Offset = MyW(0).PileOffset
        End If
        Dim N As Integer
        N = MyST(0).SurfaceR.GetUpperBound(0)
        Xf = MyST(0).SurfaceR(N).X
        ns = MyST.GetUpperBound(0)
        XFrw = Xf - MyW(0).X - MyW(0).W - Offset
        Try
            NPile = MySP.GetUpperBound(0)
            For i = 0 To NPile
                ' When the first wall is type 7, the exit happens on the first pass before any
                ' support is touched, so nothing changes.
                If MyW(0).WallType = 7 Then Exit Sub
                MySP(i).X = MyW(0).X + MyW(0).W + Offset
                For k = 0 To ns
                    If MySP(i).AutoLength(k) Then
                        Select Case MySP(i).Type
                            'trefoli
                            Case 0
                            Case 1
                                MySP(i).Lfree = 2 * XFrw
                            Case 2
                            Case 3
                                MySP(i).Lfree = 2 * XFrw
                            Case 4
                            Case 5
                        End Select
                    End If
                    ' A type 0 support whose angle has a negative cosine (between 90 and 270
                    ' degrees) is moved back to the X of its own wall. With a right wall present
                    ' this happens only when WallIndexEnd is negative and differs from WallIndex.
                    If MySP(i).Type = 0 Then
                        If DS.UseRightWall = False Then
                            If System.Math.Cos(MySP(i).Angle * Math.PI / 180.0) < 0.0 Then
                                MySP(i).X = MyW(MySP(i).WallIndex).X
                            End If
                        Else
                            If MySP(i).WallIndexEnd < 0 And MySP(i).WallIndex <> MySP(i).WallIndexEnd Then
                                If System.Math.Cos(MySP(i).Angle * Math.PI / 180.0) < 0.0 Then
                                    MySP(i).X = MyW(MySP(i).WallIndex).X
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Each flag selects one group of objects to shift by DX and DZ. Every group sits in its own
    ''' Try, so a failing group is skipped and the rest still move. Only the graph-setting failure
    ''' shows a message. Borings, Footings and Buildings are used directly here and are not taken
    ''' from DS.
    ''' </summary>
    Public Sub Move_All(DX As Double, DZ As Double, ByRef DS As MOD_DesignSections.DesignSection, MoveProjectInfoB As Boolean, MoveCurrentBoringB As Boolean, MoveAllBoringsB As Boolean, MoveStagesB As Boolean, MoveWallB As Boolean, MoveSupportsB As Boolean, MoveSurchargesB As Boolean, Move3DloadsB As Boolean)
        Dim i As Integer
        Dim j As Integer
        Dim NN As Integer
        If MoveProjectInfoB Then
            Try
                Move_ProjectInfo(DS.ProjectInfo, DX, DZ)
                Move_ProjectInfo(DS.MyInfo, DX, DZ)
            Catch ex As Exception

            End Try
            Try
                Move_GraphSetting(DS.GlobalXY, DX, DZ)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        End If
        ' Moving all borings takes priority; the current boring alone is moved only when the
        ' all-borings flag is off.
        If MoveAllBoringsB Then
            Try
                Move_Borings(Borings, DX, DZ)
            Catch ex As Exception

            End Try
        ElseIf MoveCurrentBoringB Then
            Try
                Move_Boring(Borings(DS.BoringIndex), DX, DZ)
            Catch ex As Exception

            End Try
        End If
        If MoveWallB Then
            Try
                For i = 0 To DS.MyWall.GetUpperBound(0)
                    Move_Wall(DS.MyWall(i), DX, DZ)
                Next
            Catch ex As Exception

            End Try
        End If

        ' Surface polylines of the left stages move first, then those of the right stages when a
        ' right wall is used. Pore-pressure grid points and groundwater lines follow.
        If MoveStagesB Then
            Try
                For i = 0 To DS.Stages.GetUpperBound(0)
                    Move_Stage(DS.Stages(i), DX, DZ)
                Next
            Catch ex As Exception

            End Try
            Try
                If DS.UseRightWall Then
                    For i = 0 To DS.StagesR.GetUpperBound(0)
                        Move_Stage(DS.StagesR(i), DX, DZ)
                    Next
                End If
            Catch ex As Exception

            End Try
            Try
                For i = 0 To DS.Stages.GetUpperBound(0)
                    Move_StageWaterPoints(DS.Stages(i), DX, DZ)
                Next
            Catch ex As Exception

            End Try
            If DS.UseRightWall Then
                Try
                    For i = 0 To DS.StagesR.GetUpperBound(0)
                        Move_StageWaterPoints(DS.StagesR(i), DX, DZ)
                    Next
                Catch ex As Exception

                End Try
            End If

            Try
                For i = 0 To DS.Water.GetUpperBound(0)
                    Move_Water(DS.Water(i), DX, DZ)
                Next
            Catch ex As Exception

            End Try
        End If
        If MoveSupportsB Then
            Try
                Move_Supports(DS.Supports, DX, DZ)
            Catch ex As Exception

            End Try
            Try
                NN = DS.PrescribedLoads.GetUpperBound(0)
                For i = 0 To NN
                    MOD_PrescribedConditions.Move_Prescribed(DS.PrescribedLoads(i), DX, DZ)
                Next
            Catch ex As Exception

            End Try
        End If
        If MoveSurchargesB Then
            Try
                NN = DS.LineLoads.GetUpperBound(0)
                For i = 0 To NN
                    Move_LineLoad(DS.LineLoads(i), DX, DZ)
                Next
            Catch ex As Exception

            End Try
            Try
                NN = DS.Surcharges.GetUpperBound(0)
                For i = 0 To NN
                    Move_Surcharge(DS.Surcharges(i), DX, DZ)
                Next
            Catch ex As Exception

            End Try
            ' Prescribed loads are also moved in the supports group above, so here they are shifted
            ' only when that group did not run.
            Try
                NN = DS.PrescribedLoads.GetUpperBound(0)
                If Not MoveSupportsB Then
                    For i = 0 To NN
                        DS.PrescribedLoads(i).Z += DZ
                        DS.PrescribedLoads(i).X += DX
                    Next
                End If
            Catch ex As Exception

            End Try

            Try
                NN = DS.MomentLoads.GetUpperBound(0)
                For i = 0 To NN
                    DS.MomentLoads(i).Move(DX, DZ)
                Next
            Catch ex As Exception

            End Try

        End If
        ' Buildings receive only the vertical offset.
        If Move3DloadsB Then
            Try
                NN = Footings.GetUpperBound(0)
                For i = 0 To NN
                    Move_Footing(Footings(i), DX, DZ)
                Next
            Catch ex As Exception

            End Try
            Try
                NN = Buildings.GetUpperBound(0)
                For i = 0 To NN
                    Move_Building(Buildings(i), DZ)
                Next
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Shifts the horizontal limits by DX and the vertical limits by DZ.
    ''' </summary>
    Public Sub Move_ProjectInfo(ByRef P As MODprojectInfo.ProjectInformation, DX As Double, DZ As Double)
        P.Left += DX
        P.Right += DX
        P.Top += DZ
        P.Bottom += DZ
    End Sub
    Public Sub Move_GraphSetting(ByRef G As MODgraphs.GraphSetting, DX As Double, DZ As Double)
        G.Xmax += DX
        G.Xmin += DX
        G.Ymax += DZ
        G.Ymin += DZ

    End Sub
    ''' <summary>
    ''' The wall's top, X and each elevation EL(0..Nd) are shifted. If EL is shorter than Nd+1, the
    ''' error is swallowed after Top and X have already moved.
    ''' </summary>
    Public Sub Move_Wall(ByRef MyW As Wall, DX As Double, DZ As Double)
        Dim i As Integer
        MyW.Top = MyW.Top + DZ
        MyW.X = MyW.X + DX
        Try
            For i = 0 To MyW.Nd
                MyW.EL(i) = MyW.EL(i) + DZ
            Next
        Catch ex As Exception

        End Try
    End Sub
    Public Sub Move_Supports(ByRef MySP() As Support, DX As Double, DZ As Double)
        Dim i As Integer
        For i = 0 To MySP.GetUpperBound(0)
            MySP(i).X = MySP(i).X + DX
            MySP(i).Z = MySP(i).Z + DZ
        Next
    End Sub
    ''' <summary>
    ''' A surcharge has two end abscissas X(0) and X(1), and an elevation for each end per stage in
    ''' Z(end, stage). All of these shift together.
    ''' </summary>
    Public Sub Move_Surcharge(ByRef MyS As Surcharge, DX As Double, DZ As Double)
        Dim j As Integer
        Dim NN As Integer
        NN = MyS.Z.GetUpperBound(1)
        MyS.X(0) = MyS.X(0) + DX
        MyS.X(1) = MyS.X(1) + DX
        For j = 0 To NN
            MyS.Z(0, j) = MyS.Z(0, j) + DZ
            MyS.Z(1, j) = MyS.Z(1, j) + DZ
        Next
    End Sub
    ''' <summary>
    ''' The loop bound comes from Pz but is applied to Z, so Z must have at least as many entries as
    ''' Pz.
    ''' </summary>
    Public Sub Move_LineLoad(ByRef MyL As LineLoad, DX As Double, DZ As Double)
        Dim i As Integer
        Dim NN As Integer
        NN = MyL.Pz.GetUpperBound(0)
        MyL.X = MyL.X + DX
        For i = 0 To NN
            MyL.Z(i) = MyL.Z(i) + DZ
        Next
    End Sub
    ''' <summary>
    ''' Both the groundwater level Z and Zexc are shifted for every index, so the two arrays must be
    ''' at least as long as Z.
    ''' </summary>
    Public Sub Move_Water(ByRef W As GroundWater, DX As Double, DZ As Double)
        Dim j As Integer
        Dim NN As Integer
        NN = W.Z.GetUpperBound(0)
        W.X = W.X + DX
        For j = 0 To NN
            W.Z(j) = W.Z(j) + DZ
            W.Zexc(j) = W.Zexc(j) + DZ
        Next
    End Sub
    ''' <summary>
    ''' Applies only a horizontal shift to a stage's initial state. With IniByFlow set, the X of
    ''' every pore-pressure grid point moves. Otherwise the stored abscissa parameters move instead.
    ''' </summary>
    Public Sub MoveStageIni(ByRef S As Stage, DX As Double)

        Dim i As Integer
        Dim k As Integer
        If S.IniByFlow Then
            Dim N0 As Double
            N0 = S.Pwp.GetUpperBound(0)
            Dim N1 As Double
            N1 = S.Pwp.GetUpperBound(1)
            For i = 0 To N0
                For k = 0 To N1
                    S.Pwp(i, k).X = S.Pwp(i, k).X + DX
                Next
            Next
        Else
            S.XairyLef += DX

            S.Ifg0 += DX
            S.Ifg1 += DX
            S.Sdf += DX

            S.Ifa0 += DX
            S.Ifa1 += DX
            S.Ifa2 += DX
            S.Ifa3 += DX

        End If

    End Sub
    ''' <summary>
    ''' Works only once a flow net exists. Grid points move in X and Y, and the heads H and Ho move
    ''' by DZ, because a head measured from the same datum rises or falls with the geometry.
    ''' </summary>
    Public Sub Move_StageWaterPoints(ByRef S As Stage, DX As Double, DZ As Double)
        Dim i As Integer
        Dim j As Integer
        Dim N0 As Double
        Dim N1 As Double
        If S.FlowNetIsCalculated Then
            N0 = S.Pwp.GetUpperBound(0)
            N1 = S.Pwp.GetUpperBound(1)
            For i = 0 To N0
                For j = 0 To N1
                    S.Pwp(i, j).X = S.Pwp(i, j).X + DX
                    S.Pwp(i, j).Y = S.Pwp(i, j).Y + DZ
                    S.Pwp(i, j).H = S.Pwp(i, j).H + DZ
                    S.Pwp(i, j).Ho = S.Pwp(i, j).Ho + DZ
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Every vertex of the left and right ground-surface polylines is translated.
    ''' </summary>
    Public Sub Move_Stage(ByRef S As Stage, DX As Double, DZ As Double)
        Dim j As Integer
        Dim NN As Integer
        NN = S.SurfaceL.GetUpperBound(0)
        For j = 0 To NN
            S.SurfaceL(j).X = S.SurfaceL(j).X + DX
            S.SurfaceL(j).Y = S.SurfaceL(j).Y + DZ
        Next
        NN = S.SurfaceR.GetUpperBound(0)
        For j = 0 To NN
            S.SurfaceR(j).X = S.SurfaceR(j).X + DX
            S.SurfaceR(j).Y = S.SurfaceR(j).Y + DZ
        Next
    End Sub
    ''' <summary>
    ''' Each boring's reference point moves, and so do its layer elevations at indices 1 through
    ''' Nlayers. Index 0 is not touched by this loop.
    ''' </summary>
    Public Sub Move_Borings(ByRef B() As Boring, DX As Double, Dz As Double)
        Dim i As Integer
        Dim j As Integer
        Dim NN As Integer

        NN = B.GetUpperBound(0)
        Dim NL As Integer
        For i = 0 To NN
            NL = B(i).Nlayers
            B(i).Z += Dz
            B(i).X += DX
            For j = 1 To NL
                B(i).EL(j) += Dz
            Next
        Next

    End Sub

    ''' <summary>
    ''' Single-boring version of the routine above, with the same 1..Nlayers range for layer
    ''' elevations.
    ''' </summary>
    Public Sub Move_Boring(ByRef B As Boring, DX As Double, Dz As Double)
        Dim i As Integer

        Dim NN As Integer

        NN = B.Nlayers
        B.Z += Dz
        B.X += DX
        For i = 1 To NN
            B.EL(i) += Dz
        Next

    End Sub
    ''' <summary>
    ''' Removes support MyN from MySP; MyN must lie between 0 and the upper bound. Removing the last
    ''' entry only shrinks the array, and removing the only entry sets the array to Nothing.
    ''' Otherwise every later support is copied down one slot, field by field, before the array is
    ''' shortened. Per-stage values are copied for stages 0 to the upper bound of DS.Stages.
    ''' </summary>
    Public Sub Erase_Support(ByVal MyN As Integer, ByRef MySP() As Support, ByRef DS As MOD_DesignSections.DesignSection, ByRef OptionEraseWaleBeams As Boolean)

        Dim i As Integer
        Dim j As Integer
        Dim NN As Integer
        Dim NC As Integer
        NC = DS.Stages.GetUpperBound(0)
        NN = MySP.GetUpperBound(0)
        If MyN = NN Then
            If NN - 1 >= 0 Then
                ReDim Preserve MySP(NN - 1)
            Else
                MySP = Nothing
            End If
        Else 'scrivo tutto a sinistra
            For i = MyN To NN - 1
                MySP(i).AllowTension = MySP(i + 1).AllowTension
                MySP(i).AnglePlane = MySP(i + 1).AnglePlane
                MySP(i).AutoLength = MySP(i + 1).AutoLength
                MySP(i).Angle = MySP(i + 1).Angle
                MySP(i).Type = MySP(i + 1).Type
                MySP(i).Index = MySP(i + 1).Index
                MySP(i).WallIndex = MySP(i + 1).WallIndex
                MySP(i).WallIndexEnd = MySP(i + 1).WallIndexEnd
                MySP(i).Z = MySP(i + 1).Z
                MySP(i).X = MySP(i + 1).X
                MySP(i).EI = MySP(i + 1).EI
                MySP(i).EA = MySP(i + 1).EA
                MySP(i).ELPL_stiff = MySP(i + 1).ELPL_stiff
                MySP(i).ename = MySP(i + 1).ename
                MySP(i).S = MySP(i + 1).S
                MySP(i).Lfree = MySP(i + 1).Lfree
                MySP(i).Lfix = MySP(i + 1).Lfix
                MySP(i).Rfix = MySP(i + 1).Rfix
                MySP(i).WaleBeamIndex = MySP(i + 1).WaleBeamIndex
                MySP(i).WaleBeamIndexEnd = MySP(i + 1).WaleBeamIndexEnd
                MySP(i).IsPermanent = MySP(i + 1).IsPermanent
                MySP(i).IsPile = MySP(i + 1).IsPile
                MySP(i).IsSlave = MySP(i + 1).IsSlave
                MySP(i).LuH = MySP(i + 1).LuH
                MySP(i).LuV = MySP(i + 1).LuV
                MySP(i).MatIndex = MySP(i + 1).MatIndex
                MySP(i).MatType = MySP(i + 1).MatType
                MySP(i).MomentEffective = MySP(i + 1).MomentEffective
                MySP(i).kROT = MySP(i + 1).kROT
                MySP(i).kT = MySP(i + 1).kT
                MySP(i).Kx = MySP(i + 1).Kx
                For j = 0 To NC
                    MySP(i).IsActive(j) = MySP(i + 1).IsActive(j)
                    ' Fx is copied in its own Try, so a too-short Fx array does not stop the other
                    ' per-stage values from being copied.
                    Try
                        MySP(i).Fx(j) = MySP(i + 1).Fx(j)
                    Catch ex As Exception

                    End Try
                    MySP(i).IsPrestressed(j) = MySP(i + 1).IsPrestressed(j)
                    MySP(i).Prestress(j) = MySP(i + 1).Prestress(j)
                    MySP(i).wL(j) = MySP(i + 1).wL(j)
                    MySP(i).ThermalE(j) = MySP(i + 1).ThermalE(j)
                    MySP(i).IsFixedatWall(j) = MySP(i + 1).IsFixedatWall(j)
                    MySP(i).IsFixedatEnd(j) = MySP(i + 1).IsFixedatEnd(j)
                    MySP(i).AutoLength(j) = MySP(i + 1).AutoLength(j)
                Next
            Next
            ReDim Preserve MySP(NN - 1)
        End If
        If OptionEraseWaleBeams Then 'cancello gli ancoraggi eventualmente associati non necessario
            Try
                Dim NW As Integer
                Dim i2 As Integer
                NW = DS.WaleBeams.GetUpperBound(0)
                ' Wale beams tied to the erased support are deleted from the end backwards, so a
                ' deletion never shifts an entry that has not yet been checked.
                For i = NW To 0 Step -1
                    If DS.WaleBeams(i).Supportindex = MyN Then
                        MOD_WaleBeams.DeleteWaleBeam(DS.WaleBeams, i, False, DS)
                    End If
                Next
                ' The remaining wale beams pointing past the erased support are renumbered to
                ' follow the shift. Example: after erasing support 2, a wale beam on support 3 now
                ' points to 2. Max keeps the index from going below zero.
                NW = DS.WaleBeams.GetUpperBound(0)
                For i = 0 To NW
                    If DS.WaleBeams(i).Supportindex >= MyN Then
                        DS.WaleBeams(i).Supportindex = Math.Max(DS.WaleBeams(i).Supportindex - 1, 0)
                    End If
                Next
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Removes surcharge MyN by copying each later surcharge down one slot. The stage count comes
    ''' from the first surcharge's IsActive. Removing the last entry only shrinks the array, or sets
    ''' it to Nothing when it was the only one. A per-stage copy error is swallowed, and the shift
    ''' goes on with the next surcharge.
    ''' </summary>
    Public Sub Erase_Surcharge(ByVal MyN As Integer, ByRef MySP() As Surcharge)
        Dim i As Integer
        Dim j As Integer
        Dim NN As Integer
        NN = MySP.GetUpperBound(0)
        Dim NStages As Integer
        NStages = MySP(0).IsActive.GetUpperBound(0)
        If MyN = NN Then
            If NN - 1 >= 0 Then
                ReDim Preserve MySP(NN - 1)
            Else
                MySP = Nothing
            End If
            Exit Sub
        End If 'scrivo tutto a sinistra
        For i = MyN To NN - 1
            MySP(i).IsOnWall = MySP(i + 1).IsOnWall
            MySP(i).IsAtLeft = MySP(i + 1).IsAtLeft
            MySP(i).IsElastic = MySP(i + 1).IsElastic
            MySP(i).IsSurface = MySP(i + 1).IsSurface
            MySP(i).KeepBehindWall = MySP(i + 1).KeepBehindWall
            MySP(i).Name = MySP(i + 1).Name
            MySP(i).XkeepBack = MySP(i + 1).XkeepBack
            MySP(i).WallIndex = MySP(i + 1).WallIndex
            MySP(i).X(0) = MySP(i + 1).X(0)
            MySP(i).X(1) = MySP(i + 1).X(1)
            MySP(i).WallIndex = MySP(i + 1).WallIndex
            MySP(i).CutOffAboveElevation = MySP(i + 1).CutOffAboveElevation
            Try
                For j = 0 To NStages
                    MySP(i).IsActive(j) = MySP(i + 1).IsActive(j)
                    MySP(i).Z(0, j) = MySP(i + 1).Z(0, j)
                    MySP(i).qX(0, j) = MySP(i + 1).qX(0, j)
                    MySP(i).qZ(0, j) = MySP(i + 1).qZ(0, j)
                    MySP(i).Z(1, j) = MySP(i + 1).Z(1, j)
                    MySP(i).qX(1, j) = MySP(i + 1).qX(1, j)
                    MySP(i).qZ(1, j) = MySP(i + 1).qZ(1, j)
                Next
            Catch ex As Exception

            End Try

        Next
        ReDim Preserve MySP(NN - 1)
    End Sub
    ''' <summary>
    ''' Removes line load MyN the same way as a surcharge. Only IsActive is copied element by
    ''' element; Z, X, Px and Pz are assigned directly from the next entry.
    ''' </summary>
    Public Sub Erase_LineLoad(ByVal MyN As Integer, ByRef MySP() As LineLoad)
        Dim i As Integer
        Dim j As Integer
        Dim NN As Integer
        NN = MySP.GetUpperBound(0)
        Dim NStages As Integer
        NStages = MySP(0).IsActive.GetUpperBound(0)
        If MyN = NN Then
            If NN - 1 >= 0 Then
                ReDim Preserve MySP(NN - 1)
            Else
                MySP = Nothing
            End If
            Exit Sub
        End If 'scrivo tutto a sinistra
        For i = MyN To NN - 1
            MySP(i).IsOnWall = MySP(i + 1).IsOnWall
            MySP(i).IsElastic = MySP(i + 1).IsElastic
            MySP(i).IsSurface = MySP(i + 1).IsSurface
            MySP(i).KeepBehindWall = MySP(i + 1).KeepBehindWall
            MySP(i).name = MySP(i + 1).name
            MySP(i).Xkeepback = MySP(i + 1).Xkeepback
            MySP(i).WallIndex = MySP(i + 1).WallIndex
            MySP(i).Z = MySP(i + 1).Z
            MySP(i).X = MySP(i + 1).X
            MySP(i).Px = MySP(i + 1).Px
            MySP(i).Pz = MySP(i + 1).Pz
            MySP(i).CutOffAboveElevation = MySP(i + 1).CutOffAboveElevation
            For j = 0 To NStages
                MySP(i).IsActive(j) = MySP(i + 1).IsActive(j)
            Next
        Next
        ReDim Preserve MySP(NN - 1)
    End Sub

    ''' <summary>
    ''' Removes vertex MyN from the left or right surface of a stage. Later vertices move down one
    ''' index and the polyline loses its last slot. Example: erasing vertex 1 of four moves vertices
    ''' 2 and 3 to 1 and 2, and the upper bound becomes 2.
    ''' </summary>
    Public Sub Erase_SurfacePoint(ByRef MyST As Stage, ByVal MyN As Integer, ByVal IsLeft As Boolean)
        Dim i As Integer
        Dim NN As Integer
        If IsLeft Then
            NN = MyST.SurfaceL.GetUpperBound(0)
            If MyN < NN Then
                For i = MyN To NN - 1
                    MyST.SurfaceL(i) = MyST.SurfaceL(i + 1)
                Next
            End If
            ReDim Preserve MyST.SurfaceL(NN - 1)
        End If
        If IsLeft = False Then
            NN = MyST.SurfaceR.GetUpperBound(0)
            If MyN < NN Then
                For i = MyN To NN - 1
                    MyST.SurfaceR(i) = MyST.SurfaceR(i + 1)
                Next
            End If
            ReDim Preserve MyST.SurfaceR(NN - 1)

        End If
    End Sub

    ''' <summary>
    ''' Scans the characters from Nstart to Nfin for the first one whose character code matches the
    ''' first character of MyChar. It returns the text from Nstart up to that match, leaving the
    ''' match out when ExcludeLastChar is set. Example: "abc;de" from 0 with ";" gives "abc" or
    ''' "abc;". With no match, or an index outside the string, the result is empty.
    ''' </summary>
    Public Function GetTextToChar(ByVal MyS As String, ByVal Nstart As Integer, ByVal Nfin As Integer, ByVal MyChar As String, ByVal ExcludeLastChar As Boolean) As String
        Dim i As Integer
        Dim l1 As Integer
        Dim l2 As Integer
        Dim iChar As Integer
        Dim MyChar0 As String
        Try
            For i = Nstart To Nfin
                l1 = Asc(MyS.Substring(i, 1))
                l2 = Asc(MyChar)
                Try
                    MyChar0 = MyS.Substring(i, 1)
                    MyChar0 = MyS.Substring(i + 1, 1)
                Catch ex As Exception
                End Try
                If l1 = l2 Then
                    iChar = i
                    If ExcludeLastChar Then
                        GetTextToChar = MyS.Substring(Nstart, iChar - Nstart)
                    Else
                        GetTextToChar = MyS.Substring(Nstart, iChar + 1 - Nstart)
                    End If
                    ' Leaving the Try here skips the assignment of the empty string below, so the
                    ' found text is what gets returned.
                    Exit Try
                End If
            Next
            GetTextToChar = ""
        Catch ex As Exception
            GetTextToChar = ""
        End Try
    End Function
    ''' <summary>
    ''' Returns the text from Nstart up to the next MyChar and moves Nstart past that character.
    ''' Example: "12,34" with Nstart 0 and "," returns "12" and sets Nstart to 3. When the character
    ''' is missing, Substring throws, so the result is empty and Nstart is unchanged.
    ''' </summary>
    Public Function GetTextToCharNew(ByRef MyS As String, ByRef Nstart As Integer, ByRef MyChar As Char) As String
        Dim i As Integer
        Try
            i = MyS.IndexOf(MyChar, Nstart)
            GetTextToCharNew = MyS.Substring(Nstart, i - Nstart)
            ' A carriage return (code 13) moves Nstart by two, stepping over the character that
            ' follows it as well.
            If Asc(MyChar) = 13 Then
                Nstart = i + 2
            Else
                Nstart = i + 1
            End If
        Catch ex As Exception
            GetTextToCharNew = ""
        End Try
    End Function


End Module
