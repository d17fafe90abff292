' Evaluates how building footings load the ground near an embedded wall, and writes building data
' out as delimited text. The two point functions loop over every building's footing grid, skip
' footings that are inactive in stage MyN or that a wall separates from the point, and sum the
' per-footing vertical or horizontal stress from Footing_Sz or Calc_SX3D_Footing_AtPoint.
' Qy_Buildingfootings adds footing loads into the slices of a slope surface between y limits, and
' Find_Ylimits_BuildingFootings is what sets those limits. The text routines append to one shared
' string in a fixed order, which a reader must follow field for field.
Option Strict Off
Option Explicit On

Imports System

Partial Module MOD_Buildings

    '****************************************************************************************
    '*CLASS THAT CONTAINS ALL ROUTINES TO OPERATE BUILDINGS FOR CALCULATION OF EMBEDDED WALLS
    '*TO VIEW PRIVATE DATA OF A BUILDING A FUNCTION MUST BE CALLED
    '*UNITS ARE:
    '*  NOT SPECIFIED
    '*
    'September (FRIDAY) 13-2002 (AT ALAMO) VB.NET VERSION IMPLEMENTATION
    'February 3, 2006 (MIAMI): Changed length units so they can handle either METRIC or ENGLISH units
    'March 7, 2008 (MIAMI): Expanded compatibility and data filling capabilities to support MULTI-FLOOR BUILDINGS. Code changed but kept many original functions for previous version compatibility
    '****************************************************************************************

    ''''------------------------- PART VII: STRESS/SERVICABILITY EVALUATION (AT POINT; BUILDING SLICES (MESHES AND LoadS), ACTIVE PASSIVE (EXTERNAL PRESSURE), etc
#Region "PART VII: STRESS/SERVICABILITY EVALUATION"

    '****************************************************************************************
    '*********STRESSES/SERVICABILITY EVALUATION, DISTRIBUTED LOADS, BUILDING SLICES**********
    '****************************************************************************************

    Function Calculate_SZ_BuildingFootings_AtPoint(ByRef MyN As Integer, ByRef BL() As Building, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef v As Double, ByRef ST As Stage, ByRef MyW As Wall, ByRef DS As DesignSection, ByRef tempUserCode As General_SoilCode) As Double
        ' Sums the vertical stress at point (x, y, z) from every active footing of every building
        ' for stage MyN. Any exception inside the loops ends the search, and the total collected
        ' so far is returned.
        Dim NB, NX, NY, NBlast As Integer
        Dim SZ As Double, TotalSZ As Double
        ' A Nothing building array returns before any assignment, so the result is the Double
        ' default of zero.
        If BL Is Nothing = True Then Exit Function

        Dim xmin1 As Double, xmax1 As Double, xmin2 As Double, xmax2 As Double
        Try
            NBlast = BL.GetUpperBound(0)
            For NB = 0 To BL.GetUpperBound(0)
                ' Only buildings without a base slab add anything; buildings with a base slab are
                ' passed over in this sum.
                If BL(NB).UseBaseSlab = False Then

                    For NX = 0 To BL(NB).Foot.GetUpperBound(0)
                        For NY = 0 To BL(NB).Foot.GetUpperBound(1)
                            If BL(NB).Foot(NX, NY).IsActive(MyN) = True Then

                                ' Single-wall case: a footing is dropped when it sits inside the
                                ' wall's band, or on the opposite side of the wall from the point,
                                ' and is also higher than the wall tip (Top - L).
                                If DS.UseRightWall = False Then
                                    ' xmin1 is the wall's X shifted by the footing's y offset
                                    ' along the section angle, and xmax1 is the far face projected
                                    ' by the wall width. With AngleFromY = 0 they are X and X + W,
                                    ' so X = 10 and W = 1 give the band 10 to 11.
                                    xmin1 = MyW.X + (BL(NB).Foot(NX, NY).y - MyW.Y) * Math.Sin(DS.AngleFromY * Math.PI / 180)
                                    xmax1 = MyW.X + MyW.W * Math.Cos(DS.AngleFromY * Math.PI / 180)
                                    If BL(NB).Foot(NX, NY).x >= xmin1 And BL(NB).Foot(NX, NY).x <= xmax1 Then
                                        If BL(NB).Foot(NX, NY).z(MyN) > MyW.Top - MyW.L Then
                                            GoTo NextFooting
                                        End If
                                    End If
                                    ' Here the footing is on the near side and the point lies past
                                    ' the far face, so the wall separates them. For example, with
                                    ' Top = 0 and L = 12, a footing at x = 5, z = -2 and a point
                                    ' at x = 12 is skipped, because -2 > -12.
                                    If BL(NB).Foot(NX, NY).x <= xmin1 And x >= MyW.X + MyW.W Then
                                        If BL(NB).Foot(NX, NY).z(MyN) > MyW.Top - MyW.L Then
                                            GoTo NextFooting
                                        End If
                                    End If
                                    ' Mirror case: the footing is beyond the far face, while the
                                    ' point is at or before the wall's X.
                                    If BL(NB).Foot(NX, NY).x >= xmax1 And x <= MyW.X Then
                                        If BL(NB).Foot(NX, NY).z(MyN) > MyW.Top - MyW.L Then
                                            GoTo NextFooting
                                        End If
                                    End If
                                Else
                                    ' With a right wall, the same kind of band is built for each
                                    ' of the two walls in DS.MyWall, at index 0 and index 1, and
                                    ' the tests below use them in turn.
                                    xmin1 = DS.MyWall(0).X + (BL(NB).Foot(NX, NY).y - DS.MyWall(0).Y) * Math.Sin(DS.AngleFromY * Math.PI / 180)
                                    xmax1 = DS.MyWall(0).X + DS.MyWall(0).W * Math.Cos(DS.AngleFromY * Math.PI / 180)
                                    xmin2 = DS.MyWall(1).X + (BL(NB).Foot(NX, NY).y - DS.MyWall(0).Y) * Math.Sin(DS.AngleFromY * Math.PI / 180)
                                    xmax2 = DS.MyWall(1).X + DS.MyWall(1).W * Math.Cos(DS.AngleFromY * Math.PI / 180)
                                    ' A footing within either wall's own band that is above that
                                    ' wall's tip is dropped.
                                    If BL(NB).Foot(NX, NY).x >= xmin1 And BL(NB).Foot(NX, NY).x <= xmax1 Then
                                        If BL(NB).Foot(NX, NY).z(MyN) > DS.MyWall(0).Top - DS.MyWall(0).L Then
                                            GoTo NextFooting
                                        End If
                                    End If
                                    If BL(NB).Foot(NX, NY).x >= xmin2 And BL(NB).Foot(NX, NY).x <= xmax2 Then
                                        If BL(NB).Foot(NX, NY).z(MyN) > DS.MyWall(1).Top - DS.MyWall(1).L Then
                                            GoTo NextFooting
                                        End If
                                    End If
                                    If BL(NB).Foot(NX, NY).x <= xmin1 And x >= DS.MyWall(0).X + DS.MyWall(0).W Then
                                        If BL(NB).Foot(NX, NY).z(MyN) > DS.MyWall(0).Top - MyW.L Then
                                            GoTo NextFooting
                                        End If
                                    End If
                                    If BL(NB).Foot(NX, NY).x >= xmax2 And x <= DS.MyWall(1).X Then
                                        If BL(NB).Foot(NX, NY).z(MyN) > DS.MyWall(1).Top - DS.MyWall(1).L Then
                                            GoTo NextFooting
                                        End If
                                    End If
                                    ' A footing lying between the two walls is skipped whatever
                                    ' its depth when the point is left of xmin1 or right of xmin2.
                                    If BL(NB).Foot(NX, NY).x > xmax1 And BL(NB).Foot(NX, NY).x < xmin2 Then
                                        If x < xmin1 Then
                                            GoTo NextFooting
                                        ElseIf x > xmin2 Then
                                            GoTo NextFooting
                                        End If
                                    End If
                                End If

                                ' SZ is read after the call and added to the running total.
                                Call Footing_Sz(BL(NB).Foot(NX, NY), MyN, ST, x, y, z, SZ, MyW, v, 0)
                                TotalSZ = TotalSZ + SZ
' Skipped footings jump here, past the accumulation, so they add nothing.
NextFooting:
                            End If
                        Next NY
                    Next NX

                Else
                    'TEMPORARY FIX, MISSING BUILDING BASE CODE
                End If
            Next NB
        Catch ex As Exception

        End Try
        Calculate_SZ_BuildingFootings_AtPoint = TotalSZ
    End Function

    ''' <summary>
    ''' Uses the same footing filter as the vertical sum, but adds horizontal stress from
    ''' Calc_SX3D_Footing_AtPoint, passing IgnoreSide, THETArad, MyLF and tempWarningMindlin
    ''' through. It checks neither for a Nothing array nor for base slabs; a Nothing BL ends in the
    ''' Catch and returns zero.
    ''' </summary>
    Function Calculate_SX_BuildingFootings_AtPoint(ByRef MyN As Integer, ByRef BL() As Building, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef v As Double, ByRef ST As Stage, ByRef MyW As Wall, ByRef DS As DesignSection, ByVal IgnoreSide As Integer, ByRef THETArad As Double, ByVal MyLF As Double, ByRef tempWarningMindlin As Boolean) As Double
        Dim NB As Integer, NX As Integer, NY As Integer
        Dim SX As Double, TotalSX As Double
        Try
            Dim xmin1 As Double, xmax1 As Double, xmin2 As Double, xmax2 As Double
            For NB = 0 To BL.GetUpperBound(0)
                For NX = 0 To BL(NB).Foot.GetUpperBound(0)
                    For NY = 0 To BL(NB).Foot.GetUpperBound(1)
                        If BL(NB).Foot(NX, NY).IsActive(MyN) = True Then
                            ' These tests repeat the vertical-stress ones test for test. A change
                            ' to one set should be matched in the other, so that both sums run
                            ' over the same footings.
                            If DS.UseRightWall = False Then
                                xmin1 = MyW.X + (BL(NB).Foot(NX, NY).y - MyW.Y) * Math.Sin(DS.AngleFromY * Math.PI / 180)
                                xmax1 = MyW.X + MyW.W * Math.Cos(DS.AngleFromY * Math.PI / 180)
                                If BL(NB).Foot(NX, NY).x >= xmin1 And BL(NB).Foot(NX, NY).x <= xmax1 Then
                                    If BL(NB).Foot(NX, NY).z(MyN) > MyW.Top - MyW.L Then
                                        GoTo NextFooting
                                    End If
                                End If
                                If BL(NB).Foot(NX, NY).x <= xmin1 And x >= MyW.X + MyW.W Then
                                    If BL(NB).Foot(NX, NY).z(MyN) > MyW.Top - MyW.L Then
                                        GoTo NextFooting
                                    End If
                                End If
                                If BL(NB).Foot(NX, NY).x >= xmax1 And x <= MyW.X Then
                                    If BL(NB).Foot(NX, NY).z(MyN) > MyW.Top - MyW.L Then
                                        GoTo NextFooting
                                    End If
                                End If
                            Else
                                xmin1 = DS.MyWall(0).X + (BL(NB).Foot(NX, NY).y - DS.MyWall(0).Y) * Math.Sin(DS.AngleFromY * Math.PI / 180)
                                xmax1 = DS.MyWall(0).X + DS.MyWall(0).W * Math.Cos(DS.AngleFromY * Math.PI / 180)
                                xmin2 = DS.MyWall(1).X + (BL(NB).Foot(NX, NY).y - DS.MyWall(0).Y) * Math.Sin(DS.AngleFromY * Math.PI / 180)
                                xmax2 = DS.MyWall(1).X + DS.MyWall(1).W * Math.Cos(DS.AngleFromY * Math.PI / 180)
                                If BL(NB).Foot(NX, NY).x >= xmin1 And BL(NB).Foot(NX, NY).x <= xmax1 Then
                                    If BL(NB).Foot(NX, NY).z(MyN) > DS.MyWall(0).Top - DS.MyWall(0).L Then
                                        GoTo NextFooting
                                    End If
                                End If
                                If BL(NB).Foot(NX, NY).x >= xmin2 And BL(NB).Foot(NX, NY).x <= xmax2 Then
                                    If BL(NB).Foot(NX, NY).z(MyN) > DS.MyWall(1).Top - DS.MyWall(1).L Then
                                        GoTo NextFooting
                                    End If
                                End If
                                If BL(NB).Foot(NX, NY).x <= xmin1 And x >= DS.MyWall(0).X + DS.MyWall(0).W Then
                                    If BL(NB).Foot(NX, NY).z(MyN) > DS.MyWall(0).Top - MyW.L Then
                                        GoTo NextFooting
                                    End If
                                End If
                                If BL(NB).Foot(NX, NY).x >= xmax2 And x <= DS.MyWall(1).X Then
                                    If BL(NB).Foot(NX, NY).z(MyN) > DS.MyWall(1).Top - DS.MyWall(1).L Then
                                        GoTo NextFooting
                                    End If
                                End If
                                If BL(NB).Foot(NX, NY).x > xmax1 And BL(NB).Foot(NX, NY).x < xmin2 Then
                                    If x < xmin1 Then
                                        GoTo NextFooting
                                    ElseIf x > xmin2 Then
                                        GoTo NextFooting
                                    End If
                                End If
                            End If

                            ' The horizontal stress of each kept footing is added to TotalSX.
                            SX = Calc_SX3D_Footing_AtPoint(MyN, BL(NB).Foot(NX, NY), ST, x, y, z, IgnoreSide, THETArad, MyW, v, MyLF, tempWarningMindlin)

                            TotalSX = TotalSX + SX
NextFooting:
                        End If
                    Next NY
                Next NX
            Next NB
        Catch ex As Exception

        End Try

        ' Whatever was summed before any exception is returned.
        Calculate_SX_BuildingFootings_AtPoint = TotalSX

    End Function


    ''' <summary>
    ''' Spreads the loads of one footing grid over the slices of slope surface S for stage MyN,
    ''' scales them by LFP, and adds them into S.Qy.
    ''' </summary>
    Sub Qy_Buildingfootings(ByRef MyN As Integer, ByRef S As SlopeSurface, ByRef DS As DesignSection, ByRef F1(,) As Footing, ByRef y1 As Double, ByRef y2 As Double, ByVal ModifyToLinear As Boolean, ByRef LFP As Double)
        Dim NX, I, NY As Integer
        ' NS is the upper bound of S.xs, so there are NS slices, each lying between xs(I) and xs(I
        ' + 1).
        Dim NS As Integer = S.xs.GetUpperBound(0)
        Dim HLimit, HLimit2 As Integer

        Dim FF As Double
        Try
            ' A Nothing footing array throws here and leaves S.Qy untouched.
            HLimit = F1.GetUpperBound(0)
            HLimit2 = F1.GetUpperBound(1)
        Catch ex As Exception : Exit Sub
        End Try

        ' FV holds one total per slice, at indices 0 to NS - 1.
        Dim FV(NS - 1) As Double
        For NX = 0 To HLimit
            For NY = 0 To HLimit2

                For I = 0 To NS - 1
                    ' A failure for one footing and slice is swallowed, so that slice just gets no
                    ' share from that footing.
                    Try
                        If F1(NX, NY).IsActive(MyN) = True Then
                            FF = LFP * P_FootingWithinSlice(F1(NX, NY), MyN, y1, y2, S.xs(I), S.xs(I + 1), DS, S.ys(I), S.ys(I + 1))
                            FV(I) = FV(I) + FF
                        End If
                    Catch ex As Exception

                    End Try
                Next I
            Next NY
        Next NX

        ' ModifyToLinear turns each slice total into a value per unit of y width. For example, y1
        ' = -2, y2 = 3 and FV = 50 give 10.
        If ModifyToLinear = True Then
            For I = 0 To NS - 1
                FV(I) = FV(I) / Math.Abs(y2 - y1)
            Next I
        End If

        ' Results are added to what S.Qy already holds, so repeated calls accumulate. S.Qy needs
        ' at least NS entries.
        For I = 0 To NS - 1
            S.Qy(I) += FV(I)
        Next I

    End Sub


    ''' <summary>
    ''' Sets the out-of-plane range y1 to y2, chosen by SL.L3D_Type, and can widen an earlier range
    ''' instead of replacing it.
    ''' </summary>
    Sub Find_Ylimits_BuildingFootings(ByRef MyN As Integer, ByRef MyW As Wall, ByRef SP() As Support, ByRef F1(,) As Footing, ByRef y1 As Double, ByRef y2 As Double, ByRef SL As SlopeSearch, ByRef ExaminePreviousLimits As Boolean)
        Dim tempNX, tempNY As Integer
        Dim tempy1, tempy2 As Double
        Dim MaxSp As Double
        Dim tempActive As Boolean = False
        Dim NX, N, NY As Integer
        ' Type 0 uses the wall spacing S, centred on the wall's Y.
        If SL.L3D_Type = 0 Then '2D
            tempy1 = MyW.Y - MyW.S / 2
            tempy2 = MyW.Y + MyW.S / 2

        ElseIf SL.L3D_Type = 1 Then '3D Slope Footing
            ' Type 1 starts from a zero-width range at the wall's Y and grows it to cover each
            ' active footing's y plus and minus half its By, so the wall's Y always stays inside.
            ' For example, Y = 0 and one footing at y = 3 with By = 2 give 0 to 4.
            tempy1 = MyW.Y
            tempy2 = MyW.Y

            Try
                tempNX = F1.GetUpperBound(0)
                tempNY = F1.GetUpperBound(1)
                For NX = 0 To tempNX
                    For NY = 0 To tempNY
                        If F1(NX, NY).IsActive(MyN) = True Then
                            tempy1 = Math.Min(tempy1, F1(NX, NY).y - F1(NX, NY).By / 2)
                            tempy2 = Math.Max(tempy2, F1(NX, NY).y + F1(NX, NY).By / 2)
                            tempActive = True
                        End If
                    Next NY
                Next NX
                ' If no footing is active, or reading the grid fails, the range falls back to the
                ' wall spacing.
                If tempActive = False Then
                    tempy1 = MyW.Y - MyW.S / 2
                    tempy2 = MyW.Y + MyW.S / 2
                End If
            Catch ex2 As Exception
                tempy1 = MyW.Y - MyW.S / 2 : tempy2 = MyW.Y + MyW.S / 2
            End Try

        ElseIf SL.L3D_Type = 2 Then '3D Slope Drift
            ' Type 2 takes the widest spacing among the wall and the supports active in stage MyN,
            ' centred on the wall's Y. For example, wall S = 2 and an active support with S = 5
            ' give Y - 2.5 to Y + 2.5.
            MaxSp = MyW.S
            tempy1 = MyW.Y - MyW.S / 2
            tempy2 = MyW.Y + MyW.S / 2
            Try
                tempNY = SP.GetUpperBound(0)
                For N = 0 To tempNY
                    If SP(N).IsActive(MyN) = True Then
                        MaxSp = Math.Max(MaxSp, SP(N).S)
                        tempActive = True
                    End If
                Next N
                tempy1 = MyW.Y - MaxSp / 2
                tempy2 = MyW.Y + MaxSp / 2
            Catch ex2 As Exception : tempy1 = MyW.Y - MyW.S / 2 : tempy2 = MyW.Y + MyW.S / 2
            End Try

        ElseIf SL.L3D_Type = 3 Then 'Undefined 3D slope landslide...programmer defines the limits of the 3D slope
            ' Type 3 uses the two stored offsets from the wall's Y, ordered by Min and Max, so
            ' they may be given either way round.
            tempy1 = MyW.Y + Math.Min(SL.L3D_Ymin, SL.L3D_Yplus)
            tempy2 = MyW.Y + Math.Max(SL.L3D_Yplus, SL.L3D_Ymin)
        Else 'undefined
            'no three-dimensional limits

        End If
        ' Any other type leaves tempy1 and tempy2 at zero. On a repeated call, the new range is
        ' merged with y1 and y2 so it can only grow; otherwise it replaces them.
        If ExaminePreviousLimits = True Then
            'Function is called the second time (USUALLY BECAUSE A BUILDING WALL MUST BE EVALUATED IN A PLACE WITH MORE SOIL THAN WHERE THE SOLIL WAS ENCONTERED
            y1 = Math.Min(y1, tempy1)
            y2 = Math.Max(y2, tempy2)
        Else
            y1 = tempy1
            y2 = tempy2
        End If
    End Sub
#End Region

    ''''-------------------------- OBSOLETE FUNCTION FOR TO_STRING FUNCTION IN BUILDING (OLD MODULES MODB0, MODB1, MODB2)
#Region "OBSOLETE VB5 MODULE MODB0"


    ''' <summary>
    ''' Appends building B to e as text: name, ShortVersion flag, general data and stage flags. When
    ''' ShortVersion is False it also writes footings, floors, columns, walls and beams, each block
    ''' headed by its upper bounds so the reading side can size arrays first.
    ''' </summary>
    Sub Building_ToString(ByRef B As Building, ByRef e As String, ByRef ShortVersion As Boolean, ByRef DIVS As String, ByRef MyVER As Double)
        Dim I, J, K, NI, NJ, NK, L As Integer
        Dim Bname As String = B.Name
        ' A blank name is written as one space, so the first line is never empty.
        If Bname = "" Then Bname = " "
        e = e & Bname & vbCrLf
        e = e & CStr(ShortVersion) & vbCrLf

        'PART 1:INITIALIZATIONS AND GENERAL DATA
        Call BldgGeneralParamTostring(B, e, DIVS, MyVER)

        'PART III--SAVE IsActive() Flags
        Try
            ' The count written is the upper bound, so -1 means no stages. If IsActive is Nothing,
            ' the call throws before anything is appended and no count line is written.
            NI = B.IsActive.GetUpperBound(0) : e = e & CStr(NI) & vbCrLf
            If NI < 0 Then GoTo Jump1
            For I = 0 To NI
                e = e & CStr(B.IsActive(I)) & vbCrLf
            Next I
Jump1:
        Catch ex As Exception
        End Try

        'PART IV: SAVE ACTUAL FOOTING SECTION IF NOT SHORTVERSION
        If ShortVersion = False Then

            'PART V: SAVE ACTUAL FOOTING SECTION 
            Try
                ' Both bounds are written even when one is negative. The thrown exception then
                ' skips the loop, leaving a block that is only its bounds line.
                NI = B.Foot.GetUpperBound(0) : NJ = B.Foot.GetUpperBound(1)
                If (NI >= 0) And (NJ >= 0) Then
                    e = e & CStr(NI) & DIVS & CStr(NJ) & vbCrLf
                Else
                    e = e & CStr(NI) & DIVS & CStr(NJ) & vbCrLf
                    Throw New System.Exception
                End If
                For I = 0 To NI
                    For J = 0 To NJ
                        Call FootingToString(e, B.Foot(I, J), DIVS, MyVER)
                    Next J
                Next I
            Catch ex As Exception
            End Try


            'PART VII: SAVE REINFORCED CONCRETE FLOORS()
            Try
                ' Floors follow the same header rule, and items are written with K outermost, then
                ' I, then J.
                NI = B.Floors.GetUpperBound(0) : NJ = B.Floors.GetUpperBound(1) : NK = B.Floors.GetUpperBound(2)
                If (NI >= 0) And (NJ >= 0) And (NK >= 0) Then
                    e = e & CStr(NI) & DIVS & CStr(NJ) & DIVS & CStr(NK) & vbCrLf
                Else
                    e = e & CStr(NI) & DIVS & CStr(NJ) & DIVS & CStr(NK) & vbCrLf
                    Throw New System.Exception
                End If
                For K = 0 To NK
                    For I = 0 To NI
                        For J = 0 To NJ
                            Call BuildingFloor_ToString(B.Floors(I, J, K), e, DIVS)
                        Next J
                    Next I
                Next K
            Catch ex As Exception
                ' Negative bounds reach this handler on purpose and stay silent; only a failure
                ' with all bounds non-negative shows a message.
                If (NI < 0) Or (NJ < 0) Or (NK < 0) Then
                    'this is OK
                ElseIf (NI >= 0) And (NJ >= 0) And (NK >= 0) Then
                    MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: Error saving floors for building")
                End If
            End Try

            'PART VIII: SAVE REINFORCED CONCRETE COLUMNS() 
            Try
                ' Columns use the same header, order and error handling as floors.
                NI = B.Columns.GetUpperBound(0) : NJ = B.Columns.GetUpperBound(1) : NK = B.Columns.GetUpperBound(2)
                If (NI >= 0) And (NJ >= 0) And (NK >= 0) Then
                    e = e & CStr(NI) & DIVS & CStr(NJ) & DIVS & CStr(NK) & vbCrLf
                Else
                    e = e & CStr(NI) & DIVS & CStr(NJ) & DIVS & CStr(NK) & vbCrLf
                    Throw New System.Exception
                End If
                For K = 0 To NK
                    For I = 0 To NI
                        For J = 0 To NJ
                            Call BuildingColumn_ToString(B.Columns(I, J, K), e, DIVS, MyVER)
                        Next J
                    Next I
                Next K
            Catch ex As Exception
                If (NI >= 0) And (NJ >= 0) And (NK >= 0) Then
                    MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: Error saving columns for building")
                ElseIf (NI < 0) Or (NJ < 0) Or (NK < 0) Then
                    'this is OK
                End If
            End Try


            'PART III: SAVE REINFORCED CONCRETE WALLS()
            Try
                ' A Nothing wall list is treated as upper bound -1, which is still written, so the
                ' block is never absent.
                Try
                    NI = B.Walls.GetUpperBound(0)
                Catch ex2 As Exception
                    NI = (-1)
                End Try
                e = e & CStr(NI) & vbCrLf
                If NI < 0 Then Throw New System.Exception("")
                For I = 0 To NI
                    Call BuildingWall_ToString(B.Walls(I), e, DIVS, MyVER)
                Next I
            Catch ex As Exception
                If (NI >= 0) And (NJ >= 0) And (NK >= 0) Then
                    MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: Error saving building wall " & CStr(I))
                ElseIf (NI < 0) Or (NJ < 0) Or (NK < 0) Then
                    'this is OK
                End If
            End Try

            'PART IX: SAVE REINFORCED CONCRETE beams() 
            Try
                ' Beams use the same -1 rule as walls. Beam writing has no Try of its own, so an
                ' error in BuildingBeam_ToString lands in the Catch below, which reports the beam
                ' index I.
                Try
                    NI = B.Beams.GetUpperBound(0)
                Catch ex2 As Exception
                    NI = (-1)
                End Try
                e = e & CStr(NI) & vbCrLf
                If NI < 0 Then Throw New System.Exception("")

                For I = 0 To NI
                    Call BuildingBeam_ToString(B.Beams(I), e, DIVS, MyVER)
                Next I
            Catch ex As Exception
                If (NI >= 0) And I <= NI Then
                    MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: Error saving building beam " & CStr(I))
                ElseIf (NI < 0) Or (NJ < 0) Or (NK < 0) Then
                    'this is OK
                End If
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Writes the general building values as one DIVS-separated line ending with IncludeReliefLoad,
    ''' then THETA on its own line. After that come the basement, exterior and interior walls and
    ''' the beam, grade beam and column sections, in an order the reading side has to match exactly.
    ''' </summary>
    Sub BldgGeneralParamTostring(ByRef B As Building, ByRef e As String, ByRef DIVS As String, ByRef MyVER As Double)

        'PART II--SAVE GENERAL BUILDING ATTRIBUTES
        e = e & CStr(B.BeamDENS) & DIVS
        e = e & CStr(B.ColDENS) & DIVS

        e = e & CStr(B.DL) & DIVS
        e = e & CStr(B.DLB) & DIVS
        e = e & CStr(B.FloorT) & DIVS
        e = e & CStr(B.FloorTB) & DIVS
        e = e & CStr(B.FloorTBase) & DIVS

        e = e & CStr(B.FootBx) & DIVS
        e = e & CStr(B.FootBy) & DIVS
        e = e & CStr(B.FootT) & DIVS
        e = e & CStr(B.GradeEL) & DIVS
        e = e & CStr(B.H) & DIVS
        e = e & CStr(B.Hb) & DIVS
        ' Booleans go through CStr, so they appear as True or False.
        e = e & CStr(B.HasBasementWalls) & DIVS
        e = e & CStr(B.HasExteriorWalls) & DIVS
        e = e & CStr(B.HasInteriorWalls) & DIVS
        e = e & CStr(B.LL) & DIVS
        e = e & CStr(B.LLB) & DIVS
        e = e & CStr(B.nBasement) & DIVS
        e = e & CStr(B.nFloors) & DIVS
        e = e & CStr(B.nXcol) & DIVS
        e = e & CStr(B.nYcol) & DIVS
        e = e & CStr(B.ShowName) & DIVS
        e = e & CStr(B.X0) & DIVS
        e = e & CStr(B.Y0) & DIVS
        e = e & CStr(B.Xwidth) & DIVS
        e = e & CStr(B.Ywidth) & DIVS
        e = e & CStr(B.IncludeReliefLoad) & vbCrLf

        e = e & CStr(B.THETA) & vbCrLf

        'PART IV: SAVE REINFORCED CONCRETE BASEMENT WALLS
        Call BuildingWall_ToString(B.BasementWall, e, DIVS, MyVER)

        'PART V: SAVE REINFORCED CONCRETE EXTERIOR WALL
        Call BuildingWall_ToString(B.ExteriorWall, e, DIVS, MyVER)

        'PART VI: SAVE REINFORCED CONCRETE INTERIOR WALL
        Call BuildingWall_ToString(B.InteriorWall, e, DIVS, MyVER)

        Call Section_ToString(B.BeamSec, e, DIVS)
        Call Section_ToString(B.GradeBeam, e, DIVS)
        Call Section_ToString(B.ColSec, e, DIVS)

    End Sub


    ''' <summary>
    ''' Writes one beam in this order: a line of level, footing flag, support column indices and W;
    ''' a line of both end coordinates; the section and material text; a line with the stage and
    ''' support upper bounds; then one record per stage.
    ''' </summary>
    Sub BuildingBeam_ToString(ByRef B As BuildingBeam, ByRef e As String, ByRef DIVS As String, ByRef MyVER As Double)
        'This function and the SUB/Function associated with the object it manages are mainly used to retrieve SECTION ACTUAL TEXT VALUES
        Dim I, J, nactive, nsups As Integer

        e = e & CStr(B.Level_N) & DIVS
        e = e & CStr(B.IsSupportedOnFooting) & DIVS
        e = e & CStr(B.Sup_ColIndex1I) & DIVS
        e = e & CStr(B.Sup_ColIndex1J) & DIVS
        e = e & CStr(B.Sup_ColIndex1K) & DIVS
        e = e & CStr(B.Sup_ColIndex2I) & DIVS
        e = e & CStr(B.Sup_ColIndex2J) & DIVS
        e = e & CStr(B.Sup_ColIndex2K) & DIVS
        e = e & CStr(B.W) & vbCrLf
        e = e & CStr(B.X1) & DIVS
        e = e & CStr(B.Y1) & DIVS
        e = e & CStr(B.Z1) & DIVS
        e = e & CStr(B.X2) & DIVS
        e = e & CStr(B.Y2) & DIVS
        e = e & CStr(B.Z2) & vbCrLf
        Call Section_ToString(B.SEC, e, DIVS)
        Dim tmp As String = Material_ToString(B.MAT, DIVS, MyVER)
        e = e & tmp
        ' Supports are counted along the first dimension of SupFL_I and stages along the second.
        ' IsSupportedOnCol, R1z, R2z and the SupFL arrays must all reach index nactive, or the
        ' write throws to the caller.
        nactive = B.IsActive.GetUpperBound(0) : nsups = B.SupFL_I.GetUpperBound(0)
        e = e & CStr(nactive) & DIVS & CStr(nsups) & vbCrLf
        For I = 0 To nactive
            e = e & CStr(B.IsActive(I)) & DIVS
            e = e & CStr(B.IsSupportedOnCol(I)) & DIVS
            e = e & CStr(B.R1z(I)) & DIVS
            e = e & CStr(B.R2z(I))
            ' With supports, the stage line continues after a DIVS, and each support's fields end
            ' with a line break, so the first support shares the stage's line. For example, nsups
            ' = 1 puts the flags and first support on one line and the second support on the next.
            If nsups >= 0 Then
                e = e & DIVS
                For J = 0 To nsups
                    e = e & CStr(B.SupFL_I(J, I)) & DIVS
                    e = e & CStr(B.SupFL_J(J, I)) & DIVS
                    e = e & CStr(B.SupFL_K(J, I)) & DIVS
                    e = e & CStr(B.SupIndex(J, I)) & DIVS
                    e = e & CStr(B.SupportsItems(J, I)) & DIVS
                    ' SupType is indexed by support only, so the same type is repeated in every
                    ' stage record.
                    e = e & CStr(B.SupType(J)) & vbCrLf
                Next J
            Else
                ' Without supports, the stage record ends right after R2z.
                e = e & vbCrLf
            End If
        Next I

    End Sub
#End Region

End Module
