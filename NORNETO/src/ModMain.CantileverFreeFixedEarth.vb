Option Explicit On

Partial Module ModMain



    ''' <summary>
    ''' Returns the peak apparent pressure of the first FHWA water control diagram, and writes the
    ''' formula with its numbers into tempECHO. With one support, TotalLoad 20 and H 30 give 2 x 20
    ''' / (30 + 10) = 1.0. With several supports, TotalLoad 20, H 30, H1 6 and HN1 9 give 2 x 20 /
    ''' (60 - 10) = 0.8.
    ''' </summary>
    Public Function FHWA_TotalMaxPressure(ByRef TotalLoad As Double, _
                                   ByRef HasOneSupport As Boolean, _
                                   ByRef H As Double, ByRef H1 As Double, ByRef HN1 As Double, _
                                   ByRef tempECHO As String) As Double

        '***************************************************************
        '*  This functions returns the maximum pressure for the first  *
        '*    water control pressure diagram                           *
        '*    REF: FHWA-SA-96-69R                                      *
        '*                                                             *
        '*    consult FHWA-SA-96-69R fig 9.1 page 4 -9                *
        '* cases:                                                      *
        '*  1. one support: 2xTotal Pres/(H +H/3)                      *
        '*  2. multiple supports: 2xTotalF/(2H-2(H1+HN1)/3)            *
        '*                                                             *
        '*                                                             *
        '*  Rev: OCT03, 2006                                           *
        '***************************************************************

        Dim TempA As Double = 0.0#

        ' Any exception makes the result 0. A zero denominator in Double arithmetic gives Infinity
        ' or NaN rather than an exception, so that case does not reach the Catch.
        Try
            If HasOneSupport = True Then
                TempA = 2 * TotalLoad / (H + H / 3)
                'DO NO ADD GW MAX PRESS: ADDED IN ACTUAL PROCEDURE
                tempECHO = "qMax (one support) = 2 x Total load / (H + H/3) = 2 x " & _
                            Math.Round(TotalLoad, 3) & "/(" & Math.Round(H, 3) & " + " & _
                            Math.Round(H, 3) & "/3)= " & Math.Round(TempA, 3) & GeneralInfo.UnitS
            Else
                TempA = 2 * TotalLoad / (2 * H - 2 * (H1 + HN1) / 3)
                'DO NO ADD GW MAX PRESS: ADDED IN ACTUAL PROCEDURE
                tempECHO = "qMax (mult. support) = 2 x Total load / (2 H -2 (H1+HN1)/3) = 2 x " & _
                             Math.Round(TotalLoad, 3) & _
                             "/(2 x " & Math.Round(H, 3) & " + 2(" & Math.Round(H1, 3) & _
                             " + " & Math.Round(HN1, 3) & ")/3)= " & _
                             Math.Round(TempA, 3) & GeneralInfo.UnitS
            End If
        Catch ex As Exception
            TempA = 0.0#
        End Try
        Return TempA
    End Function


    Public Sub FHWA_UndrainedClaySactiveSet(ByRef S As SoilSpring, ByRef ST As Stage, _
                               ByRef MySoils() As Soil, ByRef MyB As Boring)

        If Not MySoils(S.SoilIndex).IsClay Then Exit Sub

        Select Case ST.UndrainedAnalysis
            Case 0 '(Use total stress)
            Case 1, 2


        End Select

    End Sub

    ''' <summary>
    ''' Runs the free earth solver, the fixed earth solver, or both, as the stage flags say. When
    ''' both are set, the fixed earth results are written last, so they are the ones left in the
    ''' wall arrays.
    ''' </summary>
    Public Sub Cantilever_Conventional(ByVal MyN As Integer, _
                                       ByRef MyW As Wall, _
                                       ByRef MYST As Stage, ByRef MySTF As Stage, _
                                       ByVal MyGWT As GroundWater, _
                                       ByRef MyB As Boring, _
                                       ByVal Dr_Side As Integer, ByVal Rs_Side As Integer, _
                                       ByRef MyU As Integer, ByVal Windex As Integer, _
                                       ByRef MySoils() As Soil, _
                                       ByRef tempUserCode As General_SoilCode, _
                                       ByRef DS As DesignSection, _
                                       ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, _
                                       ByRef EchoString As String, _
                                       ByRef TXT_UP As TextBox, ByRef UseCustomLineMode As Boolean, _
                                       ByRef MySpaceS As String)

        '******************************************************************
        '*  This subroutine solves a cantiliver wall problem as set      *
        '*  by either a free earth method (rigid body method) or         *
        '*  fixed earth method(moment is zeroed at the bottom of the     *
        '*  wall.                                                        *
        '*                                                               *
        '******************************************************************

        Dim Save_Pas_SaveR As Double
        Dim Save_PasFS_R As Double
        Dim Save_PasReachR As Double
        Dim Save_PasFoS_R As Double
        Dim Save_Failure_R As Boolean

        ' For wall type 7 the toe results are saved here and restored at the end. The call then
        ' changes only the diagrams in MyW, and the toe factors and failure flag of MYST keep
        ' their earlier values.
        If MyW.WallType = 7 Then
            'save values before calling the cantilever subs
            Save_Pas_SaveR = MYST.ToeFSrot
            Save_PasFS_R = MYST.ToeFSpas
            Save_PasReachR = MYST.ToeFSembed
            Save_PasFoS_R = MYST.ToeFS
            Save_Failure_R = MYST.HasFailed
        End If

        If MYST.FreeEarth = True Then
            'free earth
            MyScratch.WriteMSG(vbTab & vbTab & "Cantilever earth solution: Free earth method")
            Cantilever_FreeEarth(MyN, MyW, MYST, MyGWT, MyB, Dr_Side, Rs_Side, _
                                 MyU, Windex, DS, tempUserCode, 0, _
                                 UseStandardFactorB, StandardFactor, EchoString, MySpaceS)

        End If


        ' Cantilever_FixedEarth runs the free earth solution again itself before its own search.
        If MYST.FixedEarth = True Then
            'fixed earth
            MyScratch.WriteMSG(vbTab & vbTab & "Cantilever earth solution: Fixed earth method (note solution is approximate)")
            Cantilever_FixedEarth(MyN, MyW, MYST, MySTF, MyGWT, MyB, Dr_Side, Rs_Side, _
                                  MyU, Windex, MySoils, tempUserCode, DS, 0, _
                                  UseStandardFactorB, StandardFactor, _
                                  EchoString, TXT_UP, UseCustomLineMode, MySpaceS)

        End If
        ' The restore must come after both solvers, because each one overwrites these stage
        ' fields.
        If MyW.WallType = 7 Then
            'restore the pas fsrot and pas fspas values to the saved values
            MYST.ToeFSrot = Save_Pas_SaveR
            MYST.ToeFSpas = Save_PasFS_R
            MYST.ToeFSembed = Save_PasReachR
            MYST.ToeFS = Save_PasFoS_R
            MYST.HasFailed = Save_Failure_R

        End If
    End Sub

    ''' <summary>
    ''' Solves the cantilever by the free earth method and writes moment, shear, slope and
    ''' deflection into column MyN of the wall arrays. The local arrays cover nodes 0 to Nd and
    ''' start at zero, so nothing carries over from an earlier stage.
    ''' </summary>
    Public Sub Cantilever_FreeEarth(ByVal MyN As Integer, _
                                    ByRef MyW As Wall, _
                                    ByRef MYST As Stage, _
                                    ByVal MyGWT As GroundWater, _
                                    ByRef MyB As Boring, _
                                    ByVal Dr_Side As Integer, ByVal Rs_Side As Integer, _
                                    ByRef MyU As Integer, ByVal Windex As Integer, _
                                    ByRef DS As DesignSection, _
                                    ByRef TempUserCode As General_SoilCode, _
                                    ByRef SoilCase1 As Integer, _
                                    ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, _
                                    ByRef EchoString As String, ByRef MySpaceS As String)

        '******************************************************************
        '*  This subroutine solves a cantiliver wall problem as set      *
        '*  by free earth method (Rigid body method).                    *
        '*  zeros all array holding this calculation to  eliminate any   *
        '*  leftover array values                                        *
        '*                                                               *
        '******************************************************************

        Dim Nd1 As Integer = MyW.Nd    'dimension variables
        Dim tempVI(Nd1) As Double
        Dim tempVJ(Nd1) As Double
        Dim tempPR(Nd1) As Double
        Dim tempPL(Nd1) As Double ' Force
        Dim TempQ(Nd1) As Double 'point load and Line load in Kips ONLY
        Dim TempN(Nd1) As Double
        Dim ALoad As Double
        Dim PMAx As Double

        Dim tempM(Nd1) As Double
        Dim tempSL(Nd1) As Double
        Dim tempY(Nd1) As Double
        Dim tempN1(Nd1) As Double

        Dim iZm As Integer
        Dim Z_Offset As Double
        Dim tempY1 As Double
        Dim TempY2 As Double

        Dim i As Integer
        Dim j As Integer
        Dim UB_Pas As Double
        Dim UB_Rot As Double

        For i = 0 To Nd1
            tempN1(i) = 0.0#
            TempN(i) = 0.0#

        Next i
        j = MYST.SurfaceL.GetUpperBound(0)
        ' The reference level is the lower of the last SurfaceL point and the first SurfaceR
        ' point. The line loads and the total pressure diagram below are both placed relative to
        ' it.
        Z_Offset = Math.Min(MYST.SurfaceL(j).Y, MYST.SurfaceR(0).Y)

        ' TempQ must be filled before shear, moment and the toe checks, because all of them take
        ' it.
        Call Place_LineLoadQ(MyN, TempQ, MyW, MYST, MyGWT, _
                                 MyB, Z_Offset, Dr_Side, Windex, DS, _
                                 TempUserCode, 0, _
                                 UseStandardFactorB, StandardFactor, EchoString, MySpaceS)

        'First write the total pressure diagram
        Call Place_TotalPres(MyN, MyW, tempPR, tempPL, Z_Offset, Dr_Side, _
                               TempUserCode.S(SoilCase1).F_WaterDR, _
                               TempUserCode.S(SoilCase1).F_WaterRES, MYST.UseNetWaterForceMethod)
        ' Must follow Place_TotalPres, because it is given the pressure arrays just filled.
        Call Pass_WL_ToWall(MyW, MyN, tempPR, tempPL)
        'Now place the shear load along the length
        ALoad = Place_Shear(MyN, MyW, tempVI, tempVJ, tempPR, tempPL, _
                            TempQ, TempN)

        'place the moment along the length
        PMAx = Place_Moment(MyN, MyW, tempM, tempVI, tempVJ, tempPR, tempPL, TempQ)

        'now sum the moment from Nd
        iZm = I_ZeroMoment(MyN, MyW.iExc(MyN), MyW.Nd, tempM, MyW, Dr_Side)

        '***************************************************
        'This next section figures the toe safety factors
        'from the passive and the rotation checks
        '***************************************************
        Dim T1 As Double
        Dim FR As Double
        Dim ToeFSROT97 As Double
        Dim Length_From_ExcavationToBase_R As Double
        Dim ToeFS_Min As Double
        'a zero moment point was found:
        If iZm > 0 Then
            'now use this value of iZm to set all values <0 to 0.0
            'and all values after iZm to 0.0
            Call Set_Value(0.0#, iZm, MyW.Nd, tempM)
            MYST.HasFailed = False
            ' Required embedment, from the excavation level down to the zero moment node. For
            ' example, EL(iExc) 100 and EL(iZm) 85 give T1 = 15.
            T1 = (MyW.EL(MyW.iExc(MyN)) - MyW.EL(iZm)) * 1.0#
            Try
                ' Ratio of available to required embedment. With a base at EL 75, (100 - 75) / 15
                ' = 1.667.
                FR = (MyW.EL(MyW.iExc(MyN)) - MyW.EL(MyW.Nd)) / T1
            Catch ex As Exception
                FR = 0.0#
            End Try
            If MYST.Use_FS_PAS = True Then
                Try
                    ToeFSROT97 = Cant_FS_PAS(MyN, Dr_Side, MyW, TempQ, 0.0#, _
                    MyW.Nd, UB_Pas, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, MYST.UseNetWaterForceMethod, _
                            MYST.ToeFSpas_Fdr, MYST.ToeFSpas_Fres)
                Catch ex As Exception
                    ' A failing check yields 0, which then becomes the minimum, so the reported
                    ' toe factor is 0.
                    ToeFSROT97 = 0.0#
                End Try
            End If
            If MYST.Use_FS_ROT = True Then
                Try
                    Length_From_ExcavationToBase_R = Cant_Toe_ROT(MyN, MyW, MYST, _
                Dr_Side, MyW.Nd, TempQ, Z_Offset, UB_Rot, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, MYST.UseNetWaterForceMethod)
                Catch ex As Exception
                    Length_From_ExcavationToBase_R = 0.0#
                End Try
            End If
            ' ToeFS_Min starts at the embedment ratio, and each enabled check can only lower it.
            ' ReqToe starts at T1, and each enabled check can only raise it to its own required
            ' length.
            ToeFS_Min = FR
            TempY2 = T1

            If MYST.Use_FS_PAS = True And MYST.Use_FS_ROT = True Then
                'Conventional, FS PAS and FS ROT:
                'compare both the passive factor
                ' and the Length_From_ExcavationToBase_R
                ToeFS_Min = Math.Min(ToeFS_Min, ToeFSROT97)   'New
                MYST.ToeFSpas = ToeFSROT97  'New
                TempY2 = Math.Max(TempY2, UB_Pas)
                ToeFS_Min = Math.Min(ToeFS_Min, Length_From_ExcavationToBase_R)
                MYST.ToeFSrot = Length_From_ExcavationToBase_R
                TempY2 = Math.Max(TempY2, UB_Rot)
            End If

            If MYST.Use_FS_PAS = True And MYST.Use_FS_ROT = False Then
                'Conventional and FS PAS:
                ToeFS_Min = Math.Min(ToeFS_Min, ToeFSROT97)   'New
                MYST.ToeFSpas = ToeFSROT97  'New
                TempY2 = Math.Max(TempY2, UB_Pas)
            End If
            If MYST.Use_FS_PAS = False And MYST.Use_FS_ROT = True Then
                'Conventional and FS ROT:
                'compare with the Length_From_ExcavationToBase_R
                ToeFS_Min = Math.Min(ToeFS_Min, Length_From_ExcavationToBase_R)
                MYST.ToeFSrot = Length_From_ExcavationToBase_R
                TempY2 = Math.Max(TempY2, UB_Rot)
            End If
            ' The toe factor is rounded to 3 places and the required toe to 2.
            MYST.ToeFS = Math.Round(ToeFS_Min, 3)  'New
            MYST.ReqToe = Math.Round(TempY2, 2)  'New

        Else
            'no zero moment point: the wall fails
            MYST.HasFailed = True
            ' A required toe of -1 marks a stage with no zero moment point.
            MYST.ReqToe = -1.0
            If MYST.Use_FS_PAS = True Then
                Try
                    ToeFSROT97 = Cant_FS_PAS(MyN, Dr_Side, MyW, TempQ, 0.0#, _
                                 MyW.Nd, UB_Pas, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, MYST.UseNetWaterForceMethod, _
                            MYST.ToeFSpas_Fdr, MYST.ToeFSpas_Fres)
                Catch ex As Exception
                    ToeFSROT97 = 0.0#
                End Try
            End If
            If MYST.Use_FS_ROT = True Then
                Try
                    Length_From_ExcavationToBase_R = Cant_Toe_ROT(MyN, MyW, MYST, _
                Dr_Side, MyW.Nd, TempQ, Z_Offset, UB_Rot, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, MYST.UseNetWaterForceMethod)
                Catch ex As Exception
                    Length_From_ExcavationToBase_R = 0.0#
                End Try
            End If
            ' ToeFS comes only from the enabled checks here. If neither check is enabled,
            ' ToeFS_Min keeps its default of 0.
            If MYST.Use_FS_PAS = True And MYST.Use_FS_ROT = True Then
                'FS PAS and FS ROT:
                'compare both the passive factor
                ' and the Length_From_ExcavationToBase_R
                ToeFS_Min = ToeFSROT97   'New
                MYST.ToeFSpas = ToeFSROT97  'New
                ToeFS_Min = Math.Min(ToeFS_Min, Length_From_ExcavationToBase_R)   'New
                MYST.ToeFSrot = Length_From_ExcavationToBase_R
            ElseIf MYST.Use_FS_PAS = True And MYST.Use_FS_ROT = False Then
                ToeFS_Min = ToeFSROT97   'New
                MYST.ToeFSpas = ToeFSROT97  'New
            ElseIf MYST.Use_FS_PAS = False And MYST.Use_FS_ROT = True Then
                ToeFS_Min = Length_From_ExcavationToBase_R   'New
                MYST.ToeFSrot = Length_From_ExcavationToBase_R
            End If


            MYST.ToeFS = Math.Round(ToeFS_Min, 3)  'New
        End If


        ' Below the zero moment node, all shear is cleared except VI at that node. This way slope
        ' and deflection are built only from the loads above it.
        If iZm > 0 Then
            Call Set_Value(0.0#, iZm, MyW.Nd, tempVJ)
            tempY1 = tempVI(iZm)
            Call Set_Value(0.0#, iZm, MyW.Nd, tempVI)
            tempVI(iZm) = tempY1
            ' Pressures are cleared only when at least two nodes lie below iZm.
            If iZm + 1 < MyW.Nd Then
                tempPL(iZm) = 0.0#
                For i = iZm + 1 To MyW.Nd
                    tempPR(i) = 0.0#
                    tempPL(i) = 0.0#
                Next i
            End If
        End If

        ' Called with the final moments, before slope and deflection are placed.
        Call SetUpWallEI(MyW, MyN, tempM, MyU, DS)

        'Place the slope along the length
        Call Place_CantSlope(MyN, MyW, tempSL, tempM, tempVI, tempVJ, _
                             tempPR, tempPL, TempQ, DS.ProjectInfo)
        'Place the Y deflection along the length
        Call Place_CantDeflections(MyN, MyW, tempY, tempN1, tempSL, _
                                   tempM, tempVI, tempVJ, tempPR, tempPL, TempQ, _
                                   DS.ProjectInfo)

        'now place the arrays;
        For i = 0 To MyW.Nd
            MyW.M(i, MyN) = tempM(i)
            MyW.VI(i, MyN) = tempVI(i)
            MyW.VJ(i, MyN) = tempVJ(i)
            MyW.an(i, MyN) = tempSL(i)
            MyW.dx(i, MyN) = tempY(i)
        Next i
    End Sub

    ''' <summary>
    ''' Runs the free earth solution first, then moves the toe spring layout until the moment and
    ''' shear about a node below the peak moment fall within tolerance. If the free earth stage
    ''' failed, the method exits and leaves the free earth results in MyW.
    ''' </summary>
    Public Sub Cantilever_FixedEarth(ByVal MyN As Integer, _
                                    ByRef MyW As Wall, _
                                    ByRef MYST As Stage, ByRef MySTF As Stage, _
                                    ByVal MyGWT As GroundWater, _
                                    ByRef MyB As Boring, _
                                    ByVal Dr_Side As Integer, ByVal Rs_Side As Integer, _
                                    ByRef MyU As Integer, ByVal Windex As Integer, _
                                    ByRef MySoils() As Soil, _
                                    ByRef tempUserCode As General_SoilCode, _
                                    ByRef DS As DesignSection, ByRef SoilCase1 As Integer, _
                                    ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, _
                                    ByRef EchoString As String, _
                                    ByRef TXT_UP As TextBox, ByRef UseCustomLineMode As Boolean, _
                                    ByRef MySpaceS As String)

        '******************************************************************
        '*  This subroutine solves a cantiliver wall problem as set      *
        '*  by a free earth method and fixed earth method(moment is      *
        '*  zeroed at the bottom of the wall                             *
        '*  zeros all array holding this calculation to  eliminate any   *
        '*  leftover array values                                        *
        '*                                                               *
        '*  Fixed earth method is very approximate                       *
        '******************************************************************

        'solve for the toe as a free earth method
        'then solve for the fixed earth measure.
        'the fixed earth measure is calculated by redefining piece line segment
        '
        Dim tempST As String
        Dim Nd1 As Integer = MyW.Nd    'dimension variables
        Dim tempVI(Nd1) As Double
        Dim tempVJ(Nd1) As Double
        Dim tempPR(Nd1) As Double
        Dim tempPL(Nd1) As Double ' Force
        Dim TempQ(Nd1) As Double 'point load and Line load in Kips ONLY
        Dim TempN(Nd1) As Double
        Dim ALoad As Double
        Dim PMAx As Double

        Dim tempM(Nd1) As Double
        Dim tempSL(Nd1) As Double
        Dim tempY(Nd1) As Double
        Dim tempN1(Nd1) As Double

        Dim Z_Offset As Double
        Dim tempY1 As Double

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer


        'First solve for a free earth condition to get a value for the toe
        For j = 0 To Nd1
            tempN1(j) = 0.0#
            TempN(j) = 0.0#

        Next j

        Call Cantilever_FreeEarth(MyN, MyW, MYST, MyGWT, MyB, Dr_Side, Rs_Side, _
                                  MyU, Windex, DS, tempUserCode, SoilCase1, _
                                  UseStandardFactorB, StandardFactor, EchoString, MySpaceS)
        If MYST.HasFailed = True Then Exit Sub
        Dim tempF1 As Double
        Dim TempF2R As Double
        tempF1 = tempUserCode.S(SoilCase1).F_WaterDR
        TempF2R = tempUserCode.S(SoilCase1).F_WaterRES

        ' Same reference level as in the free earth solution, so the line loads match.
        k = MYST.SurfaceL.GetUpperBound(0)
        Z_Offset = Math.Min(MYST.SurfaceL(k).Y, MYST.SurfaceR(0).Y)
        Call Place_LineLoadQ(MyN, TempQ, MyW, MYST, MyGWT, _
                       MyB, Z_Offset, Dr_Side, Windex, DS, _
                             tempUserCode, SoilCase1, _
                             UseStandardFactorB, StandardFactor, EchoString, MySpaceS)
        '
        '  will store the initial piece line configuration in case a change is made
        '  to the piece line in the piece line solution.
        '
        Dim SpLI(MyW.Nd) As Double  'left spring fx
        Dim SpLJ(MyW.Nd) As Double   'left spring
        Dim SpRI(MyW.Nd) As Double
        Dim SpRJ(MyW.Nd) As Double
        Dim tempSpLI(MyW.Nd) As Double   'left spring fx
        Dim tempSpLJ(MyW.Nd) As Double   'left spring
        Dim tempSpRI(MyW.Nd) As Double
        Dim tempSpRJ(MyW.Nd) As Double

        ' Captures the spring values before the pressures are placed again, so the part above the
        ' peak moment can be restored later.
        Select Case Dr_Side
            Case -1, 1
                For j = 0 To MyW.Nd
                    SpLI(j) = MyW.SpLI(j).R(MyN) 'left spring fx
                    SpLJ(j) = MyW.SpLJ(j).R(MyN)   'left spring
                    SpRI(j) = MyW.SpRI(j).R(MyN)
                    SpRJ(j) = MyW.SpRJ(j).R(MyN)
                Next j

        End Select
        '*******************************************
        '* PLACE ACTING PRESSUERS
        '*******************************************
        Select Case Dr_Side
            ' The acting side argument is the opposite of Dr_Side, and the resisting side argument
            ' equals it.
            Case -1
                Call Place_ActingPressures1(MyN, MyW, MYST, MySTF, MyGWT, MyB, _
                                                    MyU, 1, MySoils, tempUserCode, DS, _
                                                    False, TXT_UP, UseCustomLineMode)
                Call Place_ResistingPressures1(MyN, MyW, MYST, MySTF, MyGWT, MyB, _
                                                        -1, MyU, MySoils, tempUserCode, DS, _
                                                        UseCustomLineMode, MySpaceS, tempST)
            Case 1
                Call Place_ActingPressures1(MyN, MyW, MYST, MySTF, MyGWT, MyB, _
                                                MyU, -1, MySoils, tempUserCode, DS, _
                                                False, TXT_UP, UseCustomLineMode)
                'RIGHT SESIMIC DRIVER CURRENT:
                Call Place_ResistingPressures1(MyN, MyW, MYST, MySTF, MyGWT, MyB, _
                                                    1, MyU, MySoils, tempUserCode, DS, _
                                                    UseCustomLineMode, MySpaceS, tempST)
        End Select


        ' After placement, the tempSp arrays hold the newly placed springs for either driving
        ' side.
        Select Case Dr_Side
            Case -1
                For j = 0 To MyW.Nd
                    tempSpLI(j) = MyW.SpLI(j).R(MyN)   'left spring fx
                    tempSpLJ(j) = MyW.SpLJ(j).R(MyN)   'left spring
                    tempSpRI(j) = MyW.SpRI(j).R(MyN)
                    tempSpRJ(j) = MyW.SpRJ(j).R(MyN)
                Next j
            Case 1
                For j = 0 To MyW.Nd
                    tempSpLI(j) = MyW.SpLI(j).R(MyN)   'left spring fx
                    tempSpLJ(j) = MyW.SpLJ(j).R(MyN)   'left spring
                    tempSpRI(j) = MyW.SpRI(j).R(MyN)
                    tempSpRJ(j) = MyW.SpRJ(j).R(MyN)
                Next j

        End Select

        'For Piecwise Line Shape
        'First find the maximum moment of the free earth solution.
        'Then Move the Toe out until the Sum of the moments about i to i1 is zero.
        '
        Dim M_cycle_Ai_to_Ain As Double
        Dim Z_0_to_At_QC_0 As Double
        Dim BASE_iExc As Integer
        Dim TempY2R As Double

        Dim iL As Integer
        Dim [iN] As Integer

        Dim Check1 As Boolean
        Dim Prev_Shear As Double

        Dim T2_Moment As Double
        Dim T2_Shear_F_Lt As Double
        Dim T2_Shear_Dl As Double


        'Calculate the location of the maximum force and Moment about iExc

        M_cycle_Ai_to_Ain = MyW.M(0, MyN)
        BASE_iExc = MyW.iExc(MyN)
        ' The shear at the excavation node sets the tolerance used in the toe search.
        Z_0_to_At_QC_0 = MyW.VI(MyW.iExc(MyN), MyN)


        'Determine the direction of the active wedge force
        Select Case Dr_Side
            ' For Dr_Side -1 the largest moment below the excavation is sought, and for 1 the most
            ' negative. If no node beats the start value, TempY2R stays 0 and BASE_iExc stays at
            ' the excavation node.
            Case -1

                For j = MyW.iExc(MyN) + 1 To MyW.Nd
                    If M_cycle_Ai_to_Ain < MyW.M(j, MyN) Then
                        M_cycle_Ai_to_Ain = MyW.M(j, MyN)
                        TempY2R = MyW.M(j, MyN)
                        T2_Shear_Dl = MyW.VJ(j, MyN)
                        BASE_iExc = j
                    End If
                Next j
            Case 1
                For j = MyW.iExc(MyN) + 1 To MyW.Nd
                    If M_cycle_Ai_to_Ain > MyW.M(j, MyN) Then
                        M_cycle_Ai_to_Ain = MyW.M(j, MyN)
                        TempY2R = MyW.M(j, MyN)
                        T2_Shear_Dl = MyW.VJ(j, MyN)
                        BASE_iExc = j
                    End If
                Next j
        End Select

        'restore the springs down to the location of the maximum moment
        Select Case Dr_Side
            Case -1, 1
                For j = 0 To BASE_iExc
                    MyW.SpLI(j).R(MyN) = SpLI(j)
                    MyW.SpLJ(j).R(MyN) = SpLJ(j)
                    MyW.SpRI(j).R(MyN) = SpRI(j)
                    MyW.SpRJ(j).R(MyN) = SpRJ(j)
                Next j
        End Select


        ' Each start node from the peak moment down to Nd - 2 is tried in turn, and for each one
        ' every deeper node is tried as the toe.
        For k = BASE_iExc To MyW.Nd - 2
            Select Case Dr_Side
                Case -1
                    MyW.SpLI(k).R(MyN) = SpLI(k)
                    MyW.SpLJ(k).R(MyN) = SpLJ(k)
                    MyW.SpRI(k).R(MyN) = SpRI(k)
                    MyW.SpRJ(k).R(MyN) = SpRJ(k)
                Case 1
                    MyW.SpLI(k).R(MyN) = tempSpLI(k)
                    MyW.SpLJ(k).R(MyN) = tempSpLJ(k)
                    MyW.SpRI(k).R(MyN) = tempSpRI(k)
                    MyW.SpRJ(k).R(MyN) = tempSpRJ(k)
            End Select
            Check1 = False
            Prev_Shear = 0.0#

            For i = k + 1 To MyW.Nd
                'subroutine computes new set  lengths, etc.
                Call Place_FixedCantR(MyN, Dr_Side, MyW, k, i, _
                                      SpLI, SpLJ, tempSpLI, tempSpLJ, _
                                      tempSpRI, tempSpRJ, SpRI, SpRJ)
                Call Place_TotalPresI1toI2(MyN, MyW, BASE_iExc, i, tempPR, tempPL, MyW.iExc(MyN), _
                                           Dr_Side, tempF1, TempF2R, MYST.UseNetWaterForceMethod)
                T2_Moment = Mbot_about_i(BASE_iExc, i, MyW, TempQ, tempPR, tempPL, 0.0#, _
                                           Dr_Side)
                T2_Shear_F_Lt = Total_F_i1toi2(MyN, MyW, BASE_iExc, i, tempPR, tempPL, _
                                               TempQ, TempN)

                Select Case Dr_Side
                    Case -1
                        ' A toe is accepted when its moment lies between 0.9 and 1.05 times the
                        ' peak, with the sign set by Dr_Side. For example, a peak of 200 accepts
                        ' -210 to -180. The shear must also lie within half the excavation shear:
                        ' an excavation shear of 40 accepts -20 to 20.
                        If T2_Moment <= -0.9 * TempY2R And T2_Moment >= -1.05 * TempY2R Then
                            If T2_Shear_F_Lt > 0.0 And Prev_Shear < 0.0 Then Check1 = True

                            If T2_Shear_F_Lt <= 0.5 * Z_0_to_At_QC_0 And T2_Shear_F_Lt > -0.5 * Z_0_to_At_QC_0 Then
                                [iN] = i
                                iL = k
                                ' The scan runs in increasing order, so the first match is the
                                ' shallowest start node and then the shallowest toe.
                                GoTo ToeFound
                            End If

                            Prev_Shear = T2_Shear_F_Lt
                        End If
                    Case 1
                        If T2_Moment >= -0.9 * TempY2R And T2_Moment <= -1.05 * TempY2R Then
                            If T2_Shear_F_Lt >= 0.5 * Z_0_to_At_QC_0 And T2_Shear_F_Lt < -0.5 * Z_0_to_At_QC_0 Then
                                [iN] = i
                                iL = k
                                GoTo ToeFound
                            End If
                        End If
                End Select
            Next i

        Next k
        ' With no match, iN and iL keep their default of 0. The stage is then marked failed, and
        ' the sign clearing below covers the whole wall.
        GoTo EndSearch1

ToeFound:
        ' Springs at and below the found toe are replaced with the values captured after the
        ' pressures were placed.
        k = [iN]
        Select Case Dr_Side
            Case -1
                MyW.SpLJ(k).R(MyN) = tempSpRJ(k)
                MyW.SpRJ(k).R(MyN) = tempSpRJ(k)
            Case 1
                MyW.SpLJ(k).R(MyN) = tempSpLJ(k)
                MyW.SpRJ(k).R(MyN) = tempSpRJ(k)
        End Select

        '
        For k = [iN] + 1 To MyW.Nd
            Select Case Dr_Side
                Case -1
                    'only the right side springs will contribute
                    MyW.SpLI(k).R(MyN) = tempSpRI(k)
                    MyW.SpLJ(k).R(MyN) = tempSpRJ(k)
                    MyW.SpRI(k).R(MyN) = tempSpRI(k)
                    MyW.SpRJ(k).R(MyN) = tempSpRJ(k)
                Case 1
                    MyW.SpLI(k).R(MyN) = tempSpLI(k)   'left spring fx
                    MyW.SpLJ(k).R(MyN) = tempSpLJ(k)   'left spring
                    MyW.SpRI(k).R(MyN) = tempSpRI(k)
                    MyW.SpRJ(k).R(MyN) = tempSpRJ(k)
            End Select
        Next k

        '*******************************************
        '* End of fixed earth adjustments to piece line
        '*******************************************
EndSearch1:
        'note
        '     this function is used to place the total pressure diagram
        '   the pressure diagram is drawn with respect to and to the left
        '   of the springs and the wall. For seismic the springs have been
        '   reversed such they are now a right sided sp[rings so the pressure
        '   diagram is still plcaed on the left side of the springs and the wall
        '   although they are now right sided springs
        Call Place_TotalPres(MyN, MyW, tempPR, tempPL, Z_Offset, Dr_Side, _
                               tempUserCode.S(SoilCase1).F_WaterDR, _
                               tempUserCode.S(SoilCase1).F_WaterRES, MYST.UseNetWaterForceMethod)
        ' Must follow Place_TotalPres, because it is given the pressure arrays just filled.
        Call Pass_WL_ToWall(MyW, MyN, tempPR, tempPL)
        'Now place the shear load along the length
        ALoad = Place_Shear(MyN, MyW, tempVI, tempVJ, tempPR, tempPL, _
                            TempQ, TempN)

        'place the moment along the length
        PMAx = Place_Moment(MyN, MyW, tempM, tempVI, tempVJ, tempPR, tempPL, TempQ)

        'clear the moments of the wrong sign below the found location
        Select Case Dr_Side
            Case -1
                For j = iL To MyW.Nd
                    If tempM(j) < 0.0# Then
                        tempM(j) = 0.0#
                        MyW.M(j, MyN) = 0.0#
                        MyW.VJ(j, MyN) = 0.0#
                        MyW.VI(j, MyN) = 0.0#
                    End If
                Next j
            Case 1
                For j = iL To MyW.Nd
                    If tempM(j) > 0.0# Then
                        tempM(j) = 0.0#
                        MyW.M(j, MyN) = 0.0#
                        MyW.VJ(j, MyN) = 0.0#
                        MyW.VI(j, MyN) = 0.0#
                    End If
                Next j
        End Select

        'now use this value of iN to set all values <0 to 0.0
        'and all values after iN to 0.0
        If [iN] > 0 Then
            Call Set_Value(0.0#, [iN], MyW.Nd, tempM)
            MYST.HasFailed = False
            ' Required toe is measured from the excavation to the found node. For example, 100 -
            ' 88 = 12, and with the base at 75 the toe factor is 25 / 12 = 2.083, which is not
            ' rounded here.
            MYST.ReqToe = MyW.EL(MyW.iExc(MyN)) - MyW.EL([iN])
            If MYST.ReqToe < (MyW.EL(MyW.iExc(MyN)) - MyW.EL(MyW.Nd)) Then
                MYST.HasFailed = False
                Try
                    MYST.ToeFS = (MyW.EL(MyW.iExc(MyN)) - MyW.EL(MyW.Nd)) / MYST.ReqToe
                Catch ex As Exception
                    MYST.ToeFS = 0.0#
                End Try
            Else
                ' When the required toe reaches or passes the wall base, the toe factor is 0 but
                ' the stage is not marked failed.
                MYST.ToeFS = 0.0#
            End If

        Else
            MYST.HasFailed = True
            MYST.ReqToe = -1.0
        End If
        ' As in the free earth solution, shear and pressures below the toe node are cleared before
        ' slope and deflection are placed.
        If [iN] > 0 Then
            Call Set_Value(0.0#, [iN], MyW.Nd, tempVJ)
            tempY1 = tempVI([iN])
            Call Set_Value(0.0#, [iN], MyW.Nd, tempVI)
            tempVI([iN]) = tempY1
            If [iN] + 1 < MyW.Nd Then
                tempPL([iN]) = 0.0#
                For j = [iN] + 1 To MyW.Nd
                    tempPR(j) = 0.0#
                    tempPL(j) = 0.0#
                Next j
            End If
        End If
        '
        Call SetUpWallEI(MyW, MyN, tempM, MyU, DS)
        'Place the slope along the length
        Call Place_CantSlope(MyN, MyW, tempSL, tempM, tempVI, tempVJ, _
                             tempPR, tempPL, TempQ, DS.ProjectInfo)
        'Place the Y deflection along the length
        Call Place_CantDeflections(MyN, MyW, tempY, tempN1, tempSL, _
                                   tempM, tempVI, tempVJ, tempPR, tempPL, TempQ, _
                                   DS.ProjectInfo)

        'now place the arrays;
        For j = 0 To MyW.Nd
            ' These values overwrite the free earth results written into column MyN earlier in
            ' this call.
            MyW.M(j, MyN) = tempM(j)
            MyW.VI(j, MyN) = tempVI(j)
            MyW.VJ(j, MyN) = tempVJ(j)
            MyW.an(j, MyN) = tempSL(j)
            MyW.dx(j, MyN) = tempY(j)
        Next j
    End Sub


End Module
