Imports System.Math
Imports TeltaTor.MATH
Partial Module MOD_Buildings

  ''' <summary>
  ''' Loads are added with += onto Pt, Pb and W of stage myN and are never reset here. Running this
  ''' twice for the same stage adds them twice.
  ''' </summary>
  Sub CALC_BuildingLoads(ByRef B As Building, ByRef myN As Integer, ByRef Calculate_Weights As Boolean, ByRef MyI As MODprojectInfo.ProjectInformation)
    'If Calculate_Weights is true then the building elements (foundation, etc.) are weighted out
    'if false, then this routine only adds the surcharges (loads) to the structure
    Dim ic As Integer, jc As Integer, kc As Integer
    Dim i As Integer, j As Integer, K As Integer
    Dim B1 As Integer, B2 As Integer, B3 As Integer
    Dim C1 As Integer, C2 As Integer, C3 As Integer
    Dim ColW As Double, Ncol As Integer, FloorLoad As Double
    Dim BeamW As Double
    Dim ColIndexI As Integer, ColIndexJ As Integer, ColIndexK As Integer
    Dim Ncols As Integer, NrowsColl As Integer, NcolsColl As Integer, Suppls As Integer
    Dim Ic1 As Integer, jc1 As Integer, KC1 As Integer
    Dim Ic2 As Integer, jc2 As Integer, KC2 As Integer
    Dim Ic3 As Integer, jc3 As Integer, KC3 As Integer
    Dim I1 As Integer, J1 As Integer, K1 As Integer
    Dim I2 As Integer, J2 As Integer, K2 As Integer
    Dim I3 As Integer, J3 As Integer, K3 As Integer
    Dim BeamWeight As Double, WallWeight As Double, FloorWeight As Double
    Dim QtyColForLoad As Integer, ColForLoad As Integer
    Try
      ' If Columns is not dimensioned, the error is ignored and the bounds stay 0.
      NrowsColl = B.Columns.GetUpperBound(0)
      NcolsColl = B.Columns.GetUpperBound(1)
      Ncols = B.Columns.GetUpperBound(2)
    Catch ex As Exception
    End Try
    '1) CALC ELEMENT WEIGHTS AND ADD INITIAL LOADS
    If Calculate_Weights Then
      Try
        'ÍÍ COLUMN WEIGHTS ÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍ
        For i = 0 To NrowsColl
          For j = 0 To NcolsColl
            For K = 0 To Ncols
              With B.Columns(i, j, K)
                .W = CALC_BuildingColumnWeight(myN, B.Columns(i, j, K), True)
              End With
            Next
          Next
        Next
      Catch ex As Exception
      End Try
      Try
        'ÍÍ BEAM WEIGHTS ÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍ
        Ncol = B.Beams.GetUpperBound(0)
        For i = 0 To Ncol
          BeamW = CALC_BuildingBeamWeight(myN, B.Beams(i), True)
          B.Beams(i).W = BeamW
        Next
      Catch ex As Exception
      End Try
      Try
        'ÍÍ WALL WEIGHTS ÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍ
        Ncol = B.Walls.GetUpperBound(0)
        For i = 0 To Ncol
          WallWeight = CALC_BuildingWallWeight(myN, B.Walls(i), True)
          B.Walls(i).W = WallWeight
        Next
      Catch ex As Exception
      End Try
    End If ' Not Calculate_Weights ...
    ' AFTER COLUMNS AND BEAMS HAVE GONE IN, CALC. THE FLOOR LOAD DISTRIBUTION FACTORS
    'ÍÍ FLOOR STUFF  ÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍÍ
    Try
      Ncols = B.Floors.GetUpperBound(2)
      For ic = 0 To Ncols
        ' Panels lie between column lines, so each plan direction has one panel fewer. For
        ' example, a 4 by 3 column grid gives 3 by 2 panels.
        For i = 0 To NrowsColl - 1 'NOTE: Rows and Cols are 1 less than has to be defined...
          For j = 0 To NcolsColl - 1
            FloorWeight = CALC_BuildingFloorWeight(myN, B.Floors(i, j, ic), B.Floors(i, j, ic).WDL(myN),
                                                  B.Floors(i, j, ic).WLL(myN), B.Floors(i, j, ic).IsActive(myN))
            B.Floors(i, j, ic).W(myN) = FloorWeight
          Next
        Next
      Next
    Catch ex As Exception
      MsgBox(ex.ToString, , "DEEP: ERROR CALCULATING FLOOR LOADS STAGE " & myN)
    End Try

    '1b)  INITIAL DISTRIBUTION OF FLOOR LOADS
    Ncols = B.Columns.GetUpperBound(2)
    Try
      For kc = B.nBasement + B.nFloors To 0 Step -1
        For ic = 0 To NrowsColl - 1
          For jc = 0 To NcolsColl - 1
            'DISTRIBUTE THE ACTIVE FLOOR LOADS TO SUPPORTING COLUMNS...
            Suppls = B.Floors(ic, jc, kc).X.GetUpperBound(0)
            ' Above grade the active supporting columns are counted; at level 0 the active
            ' bottom tier columns are counted.
            If kc > 0 Then
              ' FLOORS ABOVE GRADE
              QtyColForLoad = 0
              For i = 0 To Suppls
                I1 = B.Floors(ic, jc, kc).Sup_ColIndexI(i)
                J1 = B.Floors(ic, jc, kc).Sup_ColIndexJ(i)
                K1 = B.Floors(ic, jc, kc).Sup_ColIndexK(i)
                If B.Columns(I1, J1, K1).IsActive(myN) Then QtyColForLoad += 1
              Next
            Else
              ' MUST BE A FOOTING...
              QtyColForLoad = 0
              For i = 0 To Suppls
                I1 = B.Floors(ic, jc, kc).Sup_ColIndexI(i)
                J1 = B.Floors(ic, jc, kc).Sup_ColIndexJ(i)
                K1 = B.Floors(ic, jc, kc).Sup_ColIndexK(i)
                If B.Columns(I1, J1, max(K1, 0)).IsActive(myN) Then QtyColForLoad += 1
              Next
            End If
            'MOD 14.44: PROPORTION THE FLOOR LOAD TO THE COLUMNS ACCORDING TO
            'THE INFLUENCE TRIBUTARY AREA
            For i = 0 To Suppls
              I1 = B.Floors(ic, jc, kc).Sup_ColIndexI(i)
              J1 = B.Floors(ic, jc, kc).Sup_ColIndexJ(i)
              K1 = B.Floors(ic, jc, kc).Sup_ColIndexK(i)
              ' A support tier below 0 is taken as the bottom column tier.
              K1 = max(K1, 0)
              If B.Columns(I1, J1, K1).isACTIVE(myN) Then
                If B.Floors(ic, jc, kc).IsActive(myN) Then
                'LOADS HERE
                  FloorLoad = B.Floors(ic, jc, kc).W(myN) / QtyColForLoad
                  ' Only the roof panel loads Pt as well as Pb. Lower floors add to Pb alone, so
                  ' Pt holds only the load arriving at a column top.
                  If kc = B.nBasement + B.nFloors Then
                    'LOADS ON TOP OF THE TOP FLOOR COLUMNS (ROOF LOADS)
                    B.Columns(I1, J1, K1).Pt(myN) += FloorLoad
                    B.Columns(I1, J1, K1).Pb(myN) += FloorLoad
                  ElseIf kc = 0 Then
                    'COLUMN ON FOOTINGS
                    B.Columns(I1, J1, 0).Pb(myN) += FloorLoad
                  Else
                    'LOADS IN BETWEEN TOP AND BOTTOM OF THE COLUMNS
                    B.Columns(I1, J1, K1).Pb(myN) += FloorLoad
                  End If
                End If
              End If
            Next i
          Next jc
        Next ic
      Next kc
    Catch ex As Exception
      MsgBox(ex.ToString, , "DEEP: ERROR ADDING PRELIM. BUILDING LOADS")
    End Try
    '2) CHECK FOR BEAMS
    Try
      Ncol = B.Beams.GetUpperBound(0)
      ' No beams, or an undimensioned Beams array, skips straight to the walls.
      If Ncol < 0 Then GoTo SkipBeams
    Catch ex As Exception
      GoTo SkipBeams
    End Try
    For i = 0 To Ncol
      'add and distribute the beam load (which is the beam length * the beam weight/nLL)
      ' to the columns...
      Try
        If B.Beams(i).IsActive(myN) Then
          I1 = B.Beams(i).Sup_ColIndex1I : J1 = B.Beams(i).Sup_ColIndex1J : K1 = B.Beams(i).Sup_ColIndex1K
          I2 = B.Beams(i).Sup_ColIndex2I : J2 = B.Beams(i).Sup_ColIndex2J : K2 = B.Beams(i).Sup_ColIndex2K
          BeamWeight = B.Beams(i).W
          QtyColForLoad = 0
          ' Footing-supported beams count active footings and load only the column bottoms, never
          ' Pt.
          If Not B.Beams(i).IsSupportedOnFooting Then
            'Column supported:
            'MOD 14.44
            K1 = max(K1, 0) : K2 = max(K2, 0)
            If B.Columns(I1, J1, K1).isACTIVE(myN) Then QtyColForLoad += 1
            If B.Columns(I2, J2, K2).isACTIVE(myN) Then QtyColForLoad += 1
            If QtyColForLoad > 0 Then
              ' For example, a beam weight of 12 with both ends active puts 6 on each end column.
              BeamWeight = BeamWeight / QtyColForLoad
              B.Columns(I1, J1, K1).Pb(myN) += BeamWeight
              B.Columns(I2, J2, K2).Pb(myN) += BeamWeight
              B.Columns(I1, J1, K1).Pt(myN) += BeamWeight
              B.Columns(I2, J2, K2).Pt(myN) += BeamWeight
            End If
          Else
            K1 = max(K1, 0) : K2 = max(K2, 0)
            If B.Foot(I1, J1).isACTIVE(myN) Then QtyColForLoad += 1
            If B.Foot(I2, J2).isACTIVE(myN) Then QtyColForLoad += 1
            If QtyColForLoad > 0 Then
              BeamWeight = BeamWeight / QtyColForLoad
              B.Columns(I1, J1, K1).Pb(myN) += BeamWeight
              B.Columns(I2, J2, K2).Pb(myN) += BeamWeight
            End If
          End If
        End If
      Catch ex As Exception
        MsgBox(ex.ToString, , "DEEP: ERROR ADDING BEAM LOADS")
      End Try
    Next i
SkipBeams:
    'Check for Walls...
    Try
      Ncol = B.Walls.GetUpperBound(0)
      If Ncol < 0 Then GoTo SkipWalls
    Catch ex As Exception
      GoTo SkipWalls
    End Try
    For K = 0 To Ncol
      'We have to make sure that the wall weight is distributed to the colums
      Try
        If B.Walls(K).IsActive(myN) Then
          'THE WALL IS ACTIVE OR INACTIVE IN THE SAME MODE AS THE FLOOR IT LOADS...
          ic = B.Walls(K).Load_I : jc = B.Walls(K).Load_J : kc = B.Walls(K).Load_K
          K1 = kc - 1
          K2 = kc - 1
          ColForLoad = B.Walls(K).Load_Index
          'MUST BE ABOVE GRADE LEVEL FLOORS:::
          I1 = B.Floors(ic, jc, kc).Sup_ColIndexI(ColForLoad)
          J1 = B.Floors(ic, jc, kc).Sup_ColIndexJ(ColForLoad)
          K1 = B.Floors(ic, jc, kc).Sup_ColIndexK(ColForLoad)
          'NOTE: Supp COL 1 IS ALWAYS THE COLUMN BELOW THE WALL LOAD...
          If ColForLoad < 3 Then
            'THE ABOVE/BELOW COLUMN IS NOT THE FIRST COLUMN...
            I2 = B.Floors(ic, jc, kc).Sup_ColIndexI(ColForLoad + 1)
            J2 = B.Floors(ic, jc, kc).Sup_ColIndexJ(ColForLoad + 1)
            K2 = B.Floors(ic, jc, kc).Sup_ColIndexK(ColForLoad + 1)
          ElseIf ColForLoad = 3 Then
            'THE ABOVE/BELOW COLUMN IS THE FIRST SUPPORTING COLUMN. CHANGE ORDER..
            I2 = B.Floors(ic, jc, kc).Sup_ColIndexI(0)
            J2 = B.Floors(ic, jc, kc).Sup_ColIndexJ(0)
            K2 = B.Floors(ic, jc, kc).Sup_ColIndexK(0)
          End If
          WallWeight = B.Walls(K).W
          QtyColForLoad = 0
          ' A support tier inside the column range means the wall sits on columns. Any other tier,
          ' such as -1, sends it to the footings, where it is added at the bottom of tier 0.
          If (K1 >= 0) And (K1 <= B.Columns.GetUpperBound(2)) Then
            If B.Columns(I1, J1, K1).isACTIVE(myN) Then QtyColForLoad += 1
            If B.Columns(I2, J2, K2).isACTIVE(myN) Then QtyColForLoad += 1
            If QtyColForLoad > 0 Then
              ' 1- COLUMN SUPPORTED
              ' ADD THE  WEIGHT -------------------------------------------
              WallWeight = WallWeight / QtyColForLoad
              B.Columns(I1, J1, K1).Pt(myN) += WallWeight
              B.Columns(I1, J1, K1).Pb(myN) += WallWeight
              B.Columns(I2, J2, K2).Pt(myN) += WallWeight
              B.Columns(I2, J2, K2).Pb(myN) += WallWeight
            End If
          Else
            ' 1- FOOTING SUPPORTED
            If B.Foot(I1, J1).isACTIVE(myN) Then QtyColForLoad += 1
            If B.Foot(I2, J2).isACTIVE(myN) Then QtyColForLoad += 1
            If QtyColForLoad > 0 Then
              ' ADD THE  WEIGHT -------------------------------------------
              WallWeight = WallWeight / QtyColForLoad
              B.Columns(I1, J1, 0).Pb(myN) += WallWeight
              B.Columns(I2, J2, 0).Pb(myN) += WallWeight
            End If
          End If
        End If
      Catch ex As Exception
        MsgBox(ex.ToString, , "DEEP: ERROR ADDING WALL LOADS")
      End Try
    Next K
SkipWalls:
    'ADD SELF WEIGHT OF COLUMNS
    Try
      ' The bounds are read again because Ncols was reused for the floor tiers.
      Ncols = B.Columns.GetUpperBound(2)
      NrowsColl = B.Columns.GetUpperBound(0)
      NcolsColl = B.Columns.GetUpperBound(1)
      For kc = 0 To Ncols
        For ic = 0 To NrowsColl
          For jc = 0 To NcolsColl
            If B.Columns(ic, jc, kc).IsActive(myN) Then
              ColW = B.Columns(ic, jc, kc).W
              ' Self weight acts below the column top, so only Pb takes it.
              B.Columns(ic, jc, kc).Pb(myN) += ColW
            End If
          Next
        Next
      Next
    Catch ex As Exception
      MsgBox(ex.ToString, , "DEEP: ERROR ADDING SELF WEIGHT OF COLUMNS")
    End Try
    'NOW ADD COLUMN LOADS FROM TOP TO BOTTOM...
    Try
      ' Loads are carried down only when nBasement + nFloors is at least 2.
      If B.nBasement + B.nFloors - 1 > 0 Then
        Ncols = B.Columns.GetUpperBound(2)
        ' Columns are walked from the top tier down. Each column's Pb, already holding what came
        ' from above, is pushed to the column below before that column is reached. Tier 0 is never
        ' pushed; its Pb goes to the footing instead.
        For kc = Ncols To 1 Step -1
          For ic = 0 To NrowsColl
            For jc = 0 To NcolsColl
              If B.Columns(ic, jc, kc).isACTIVE(myN) And B.Columns(ic, jc, kc).IsSupportedOnCol(myN) Then
                FloorLoad = B.Columns(ic, jc, kc).Pb(myN)
                I1 = B.Columns(ic, jc, kc).Bot_ColIndexI
                J1 = B.Columns(ic, jc, kc).Bot_ColIndexJ
                K1 = B.Columns(ic, jc, kc).Bot_ColIndexK
                K1 = max(K1, 0)
                B.Columns(I1, J1, K1).Pt(myN) += FloorLoad
                B.Columns(I1, J1, K1).Pb(myN) += FloorLoad
              End If
            Next
          Next
        Next
      End If
    Catch ex As Exception
      MsgBox(ex.ToString, , "DEEP: ERROR SUMMING COL LOADS FROM TOP TO BOTTOM")
    End Try
    'NOW ADD THE FOOTING WEIGHT (ONLY IF NON-RELIEF FOOTING)
    Try

      For ic = 0 To NrowsColl
        For jc = 0 To NcolsColl
          If B.Columns(ic, jc, 0).isACTIVE(myN) Then
            If B.Foot(ic, jc).isACTIVE(myN) Then
              'CACL WEIGHT...
              Select Case MyI.UnitSystem
                Case 1 'English Units
                  ' Concrete unit weight is 0.15 in English units, per the 150 pcf value, and 25
                  ' kN/m3 in metric.
                  FloorLoad = CALC_FootingWeight(B.Foot(ic, jc), 0.15)
                Case 2 'Metric
                  FloorLoad = CALC_FootingWeight(B.Foot(ic, jc), 25.0) 'Weight = 25 KN/m3 for concrete...
              End Select
              ' This is assigned, not added, so a rerun replaces the footing load. It includes the
              ' tier-0 column bottom load plus the footing's own weight.
              B.Foot(ic, jc).P(myN) = B.Columns(ic, jc, 0).Pb(myN) + FloorLoad
            End If
          End If
        Next
      Next
    Catch ex As Exception
      MsgBox(ex.ToString, , "DEEP: ERROR PASSING COLUMN LOADS TO FOOTINGS")
    End Try
    'NOW ADD RELIEF LOADS

    If B.IsActive(myN) Then
      'DO NOTHING FOR NOW
    Else
      ' When the building is off in this stage, every footing is switched off for the stage. The P
      ' values already stored are left in place.
      Try
        NrowsColl = B.Foot.GetUpperBound(0)
        NcolsColl = B.Foot.GetUpperBound(1)
        For ic = 0 To NrowsColl
          For jc = 0 To NcolsColl
            B.Foot(ic, jc).IsActive(myN) = False
          Next jc
        Next ic
      Catch ex As Exception
        'Error here
      End Try
    End If
    ' NOTE: THE RELIEF FOOTING MIGHT HAVE NON UNIFORM LOADS.

  End Sub
  ''' <summary>
  ''' Models the relief as one rectangular footing covering the building footprint at foundation
  ''' level. Its load is minus the average vertical effective stress times the footprint, and it is
  ''' passed to Calculate_Footing_Sx_Wall.
  ''' </summary>
  Public Sub CALC_BuildingReliefLoad(ByRef MyN As Integer, ByRef B As MOD_Buildings.Building, ByRef MyW As ModMain.Wall,
                                      ByRef ST As ModMain.Stage, ByRef MyB As ModBorings.Boring,
                                      ByRef GWT As MODwater.GroundWater, ByRef MyU As Integer, ByRef MySoils() As MODsoils.Soil,
                                      ByRef DS As MOD_DesignSections.DesignSection)
    'CALCULATE THE RELIEF LOAD BY COMPUTING SHEAR FROM EACH SIDE...
    Dim ZBot As Double
    ' With a basement the base is Hb below grade; without one it is FloorTBase below grade.
    If B.nBasement > 0 Then
      ZBot = B.GradeEL - B.Hb
    Else
      ZBot = B.GradeEL - B.FloorTBase
    End If
    'CALCULATE NORMAL STRESS ON A CLOSED BOX WHERE TOP IS AT GRADE AND 
    ' BOTTOM IS AT BOTTOM OF FOOTING...
    Dim z_ColRow As Integer
    Dim XFaceLeft As Double, XFaceRight As Double
    Dim SigH_Right_H As Double, SigH_Left_H As Double, SigH_Right_W As Double, SigH_Left_W As Double
    ' The building spans X0 - Xwidth to X0, so X0 is the right face.
    XFaceRight = B.X0
    XFaceLeft = B.X0 - B.Xwidth
    Dim zWtable_Left As Double, zWTable_Right As Double
    ' A face at or before the wall X uses GWT.Z; a face beyond it uses GWT.Zexc.
    If XFaceRight <= MyW.X Then
      zWTable_Right = GWT.Z(MyN)
    Else
      zWTable_Right = GWT.Zexc(MyN)
    End If
    If XFaceLeft <= MyW.X Then
      zWtable_Left = GWT.Z(MyN)
    Else
      zWtable_Left = GWT.Zexc(MyN)
    End If
    Try
      ' A custom water surface overrides both levels. If it fails, the levels chosen above are
      ' kept.
      If GWT.UseCustomSurface(MyN) Then
        zWTable_Right = GWT.CustomSurface(MyN).Y_Surface(XFaceRight)
        zWtable_Left = GWT.CustomSurface(MyN).Y_Surface(XFaceLeft)
      End If
    Catch
    End Try
    SigH_Right_H = Water_UatXYZ(MyN, GWT, MyW, ST, ST, XFaceRight, ZBot, MyW.Y, MyU, DS.ProjectInfo, DS)
    SigH_Left_H = Water_UatXYZ(MyN, GWT, MyW, ST, ST, XFaceLeft, ZBot, MyW.Y, MyU, DS.ProjectInfo, DS)
    'determine net load due to the ends being open...
    Dim Back_SigNet As Double, Front_SigNet As Double, Face_Area As Double
    Front_SigNet = ModMain.SVE(MyN, XFaceRight, ZBot, zWTable_Right, SigH_Right_H, ST, MyB, MyW, True, MyU, MySoils, DS,
                               False, DS.UseCustomLineMode, MOD_SoilCodes.SoilCodes(0), False)
    Back_SigNet = ModMain.SVE(MyN, XFaceLeft, ZBot, zWtable_Left, SigH_Left_H, ST, MyB, MyW, True, MyU, MySoils, DS,
                              False, DS.UseCustomLineMode, MOD_SoilCodes.SoilCodes(0), False)
    ' Average of the two face stresses times the plan area, so this is a force. For example,
    ' stresses of 100 and 80 on a 10 by 20 footprint give 0.5 * 180 * 200 = 18000.
    Face_Area = 0.5 * (Front_SigNet + Back_SigNet) * B.Ywidth * B.Xwidth 'Area of the average effective stress on face
    Dim myFoot As Footing
    myFoot.IsRectangular = True
    With myFoot
      .Bx = B.Xwidth
      .By = B.Ywidth
      ' Arrays are sized up to MyN so index MyN exists; only that stage is filled.
      ReDim .Z(MyN) : ReDim .IsActive(MyN) : ReDim .P(MyN)
      ReDim .AverageLoad(MyN) : ReDim .TreatAsPointLoad(MyN)
      .Dyw = MyW.W
      ' The integration grid spacing is a tenth of each plan dimension.
      .Dx = .Bx / 10
      .Dy = .By / 10
      .nMin = 2.0
      .x = (XFaceRight + XFaceLeft) / 2
      .Y = B.Ywidth / 2 + B.Y0
      .Z(MyN) = ZBot
      'FIRST FOOTING ELEVATION (FIRST ZTOP SHOULD HAVE BEEN NEGATIVE, SO FOOTING IS BELOW GRADE)
      .P(MyN) = -Face_Area
      .IsActive(MyN) = True
    End With
    Try
      MOD_Footings.Calculate_Footing_Sx_Wall(myFoot, MyN, ST, MyW, True, DS, 1.0)
    Catch ex As Exception
      MsgBox(ex.ToString, , "DEEP: Error Calc Bldg Relief load.")
    End Try
  End Sub
  ''' <summary>
  ''' Builds or refreshes B.BaseArea as the outline of the footing grid. Optionally it sets each
  ''' stage's pressure to the total active footing load divided by the outline area.
  ''' </summary>
  Sub GenerateBuildingMat(ByRef B As Building, ByVal OptionCalcLoadsB As Boolean)
    'Ver 15.2.1 
    'Option 3: 
    '   Loads are Load Application Area (Foot Print Area) @ Grade
    '   Bottom at base of the base slab
    '   
    Dim xx() As Double, yy() As Double, i As Integer, j As Integer
    Dim Ni As Integer, Nj As Integer, k As Integer, q As Integer
    ' Any error ends the routine silently, which can leave BaseArea partly filled.
    On Error GoTo BadB
    '-----------------------------------------------------
    'Option 3 CODE:
    If B.UseBaseSlab = True Then
      'Assign from what ever data is available


      Dim Xcol As Double, Ycol As Double, idx1 As Integer, idy1 As Integer
      Dim idz1 As Integer, idx2 As Integer, idy2 As Integer, idz2 As Integer
      Dim Nstg As Integer, HaveOne As Boolean, ns As Integer
      Dim nx As Integer, ny As Integer, nz As Integer

      '[x] Create the base slab surcharge   
      Nstg = B.IsActive.GetUpperBound(0)
      If B.BaseArea Is Nothing = True Then
        ' Xcol and Ycol are still 0 here; the coordinates are filled in below.
        B.BaseArea = New MOD_Surcharges.UniformAreaSurcharge(0, Nstg, Xcol, Ycol, B.Foot(0, 0).z, 0, 1.0,
                                                                  "Building base " & B.Name) 'Elevation and N SI values: will be defined later in this procedure...
        B.BaseArea.MyColor = Color.DarkGray
      Else
        'Check for initialization...
        ns = B.BaseArea.IsActive.GetUpperBound(0)
        ' A surcharge with fewer stages than the building is replaced, not resized.
        If ns < Nstg Then
          B.BaseArea = New MOD_Surcharges.UniformAreaSurcharge(0, Nstg, Xcol, Ycol, B.Foot(0, 0).z, 0, 1.0,
                                                                    "Building base " & B.Name) 'Elevation and N SI values: will be defined later in this procedure...
        End If
        'Same no matter what...
        B.BaseArea.MyColor = Color.DarkGray
      End If
      'B.BaseArea has been made...
      '[x] Set up the coordinates (based on the footing coordintes )
      idx1 = B.Foot.GetUpperBound(0) : idy1 = B.Foot.GetUpperBound(1) : ns = idx1 + idy1 * 2 + idx1
      ' The ring of an (idx1+1) by (idy1+1) footing grid needs 2*idx1 + 2*idy1 + 1 vertices, the
      ' last one repeating Foot(0,0) to close the polygon. For example, idx1 = 3 and idy1 = 2
      ' gives ns = 10, so there are 11 vertices.
      ReDim B.BaseArea.X(ns) : ReDim B.BaseArea.Y(ns)
      'Simple... all "Z" footings...
      k = -1
      ' The boundary is walked along row j = 0, up column i = idx1, back along row j = idy1, then
      ' down column i = 0 to the start.
      For i = 0 To idx1
        k = k + 1
        'Copy from the first footings...
        B.BaseArea.X(k) = B.Foot(i, 0).x
        B.BaseArea.Y(k) = B.Foot(i, 0).y
      Next i
      For j = 1 To idy1
        k = k + 1
        B.BaseArea.X(k) = B.Foot(idx1, j).x
        B.BaseArea.Y(k) = B.Foot(idx1, j).y
      Next j
      For i = idx1 - 1 To 0 Step -1
        k = k + 1
        B.BaseArea.X(k) = B.Foot(i, idy1).x
        B.BaseArea.Y(k) = B.Foot(i, idy1).y
      Next i
      For j = idy1 - 1 To 0 Step -1
        k = k + 1
        B.BaseArea.X(k) = B.Foot(0, j).x
        B.BaseArea.Y(k) = B.Foot(0, j).y
      Next j
      'compute area
      Dim nv As Double
      nv = Mod_Math.Region_Area(B.BaseArea.X, B.BaseArea.Y, True)

      '[x] (If its turned on ) calculate the average surcharge or pressure on the BaseArea
      'use the footing loads for any stage that is "ON":
      If OptionCalcLoadsB = True Then
        Nstg = B.IsActive.GetUpperBound(0)
        For q = 0 To Nstg
          B.BaseArea.IsActive(q) = B.IsActive(q)
          Xcol = 0.0
          For i = 0 To idx1
            For j = 0 To idy1
              ' Xcol is reused here as the running total of footing loads for stage q.
              If B.Foot(i, j).IsActive(q) Then Xcol += B.Foot(i, j).P(q)
            Next j
          Next i
          ' For example, footing loads totalling 5000 over an area of 250 give qZ = 20.
          B.BaseArea.qZ(q) = Xcol / nv
          B.BaseArea.Z(q) = B.Foot(0, 0).z(q)
        Next q
      End If
    Else
      'Using columns to generate the base slab...
    End If
BadB:
  End Sub
End Module
