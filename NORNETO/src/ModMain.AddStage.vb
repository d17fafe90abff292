' Extends a staged model by one stage. The stage array grows to index MyN, and the new stage takes
' its surfaces, pressure profiles, methods and dates from stage MyN-1. AddStage then grows and
' seeds every per-stage array held by the design section's walls, supports, loads, nails,
' footings, buildings, water and crews, using the helper routines that follow it.
' AddStage_ForStage repeats only the stage-level copy and touches no section elements. Callers
' must pass MyN as one more than the current upper bound, because every routine reads index MyN-1
' as its source.
Partial Module ModMain

#Region "ADD STAGE"
    '*********************************************************
    '**** Subroutine that updates all variables of Struture, Fx, IsPrestressed, IsActive, etc...
    '**** at every added stage, adjusting the dimension of arrays by 1...
    '*********************************************************

    Public Sub AddStage(ByRef ST() As Stage, ByVal MyN As Integer, ByRef DS As DesignSection)
        Dim i As Integer, j As Integer, last_stage As Integer

        Dim UBL As Integer, UBR As Integer, max_stage As Integer
        ' The previous stage is the source for every copy below. MyN must be at least 1 and ST
        ' must already hold index MyN-1, because the surface copy below runs outside any Try. For
        ' example, with stages 0..2 the caller passes MyN=3, and stage 3 is copied from stage 2.
        last_stage = MyN - 1
        ' Preserve keeps all existing stages and adds one slot at MyN, which the following lines
        ' fill field by field.
        ReDim Preserve ST(MyN)
        ' Only LangNumber 1 gives the label "Fase"; every other language value gives "Stage"
        ' followed by the index.
        If LangNumber <> 1 Then
            ST(MyN).Name = "Stage " & MyN
        Else
            ST(MyN).Name = "Fase " & MyN
        End If

        ' Points are copied one at a time into a newly sized array, so the new stage holds its own
        ' surface array rather than the previous stage's array object.
        UBL = ST(last_stage).SurfaceL.GetUpperBound(0)
        ReDim Preserve ST(MyN).SurfaceL(UBL)
        For j = 0 To UBL
            ST(MyN).SurfaceL(j) = ST(last_stage).SurfaceL(j)
        Next

        UBR = ST(last_stage).SurfaceR.GetUpperBound(0)
        ReDim Preserve ST(MyN).SurfaceR(UBR)
        For j = 0 To UBR
            ST(MyN).SurfaceR(j).Y = ST(last_stage).SurfaceR(j).Y
            ST(MyN).SurfaceR(j).X = ST(last_stage).SurfaceR(j).X
            ST(MyN).SurfaceR(j) = ST(last_stage).SurfaceR(j)
        Next
        ' All three flags are True here, so custom slopes are always carried over;
        ' AddStage_ForStage lets its caller choose that third flag.
        CopyStage_Methods(ST(last_stage), ST(MyN), True, True, True)

        ' The new stage starts with no flow net result, even if the previous stage had one.
        ST(MyN).FlowNetIsCalculated = False
        ST(MyN).IncludeInReport = ST(last_stage).IncludeInReport

        Try
            ' Y and P are both sized from the upper bound of Y. If the previous stage has no
            ' profile, GetUpperBound throws, the step is skipped, and the new stage keeps no
            ' profile. The same holds for the two UPRESS blocks below.
            UBL = ST(last_stage).DR_PRESS.Y.GetUpperBound(0)
            ReDim ST(MyN).DR_PRESS.Y(UBL)
            ReDim ST(MyN).DR_PRESS.P(UBL)
            For j = 0 To UBL
                ST(MyN).DR_PRESS.Y(j) = ST(last_stage).DR_PRESS.Y(j)
                ST(MyN).DR_PRESS.P(j) = ST(last_stage).DR_PRESS.P(j)
            Next
        Catch ex As Exception
            ' AddStage, nothing to do
        End Try
        Try
            UBL = ST(last_stage).UPRESSL.Y.GetUpperBound(0)
            ReDim ST(MyN).UPRESSL.Y(UBL)
            ReDim ST(MyN).UPRESSL.P(UBL)
            For j = 0 To UBL
                ST(MyN).UPRESSL.Y(j) = ST(last_stage).UPRESSL.Y(j)
                ST(MyN).UPRESSL.P(j) = ST(last_stage).UPRESSL.P(j)
            Next
        Catch ex As Exception
            ' AddStage, nothing to do
        End Try
        Try
            UBR = ST(last_stage).UPRESSR.Y.GetUpperBound(0)
            ReDim ST(MyN).UPRESSR.Y(UBR)
            ReDim ST(MyN).UPRESSR.P(UBR)
            For j = 0 To UBR
                ST(MyN).UPRESSR.Y(j) = ST(last_stage).UPRESSR.Y(j)
                ST(MyN).UPRESSR.P(j) = ST(last_stage).UPRESSR.P(j)
            Next
        Catch ex As Exception
            ' AddStage, nothing to do
        End Try
        Try
            ' The Try wraps the whole loop, so an exception on one wall leaves the remaining walls
            ' unextended.
            For i = 0 To DS.MyWall.GetUpperBound(0)
                AddStageWall(DS.MyWall(i), MyN)
            Next
        Catch ex As Exception
            ' AddStage, nothing to do
        End Try
        Try
            ' The call is made on element 0 and is given the whole array. An empty or missing
            ' collection throws here and the step is skipped.
            DS.WallElements(0).AddStage(DS.WallElements)
        Catch ex As Exception
            ' AddStage, nothing to do
        End Try
        Try
            DS.WaleBeams(0).AddStage(False, DS.WaleBeams)
        Catch ex As Exception
            ' AddStage, nothing to do
        End Try
        Try
            UBL = DS.LayerLines.GetUpperBound(0)
            For i = 0 To UBL
                DS.LayerLines(i).AddStage(MyN)
            Next
        Catch ex As Exception
        End Try
        Try
            UBL = DS.PorePressureLines.GetUpperBound(0)
            For i = 0 To UBL
                DS.PorePressureLines(i).AddStage(MyN)
            Next
        Catch ex As Exception
        End Try
        Try
            Call AddStageForSupports(DS.Supports, MyN)
        Catch ex As Exception
            ' AddStage, nothing to do
        End Try
        Try
            UBL = DS.SoilNails.GetUpperBound(0)
            For i = 0 To UBL
                DS.SoilNails(i).AddStage()
            Next
        Catch ex As Exception
            ' AddStage, nothing to do
        End Try
        Try
            UBL = DS.SoilReinforcements.GetUpperBound(0)
            For i = 0 To UBL
                DS.SoilReinforcements(i).AddStage()
            Next
        Catch ex As Exception
            ' AddStage, nothing to do
        End Try
        Try
            Call DS.SoilNailFacings(0).AddStage(DS.SoilNailFacings)
        Catch ex As Exception
            ' AddStage, nothing to do
        End Try
        Try
            Call AddStageForSurcharges(DS.Surcharges, MyN)
        Catch ex As Exception
            ' AddStage, nothing to do
        End Try
        Try
            Call AddStageForLineLoads(DS.LineLoads, MyN)
        Catch ex As Exception
            ' AddStage, nothing to do
        End Try
        Try
            ' max_stage is the largest stage upper bound over all design sections and stays 0 if
            ' that lookup fails. Footings and buildings below compare against it.
            UBL = DesignSections.GetUpperBound(0)
            For i = 0 To UBL
                max_stage = Math.Max(max_stage, DesignSections(i).Stages.GetUpperBound(0))
            Next

        Catch ex As Exception
            ' AddStage, nothing to do
        End Try
        Try
            ' Footings are extended only while Footings(0) has fewer stages than max_stage, so
            ' calling AddStage again does not grow them past the largest stage count. For example,
            ' with max_stage 3 a bound of 2 triggers the loop, but a bound of 3 skips it.
            UBL = Footings(0).IsActive.GetUpperBound(0)
            If UBL < max_stage Then
                UBL = Footings.GetUpperBound(0)
                For i = 0 To UBL
                    Add_Stage_For_Footing(Footings(i), MyN, ST, DS.MyWall(0))
                Next
            End If


        Catch ex As Exception
            ' AddStage, nothing to do
        End Try
        Try
            AddStageForWater(DS.Water(0), MyN, ST)
        Catch ex As Exception
            ' AddStage, nothing to do
        End Try

        ' Each new stage begins on the previous stage's end date and lasts 30 days with no
        ' overlap. If the previous dates cannot be read, the stage starts today instead. For
        ' example, a previous end of day D gives start D and end D+30.
        With ST
            i = MyN
            Try
                ST(i).Stage_StartDate = ST(i - 1).Stage_EndDate
                ST(i).Stage_EndDate = DateAdd(DateInterval.Day, 30, ST(i).Stage_StartDate)
                ST(i).Stage_Overlap = 0
                ST(i).Stage_Duration = 30
            Catch ex As Exception
                ST(i).Stage_StartDate = Date.Today
                ST(i).Stage_EndDate = DateAdd(DateInterval.Day, 30, ST(i).Stage_StartDate)
                ST(i).Stage_Overlap = 0
                ST(i).Stage_Duration = 30
            End Try
        End With
        Try
            ' After the ReDim the stage upper bound equals MyN, and this is the value the crews
            ' receive.
            Dim MyStages = ST.GetUpperBound(0)
            Call Add_StageForCrews(TEAM, MyStages, False, False)
        Catch ex As Exception
            ' a volte, tipo con le nails crea un errore in project management, penso in fase di inizializzazione dell'esistenza del tabulato del team
        End Try
        Try
            Dim MyStages = ST.GetUpperBound(0)
            ' Buildings use the same max_stage test as footings, but they are given the stage
            ' upper bound MyN rather than the index of the new stage alone.
            UBL = Buildings(0).IsActive.GetUpperBound(0)
            If UBL < max_stage Then
                UBL = Buildings.GetUpperBound(0)
                For i = 0 To UBL
                    AddStage_ForBuilding(Buildings(i), MyStages, ST, DS.MyWall(0))
                Next

            End If

        Catch ex As Exception
            ' AddStage, nothing to do

        End Try

        Try
            Call AddStage_PrescribedLoads(DS.PrescribedLoads)
        Catch ex As Exception
            ' AddStage, nothing to do
        End Try
        Try
            UBL = DS.MomentLoads.GetUpperBound(0)

            For i = 0 To UBL
                DS.MomentLoads(i).AddStage()
            Next
        Catch ex As Exception
            ' AddStage, nothing to do
        End Try
        Try
            ' The soil changes take their final stage from DS.Stages, not from the ST array passed
            ' in.
            Set_SoilChange_nFIN(DS.Soil_Changes, DS.Stages.GetUpperBound(0))
        Catch ex As Exception
            ' AddStage, nothing to do
        End Try

        ' Nstages stores the upper bound rather than a count; for example, stages 0..3 give 3.
        DS.Nstages = ST.GetUpperBound(0)
    End Sub
    '*********************************************************
    '**** Subroutine that create a new stage. Called for each stage contained in all verificate sections
    '*********************************************************
    Public Sub AddStage_ForStage(ByRef ST() As Stage, ByVal MyN As Integer, ByVal CopyCustomSlopes As Boolean)
        Dim i As Integer, j As Integer, last_stage As Integer
        Dim UBL As Integer, UBR As Integer
        ' Only the surfaces, methods, flow net flag and dates are set here. IncludeInReport and
        ' the pressure profiles are not copied, so they keep their defaults in the new slot.
        last_stage = MyN - 1
        ReDim Preserve ST(MyN)
        UBL = ST(last_stage).SurfaceL.GetUpperBound(0)
        ReDim Preserve ST(MyN).SurfaceL(UBL)
        For j = 0 To UBL
            ST(MyN).SurfaceL(j) = ST(last_stage).SurfaceL(j)
        Next
        UBR = ST(last_stage).SurfaceR.GetUpperBound(0)
        ReDim Preserve ST(MyN).SurfaceR(UBR)
        For j = 0 To UBR
            ST(MyN).SurfaceR(j).Y = ST(last_stage).SurfaceR(j).Y
            ST(MyN).SurfaceR(j).X = ST(last_stage).SurfaceR(j).X
            ST(MyN).SurfaceR(j) = ST(last_stage).SurfaceR(j)
        Next

        ST(MyN).FlowNetIsCalculated = False
        ' The caller's CopyCustomSlopes value decides whether custom slopes follow the previous
        ' stage.
        CopyStage_Methods(ST(last_stage), ST(MyN), True, True, CopyCustomSlopes)

        With ST
            i = MyN
            Try
                ' The dates follow the same rule as in AddStage: start at the previous end date,
                ' end 30 days later, and fall back to today if reading fails.
                ST(i).Stage_StartDate = ST(i - 1).Stage_EndDate
                ST(i).Stage_EndDate = DateAdd(DateInterval.Day, 30, ST(i).Stage_StartDate)
                ST(i).Stage_Overlap = 0
                ST(i).Stage_Duration = 30
            Catch ex As Exception
                ST(i).Stage_StartDate = Date.Today
                ST(i).Stage_EndDate = DateAdd(DateInterval.Day, 30, ST(i).Stage_StartDate)
                ST(i).Stage_Overlap = 0
                ST(i).Stage_Duration = 30
            End Try
        End With

    End Sub
    '*********************************************************
    '**** Subroutine that adds one stage item to support
    '*********************************************************
    Public Sub AddStageForSupports(ByRef MySP() As Support, ByVal MyN As Integer)
        Dim i, j, UB As Integer
        Dim last_stage = MyN - 1
        ' An empty or missing support array throws at GetUpperBound; AddStage calls this routine
        ' inside a Try.
        UB = MySP.GetUpperBound(0)
        For i = 0 To UB

            ' Every per-stage array is grown to MyN with Preserve, so the values of earlier stages
            ' are kept.
            ReDim Preserve MySP(i).IsActive(MyN)
            ReDim Preserve MySP(i).Fx(MyN)

            ReDim Preserve MySP(i).IsPrestressed(MyN)
            ReDim Preserve MySP(i).Prestress(MyN)

            ReDim Preserve MySP(i).IsActive(MyN)
            ReDim Preserve MySP(i).IsFixedatEnd(MyN)
            ReDim Preserve MySP(i).IsFixedatWall(MyN)
            ReDim Preserve MySP(i).AutoLength(MyN)
            ReDim Preserve MySP(i).Pall(MyN)
            ReDim Preserve MySP(i).PallGEO(MyN)
            ReDim Preserve MySP(i).Pult(MyN)
            ReDim Preserve MySP(i).PallSTR(MyN)
            ReDim Preserve MySP(i).PultGEO(MyN)
            ReDim Preserve MySP(i).PultSTR(MyN)
            ReDim Preserve MySP(i).ResultsExist(MyN)
            ReDim Preserve MySP(i).StressCheck(MyN)
            ReDim Preserve MySP(i).wL(MyN)
            ReDim Preserve MySP(i).ThermalE(MyN)
            ReDim Preserve MySP(i).uBottom(MyN)

            ReDim Preserve MySP(i).ML(MyN)
            ReDim Preserve MySP(i).MR(MyN)
            ReDim Preserve MySP(i).MLfactored(MyN)
            ReDim Preserve MySP(i).MRfactored(MyN)

            ReDim Preserve MySP(i).MxULTtop(MyN)

            ReDim Preserve MySP(i).VL(MyN)
            ReDim Preserve MySP(i).VR(MyN)
            ReDim Preserve MySP(i).VLfactored(MyN)
            ReDim Preserve MySP(i).VRfactored(MyN)
            ReDim Preserve MySP(i).VultL(MyN)
            ReDim Preserve MySP(i).VultR(MyN)

            ReDim Preserve MySP(i).TreatSlabAsPlug(MyN)
            ReDim Preserve MySP(i).CapGEOcalc(MyN)
            ReDim Preserve MySP(i).CapSTRcalc(MyN)
            ' In the new stage, results are cleared and the stress check is zeroed. Prestress is
            ' switched off and set to 0 whatever the previous stage held. Activity, Fx, fixity,
            ' auto length, wL, ThermalE and the plug flag are copied forward. The remaining
            ' arrays, such as capacities, moments and shears, stay at their default values.
            MySP(i).ResultsExist(MyN) = False
            MySP(i).StressCheck(MyN) = 0
            MySP(i).IsActive(MyN) = MySP(i).IsActive(last_stage)
            MySP(i).Fx(MyN) = MySP(i).Fx(last_stage)
            MySP(i).IsPrestressed(MyN) = False
            MySP(i).Prestress(MyN) = 0
            MySP(i).IsActive(MyN) = MySP(i).IsActive(last_stage)
            MySP(i).IsFixedatEnd(MyN) = MySP(i).IsFixedatEnd(last_stage)
            MySP(i).IsFixedatWall(MyN) = MySP(i).IsFixedatWall(last_stage)
            MySP(i).AutoLength(MyN) = MySP(i).AutoLength(last_stage)
            MySP(i).wL(MyN) = MySP(i).wL(last_stage)
            MySP(i).ThermalE(MyN) = MySP(i).ThermalE(last_stage)
            MySP(i).TreatSlabAsPlug(MyN) = MySP(i).TreatSlabAsPlug(last_stage)
        Next

    End Sub
    '*********************************************************
    '**** Subroutine that adds one stage item to surcharges
    '*********************************************************
    Public Sub AddStageForSurcharges(ByRef MySU() As Surcharge, ByVal MyN As Integer)
        Dim i, j, UB As Integer
        Dim last_stage As Integer
        last_stage = MyN - 1
        UB = MySU.GetUpperBound(0)
        For i = 0 To UB

            ReDim Preserve MySU(i).IsActive(MyN)
            ' ReDim Preserve can resize only the last dimension of a multi-dimensional array,
            ' which is why the stage is the second index. The first index keeps its two entries, 0
            ' and 1.
            ReDim Preserve MySU(i).Z(1, MyN)
            ReDim Preserve MySU(i).qX(1, MyN)
            ReDim Preserve MySU(i).qZ(1, MyN)

            MySU(i).IsActive(MyN) = MySU(i).IsActive(last_stage)
            ' Both entries, 0 and 1, of Z, qX and qZ are copied from the previous stage.
            MySU(i).Z(0, MyN) = MySU(i).Z(0, last_stage)
            MySU(i).Z(1, MyN) = MySU(i).Z(1, last_stage)
            MySU(i).qX(0, MyN) = MySU(i).qX(0, last_stage)
            MySU(i).qZ(0, MyN) = MySU(i).qZ(0, last_stage)
            MySU(i).qX(1, MyN) = MySU(i).qX(1, last_stage)
            MySU(i).qZ(1, MyN) = MySU(i).qZ(1, last_stage)

        Next

    End Sub
    '*********************************************************
    '**** Subroutine that adds one stage item to lineloads
    '*********************************************************
    Public Sub AddStageForLineLoads(ByRef MyL() As LineLoad, ByVal MyN As Integer)
        Dim i, j, UB As Integer
        Dim last_stage As Integer
        last_stage = MyN - 1
        UB = MyL.GetUpperBound(0)
        For i = 0 To UB

            ' Each line load has one value per stage, and the new stage copies activity, position
            ' and both force components from the previous stage.
            ReDim Preserve MyL(i).IsActive(MyN)
            ReDim Preserve MyL(i).Z(MyN)
            ReDim Preserve MyL(i).Px(MyN)
            ReDim Preserve MyL(i).Pz(MyN)

            MyL(i).IsActive(MyN) = MyL(i).IsActive(last_stage)
            MyL(i).Z(MyN) = MyL(i).Z(last_stage)
            MyL(i).Px(MyN) = MyL(i).Px(last_stage)
            MyL(i).Pz(MyN) = MyL(i).Pz(last_stage)

        Next

    End Sub
    ' Subroutine that creates a new stage for wall
    Public Sub AddStageWall(ByRef W1 As Wall, ByRef nST As Integer)
        Dim i As Integer, [case] As Integer
        Try
            ' [case] is the wall's current last stage. If it is exactly nST-1, one value is
            ' copied. If the wall lags further behind, every missing stage takes the last known
            ' value; for example, a bound of 1 with nST 4 fills indices 2, 3 and 4 from
            ' IsActive(1). A bound above nST is cut back to nST, and no value is written.
            [case] = W1.IsActive.GetUpperBound(0)
            ReDim Preserve W1.IsActive(nST)
            If [case] = nST - 1 Then
                W1.IsActive(nST) = W1.IsActive([case])
            ElseIf [case] < nST - 1 Then
                For i = [case] + 1 To nST
                    W1.IsActive(i) = W1.IsActive([case])
                Next
            End If
        Catch ex As Exception
            ' a volte  mai entrato in "Stato di Interruzione"
            ' AddStageWall, set 1 stage....
            ReDim W1.IsActive(nST)
            ' This branch is reached when IsActive has no array. The wall is then made active in
            ' every stage from 0 to nST.
            For i = 0 To nST
                W1.IsActive(i) = True
            Next
        End Try

    End Sub
#End Region


End Module
