' Copies the stage-indexed input of one design section from a source stage into a target stage, so
' one construction stage's setup can be pasted over another. PasteStage drives the copy. It calls
' a helper for each kind of object (wall, supports, surcharges, line loads, groundwater) and
' copies the flags of the remaining lists itself. Each helper takes the source stage first and the
' target second, and overwrites only the target slot of arrays indexed by stage, in place. Errors
' are swallowed at several levels, so a failure leaves the target stage partly copied instead of
' stopping the paste.
Imports System.Math
Imports DEEP.AppGlobal
Imports DEEPEX.UTIL
Imports Microsoft.Office.Interop

Partial Module ModMain

    ''' <summary>
    ''' Copies wall data from stage MyN1 to stage MyN2. Per-node arrays are indexed (node, stage),
    ''' and the four spring sets are indexed by node and then by stage. For example, with Nd = 10
    ''' and stages 2→5, EI(0..10, 5) receives EI(0..10, 2).
    ''' </summary>
    Public Sub CopyStage_Wall(ByRef MyW As Wall, ByVal MyN1 As Integer, ByVal MyN2 As Integer)
        Dim i, n, Nd As Integer

        ' The node loops run from 0 to Nd inclusive, so Nd is the highest node index, not a count.
        Nd = MyW.Nd
        n = MyN2
        i = MyN1

        ' Each group of assignments has its own empty Catch, so a missing array in one group does
        ' not stop the groups after it.
        Try
            MyW.IsActive(MyN2) = MyW.IsActive(MyN1)
        Catch
        End Try

        ' If iExc throws, iSur is also skipped, because both share one Try.
        Try
            MyW.iExc(n) = MyW.iExc(i)
            MyW.iSur(n) = MyW.iSur(i)
        Catch
        End Try


        ' EI has its own Try, so it is still copied for a node when the pressure and result arrays
        ' fail.
        For j As Integer = 0 To Nd
            Try
                MyW.EI(j, n) = MyW.EI(j, i)
            Catch
            End Try
            ' If any one of these arrays throws, the rest of this block is skipped for the current
            ' node only. The next node is attempted again.
            Try
                MyW.TpresI(j, n) = MyW.TpresI(j, i)
                MyW.TpresJ(j, n) = MyW.TpresJ(j, i)
                MyW.WpresL(j, n) = MyW.WpresL(j, i)
                MyW.WpresR(j, n) = MyW.WpresR(j, i)
                MyW.QpresI(j, n) = MyW.QpresI(j, i)
                MyW.QpresJ(j, n) = MyW.QpresJ(j, i)
                MyW.SvL(j, n) = MyW.SvL(j, i)
                MyW.SvR(j, n) = MyW.SvR(j, i)
                MyW.SvTL(j, n) = MyW.SvTL(j, i)
                MyW.SvTR(j, n) = MyW.SvTR(j, i)
                MyW.HTL(j, n) = MyW.HTL(j, i)
                MyW.HTR(j, n) = MyW.HTR(j, i)
                MyW.MultL(j, n) = MyW.MultL(j, i)
                MyW.MultR(j, n) = MyW.MultR(j, i)
                MyW.VultL(j, n) = MyW.VultL(j, i)
                MyW.VultR(j, n) = MyW.VultR(j, i)
            Catch
            End Try


            ' This block is separate from the pressure block, so a failure there does not stop
            ' these values from being copied.
            Try
                MyW.P(j, n) = MyW.P(j, i)
                MyW.VI(j, n) = MyW.VI(j, i)
                MyW.VJ(j, n) = MyW.VJ(j, i)
                MyW.M(j, n) = MyW.M(j, i)
                MyW.dx(j, n) = MyW.dx(j, i)
                MyW.an(j, n) = MyW.an(j, i)
            Catch
            End Try
        Next j


        ' Springs are handled in a second pass. A failure on them cannot interrupt the per-node
        ' array copies above.
        For j As Integer = 0 To Nd
            ' All four spring sides share one Try. An exception on SpLI for a node skips SpLJ,
            ' SpRI and SpRJ for that same node. Later nodes are still tried.
            Try

                MyW.SpLI(j).b(n) = MyW.SpLI(j).b(i)
                MyW.SpLI(j).bA(n) = MyW.SpLI(j).bA(i)
                MyW.SpLI(j).bP(n) = MyW.SpLI(j).bP(i)
                MyW.SpLI(j).IsActive(n) = MyW.SpLI(j).IsActive(i)
                MyW.SpLI(j).IsSubmerged(n) = MyW.SpLI(j).IsSubmerged(i)
                MyW.SpLI(j).R(n) = MyW.SpLI(j).R(i)
                MyW.SpLI(j).Rmin(n) = MyW.SpLI(j).Rmin(i)
                MyW.SpLI(j).R0(n) = MyW.SpLI(j).R0(i)
                MyW.SpLI(j).Rmax(n) = MyW.SpLI(j).Rmax(i)
                MyW.SpLI(j).Sa(n) = MyW.SpLI(j).Sa(i)
                MyW.SpLI(j).So(n) = MyW.SpLI(j).So(i)
                MyW.SpLI(j).Sp(n) = MyW.SpLI(j).Sp(i)
                MyW.SpLI(j).Sv(n) = MyW.SpLI(j).Sv(i)
                MyW.SpLI(j).x(n) = MyW.SpLI(j).x(i)
                MyW.SpLI(j).x0(n) = MyW.SpLI(j).x0(i)
                MyW.SpLI(j).xMin(n) = MyW.SpLI(j).xMin(i)
                MyW.SpLI(j).xMax(n) = MyW.SpLI(j).xMax(i)
                MyW.SpLI(j).OCR(n) = MyW.SpLI(j).OCR(i)

                MyW.SpLJ(j).b(n) = MyW.SpLJ(j).b(i)
                MyW.SpLJ(j).bA(n) = MyW.SpLJ(j).bA(i)
                MyW.SpLJ(j).bP(n) = MyW.SpLJ(j).bP(i)
                MyW.SpLJ(j).IsActive(n) = MyW.SpLJ(j).IsActive(i)
                MyW.SpLJ(j).IsSubmerged(n) = MyW.SpLJ(j).IsSubmerged(i)
                MyW.SpLJ(j).R(n) = MyW.SpLJ(j).R(i)
                MyW.SpLJ(j).Rmin(n) = MyW.SpLJ(j).Rmin(i)
                MyW.SpLJ(j).R0(n) = MyW.SpLJ(j).R0(i)
                MyW.SpLJ(j).Rmax(n) = MyW.SpLJ(j).Rmax(i)
                MyW.SpLJ(j).Sa(n) = MyW.SpLJ(j).Sa(i)
                MyW.SpLJ(j).So(n) = MyW.SpLJ(j).So(i)
                MyW.SpLJ(j).Sp(n) = MyW.SpLJ(j).Sp(i)
                MyW.SpLJ(j).Sv(n) = MyW.SpLJ(j).Sv(i)
                MyW.SpLJ(j).x(n) = MyW.SpLJ(j).x(i)
                MyW.SpLJ(j).x0(n) = MyW.SpLJ(j).x0(i)
                MyW.SpLJ(j).xMin(n) = MyW.SpLJ(j).xMin(i)
                MyW.SpLJ(j).xMax(n) = MyW.SpLJ(j).xMax(i)
                MyW.SpLJ(j).OCR(n) = MyW.SpLJ(j).OCR(i)

                MyW.SpRI(j).b(n) = MyW.SpRI(j).b(i)
                MyW.SpRI(j).bA(n) = MyW.SpRI(j).bA(i)
                MyW.SpRI(j).bP(n) = MyW.SpRI(j).bP(i)
                MyW.SpRI(j).IsActive(n) = MyW.SpRI(j).IsActive(i)
                MyW.SpRI(j).IsSubmerged(n) = MyW.SpRI(j).IsSubmerged(i)
                MyW.SpRI(j).R(n) = MyW.SpRI(j).R(i)
                MyW.SpRI(j).Rmin(n) = MyW.SpRI(j).Rmin(i)
                MyW.SpRI(j).R0(n) = MyW.SpRI(j).R0(i)
                MyW.SpRI(j).Rmax(n) = MyW.SpRI(j).Rmax(i)
                MyW.SpRI(j).Sa(n) = MyW.SpRI(j).Sa(i)
                MyW.SpRI(j).So(n) = MyW.SpRI(j).So(i)
                MyW.SpRI(j).Sp(n) = MyW.SpRI(j).Sp(i)
                MyW.SpRI(j).Sv(n) = MyW.SpRI(j).Sv(i)
                MyW.SpRI(j).x(n) = MyW.SpRI(j).x(i)
                MyW.SpRI(j).x0(n) = MyW.SpRI(j).x0(i)
                MyW.SpRI(j).xMin(n) = MyW.SpRI(j).xMin(i)
                MyW.SpRI(j).xMax(n) = MyW.SpRI(j).xMax(i)
                MyW.SpRI(j).OCR(n) = MyW.SpRI(j).OCR(i)

                MyW.SpRJ(j).b(n) = MyW.SpRJ(j).b(i)
                MyW.SpRJ(j).bA(n) = MyW.SpRJ(j).bA(i)
                MyW.SpRJ(j).bP(n) = MyW.SpRJ(j).bP(i)
                MyW.SpRJ(j).IsActive(n) = MyW.SpRJ(j).IsActive(i)
                MyW.SpRJ(j).IsSubmerged(n) = MyW.SpRJ(j).IsSubmerged(i)
                MyW.SpRJ(j).R(n) = MyW.SpRJ(j).R(i)
                MyW.SpRJ(j).Rmin(n) = MyW.SpRJ(j).Rmin(i)
                MyW.SpRJ(j).R0(n) = MyW.SpRJ(j).R0(i)
                MyW.SpRJ(j).Rmax(n) = MyW.SpRJ(j).Rmax(i)
                MyW.SpRJ(j).Sa(n) = MyW.SpRJ(j).Sa(i)
                MyW.SpRJ(j).So(n) = MyW.SpRJ(j).So(i)
                MyW.SpRJ(j).Sp(n) = MyW.SpRJ(j).Sp(i)
                MyW.SpRJ(j).Sv(n) = MyW.SpRJ(j).Sv(i)
                MyW.SpRJ(j).x(n) = MyW.SpRJ(j).x(i)
                MyW.SpRJ(j).x0(n) = MyW.SpRJ(j).x0(i)
                MyW.SpRJ(j).xMin(n) = MyW.SpRJ(j).xMin(i)
                MyW.SpRJ(j).xMax(n) = MyW.SpRJ(j).xMax(i)
                MyW.SpRJ(j).OCR(n) = MyW.SpRJ(j).OCR(i)

            Catch ex As Exception
            End Try
        Next j

    End Sub

    ''' <summary>
    ''' This helper has no error handling of its own. An exception propagates to PasteStage, which
    ''' then skips AdjustSurfaceLoads as well.
    ''' </summary>
    Public Sub CopyStage_Surcharges(ByRef S() As Surcharge, ByVal MyN1 As Integer, ByVal MyN2 As Integer)
        Dim n, i, UB, la, ua, lz, uz As Integer
        UB = S.GetUpperBound(0)

        n = MyN2
        i = MyN1

        ' Every surcharge in the array is copied, whether or not it is active in either stage.
        For j As Integer = 0 To UB

            S(j).IsActive(n) = S(j).IsActive(i)
            ' qX, qZ and Z each hold two values per stage, at first index 0 and 1. Both values are
            ' copied.
            S(j).qX(0, n) = S(j).qX(0, i)
            S(j).qX(1, n) = S(j).qX(1, i)

            S(j).qZ(0, n) = S(j).qZ(0, i)
            S(j).qZ(1, n) = S(j).qZ(1, i)

            S(j).Z(0, n) = S(j).Z(0, i)
            S(j).Z(1, n) = S(j).Z(1, i)

        Next j

    End Sub

    ''' <summary>
    ''' Copies the activation flag, both load components and the level of each line load. Exceptions
    ''' propagate to the caller's Try.
    ''' </summary>
    Public Sub CopyStage_LineLoads(ByRef L() As LineLoad, ByVal MyN1 As Integer, ByVal MyN2 As Integer)
        Dim n, i, UB As Integer
        UB = L.GetUpperBound(0)
        i = MyN1
        n = MyN2
        For j As Integer = 0 To UB

            L(j).IsActive(n) = L(j).IsActive(i)
            L(j).Px(n) = L(j).Px(i)
            L(j).Pz(n) = L(j).Pz(i)
            L(j).Z(n) = L(j).Z(i)

        Next j
    End Sub

    ''' <summary>
    ''' Copies the groundwater settings of stage MyN1 into stage MyN2. CustomSurface is not copied
    ''' here; PasteStage copies it separately.
    ''' </summary>
    Public Sub CopyStage_Water(ByRef W As GroundWater, ByVal MyN1 As Integer, ByVal MyN2 As Integer)
        Dim Index, i, s, UB As Integer

        ' Note the naming: Index holds the source stage and i holds the target stage, the reverse
        ' of the other helpers.
        Index = MyN1
        i = MyN2

        W.Dexc(i) = W.Dexc(Index)
        W.Z(i) = W.Z(Index)
        W.Zexc(i) = W.Zexc(Index)

        ' The flags and mode fields are copied with the levels, so the target stage uses the same
        ' way of working out pressures as the source.
        W.Type(i) = W.Type(Index)
        W.Mode(i) = W.Mode(Index)
        W.ConstantHead(i) = W.ConstantHead(Index)
        W.UseCustomSurface(i) = W.UseCustomSurface(Index)
        W.UpdatePressures(i) = W.UpdatePressures(Index)
        W.UsePorePressureLines(i) = W.UsePorePressureLines(Index)
        W.UseLining(i) = W.UseLining(Index)

    End Sub


    ''' <summary>
    ''' Copies the input, the capacities and the stored results of every support from stage MyN1 to
    ''' stage MyN2, including ResultsExist.
    ''' </summary>
    Public Sub CopyStage_Supports(ByRef SP() As Support, ByVal MyN1 As Integer, ByVal MyN2 As Integer)
        ' With On Error Resume Next, a failing assignment is skipped and execution goes on to the
        ' next line. One absent array therefore does not block the remaining fields or supports.
        On Error Resume Next
        Dim i, iN1, iN2, UB As Integer

        UB = SP.GetUpperBound(0)
        iN1 = MyN1
        iN2 = MyN2

        For i = 0 To UB

            SP(i).AutoLength(iN2) = SP(i).AutoLength(iN1)
            SP(i).Fx(iN2) = SP(i).Fx(iN1)
            SP(i).IsActive(iN2) = SP(i).IsActive(iN1)
            SP(i).IsFixedatEnd(iN2) = SP(i).IsFixedatEnd(iN1)
            SP(i).IsFixedatWall(iN2) = SP(i).IsFixedatWall(iN1)
            SP(i).IsPrestressed(iN2) = SP(i).IsPrestressed(iN1)
            SP(i).Pall(iN2) = SP(i).Pall(iN1)
            SP(i).PallGEO(iN2) = SP(i).PallGEO(iN1)
            SP(i).PallSTR(iN2) = SP(i).PallSTR(iN1)
            SP(i).Prestress(iN2) = SP(i).Prestress(iN1)
            SP(i).Pult(iN2) = SP(i).Pult(iN1)
            SP(i).PultGEO(iN2) = SP(i).PultGEO(iN1)
            SP(i).PultSTR(iN2) = SP(i).PultSTR(iN1)
            SP(i).ResultsExist(iN2) = SP(i).ResultsExist(iN1)
            SP(i).StressCheck(iN2) = SP(i).StressCheck(iN1)
            SP(i).wL(iN2) = SP(i).wL(iN1)
            SP(i).ThermalE(iN2) = SP(i).ThermalE(iN1)
            SP(i).TreatSlabAsPlug(iN2) = SP(i).TreatSlabAsPlug(iN1)
            SP(i).ML(iN2) = SP(i).ML(iN1)
            SP(i).MR(iN2) = SP(i).MR(iN1)
            SP(i).MCFactored(iN2) = SP(i).MCFactored(iN1)
            SP(i).MLfactored(iN2) = SP(i).MLfactored(iN1)
            SP(i).MRfactored(iN2) = SP(i).MRfactored(iN1)
            SP(i).MxULTtop(iN2) = SP(i).MxULTtop(iN1)
            SP(i).VL(iN2) = SP(i).VL(iN1)
            SP(i).VR(iN2) = SP(i).VR(iN1)
            SP(i).VLfactored(iN2) = SP(i).VLfactored(iN1)
            SP(i).VRfactored(iN2) = SP(i).VRfactored(iN1)
            SP(i).VultL(iN2) = SP(i).VultL(iN1)
            SP(i).VultR(iN2) = SP(i).VultR(iN1)
            SP(i).uBottom(iN2) = SP(i).uBottom(iN1)

        Next i

    End Sub

    ''' <summary>
    ''' N1 is the source stage and N2 the target stage. DS is changed in place.
    ''' </summary>
    Public Sub PasteStage(ByVal N1 As Integer, ByVal N2 As Integer, ByRef DS As DesignSection)

        ' Pasting a stage onto itself would change nothing, so it returns at once.
        If N1 = N2 Then Exit Sub

        Dim i, o As Integer

        ' This outer Try covers everything up to the prescribed loads. If the surface or wall copy
        ' throws, supports, surcharges, line loads, water, footings, crews, moment loads and
        ' prescribed loads are all skipped. Soil nails and the later steps still run.
        Try
            CopyStage_Surface(DS.Stages, N1, N2)
            ' Only the first wall, MyWall(0), is copied. When UseRightWall is set, the right side
            ' gets only its surface and water copied further down.
            CopyStage_Wall(DS.MyWall(0), N1, N2)

            Try
                ' GetUpperBound throws when the array is Nothing. This skips the copy for sections
                ' without supports; the same pattern is used for the other lists.
                o = DS.Supports.GetUpperBound(0)
                CopyStage_Supports(DS.Supports, N1, N2)
            Catch ex As Exception
            End Try

            Try
                o = DS.Surcharges.GetUpperBound(0)
                CopyStage_Surcharges(DS.Surcharges, N1, N2)
                ' Surface loads are adjusted only after the surcharges are copied, so they are
                ' worked out from the target stage's new values.
                AdjustSurfaceLoads(DS)
            Catch ex As Exception
            End Try

            Try
                o = DS.LineLoads.GetUpperBound(0)
                CopyStage_LineLoads(DS.LineLoads, N1, N2)
            Catch ex As Exception
            End Try

            Try
                ' Water(0) is the groundwater of the left, or only, side.
                CopyStage_Water(DS.Water(0), N1, N2)
            Catch ex As Exception
            End Try


            ' Footings and TEAM are not members of DS, and they are processed for every paste,
            ' whatever section DS is.
            Try
                o = Footings.GetUpperBound(0)

                For i = 0 To o
                    ' Each footing is also given the section's stages and first wall, alongside
                    ' the two stage numbers.
                    CopyStageForFooting(Footings(i), N1, N2, DS.Stages, DS.MyWall(0))
                Next
            Catch ex As Exception
            End Try

            Try
                Copy_StageForCrews(TEAM, N1, N2)
            Catch ex As Exception
            End Try


            ' For moment loads and prescribed loads, only the activation flag is carried over to
            ' the target stage.
            Try

                o = DS.MomentLoads.GetUpperBound(0)
                For i = 0 To o
                    DS.MomentLoads(i).IsActive(N2) = DS.MomentLoads(i).IsActive(N1)
                Next
            Catch ex As Exception
            End Try

            Try

                o = DS.PrescribedLoads.GetUpperBound(0)
                For i = 0 To o
                    DS.PrescribedLoads(i).IsActive(N2) = DS.PrescribedLoads(i).IsActive(N1)
                Next
            Catch ex As Exception
            End Try


        Catch ex As Exception
        End Try

        ' Each soil nail copies its own stage input through its CopyStageInput method.
        Try

            o = DS.SoilNails.GetUpperBound(0)
            For i = 0 To o
                DS.SoilNails(i).CopyStageInput(N1, N2)
            Next
        Catch ex As Exception
        End Try

        Try
            ' The custom water surface is copied only when the source stage has one. A target
            ' stage that already has a surface keeps it if the source stage has none.
            If DS.Water(0).CustomSurface(N1) IsNot Nothing Then
                DS.Water(0).CustomSurface(N1).Copy(DS.Water(0).CustomSurface(N1), DS.Water(0).CustomSurface(N2))
            Else
            End If
        Catch ex As Exception
        End Try


        ' The right-side surface and the second groundwater entry are copied only when the section
        ' uses a right wall.
        If DS.UseRightWall Then
            Try
                CopyStage_Surface(DS.StagesR, N1, N2)
            Catch ex As Exception
            End Try
            Try
                CopyStage_Water(DS.Water(1), N1, N2)
            Catch ex As Exception
            End Try
            Try
                If DS.Water(1).CustomSurface(N1) IsNot Nothing Then
                    DS.Water(1).CustomSurface(N1).Copy(DS.Water(1).CustomSurface(N1), DS.Water(1).CustomSurface(N2))
                Else
                End If
            Catch ex As Exception
            End Try

        End If


        ' WallElements and WaleBeams are checked for Nothing before their bounds are read, and
        ' only their IsActive flags are copied.
        If DS.WallElements IsNot Nothing Then
            Try
                o = DS.WallElements.GetUpperBound(0)
                For i = 0 To o
                    DS.WallElements(i).IsActive(N2) = DS.WallElements(i).IsActive(N1)
                Next
            Catch ex As Exception
            End Try
        End If

        If DS.WaleBeams IsNot Nothing Then
            Try
                o = DS.WaleBeams.GetUpperBound(0)
                For i = 0 To o
                    DS.WaleBeams(i).IsActive(N2) = DS.WaleBeams(i).IsActive(N1)
                Next
            Catch ex As Exception

            End Try
        End If


    End Sub


End Module
