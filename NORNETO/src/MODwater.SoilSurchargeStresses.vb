' Builds the vertical stress picture on a groundwater grid of GroundWaterPoint nodes for a wall
' stage, and finds the stage's hydraulic safety factor. Calculate_GWT_SoilStresses_RT_Wal sets
' total stress SVT and effective stress SVE from the soil weight and the pore pressure u already
' on each node. Calculate_GWT_SurchargeStresses then adds loads on top of those values: buildings,
' footings, line loads, surcharges, uniform areas, point loads and vehicles. The three Calc_SZ3D_*
' routines share one column-by-column pattern for the last three. Calculate_GWT_FShyd reads SVT, u
' and qZtemp to get the stage minimum FShyd, and Solve_FiniteDifferenceFlow_RT_Wal builds and
' solves the flow grid that supplies u.
Imports NORNETO.ModMain
Imports NORNETO.Modsoils
Imports System.Math

Partial Module MODwater
    ''' <summary>
    ''' Overwrites SVT and SVE on every node rather than adding to them, so it has to run before any
    ''' surcharge routine that accumulates into those fields. It relies on each node's u being set
    ''' already.
    ''' </summary>
    Public Sub Calculate_GWT_SoilStresses_RT_Wal(ByRef GP(,) As GroundWaterPoint, ByRef GWT As GroundWater, ByVal MyN As Integer, ByRef ST As Stage, ByRef MyB As Boring,
                                                 ByRef MyW As Wall, ByRef MyU As Integer, ByRef MySoils As Soil(), ByRef DS As DesignSection, ByRef R As RT_Wall,
                                                 ByRef tempUserCode As General_SoilCode)
        Dim ii, jj As Integer
        Dim ix As Double 'x of a point defining the spatial grid
        Dim iz As Double 'z of a point defining the spatial grid
        Dim iy As Double 'Surface at x of a point defining the spatial grid
        Dim UBz As Integer
        Dim UBx As Integer
        UBz = GP.GetUpperBound(0)
        UBx = GP.GetUpperBound(1)

        If GWT.UseCustomSurface(MyN) = False Then
            For ii = 0 To UBz
                For jj = 0 To UBx
                    ix = GP(ii, jj).X
                    iz = GP(ii, jj).Y
                    ' Without a custom surface, the level passed to SVE is a water level, not a
                    ' soil level. Nodes at or left of the wall's X use GWT.Z, and nodes to the
                    ' right use the excavation-side GWT.Zexc.
                    If ix <= MyW.X Then iy = GWT.Z(MyN) Else iy = GWT.Zexc(MyN)
                    GP(ii, jj).SVT = SVE(MyN, ix, iz, iy, 0.0R, ST, MyB, MyW, True, MyU, MySoils, DS, R, DS.UseCustomLineMode, tempUserCode, True)
                    ' Effective stress is total stress minus pore pressure at the same node, so a
                    ' wrong or stale u gives a wrong SVE.
                    GP(ii, jj).SVE = GP(ii, jj).SVT - GP(ii, jj).u
                    ' FS is total stress over pore pressure, for example SVT 150 and u 50 give FS
                    ' 3. Nodes with u of zero or less keep whatever FS they already held, which
                    ' also avoids dividing by zero.
                    If GP(ii, jj).u > 0.0R Then
                        GP(ii, jj).FS = GP(ii, jj).SVT / GP(ii, jj).u
                    End If
                Next jj
            Next ii
        Else
            'CUSTOM *****************************************
            For ii = 0 To UBz
                For jj = 0 To UBx
                    ix = GP(ii, jj).X
                    iz = GP(ii, jj).Y
                    ' With a custom surface, one curve gives the level at every x, and the wall
                    ' position plays no part.
                    iy = GWT.CustomSurface(MyN).Y_Surface(ix)
                    GP(ii, jj).SVT = SVE(MyN, ix, iz, iy, 0.0R, ST, MyB, MyW, True, MyU, MySoils, DS, R, DS.UseCustomLineMode, tempUserCode, True)
                    GP(ii, jj).SVE = GP(ii, jj).SVT - GP(ii, jj).u
                    If GP(ii, jj).u > 0.0R Then
                        GP(ii, jj).FS = GP(ii, jj).SVT / GP(ii, jj).u
                    End If

                Next jj
            Next ii
        End If
    End Sub
    Public Sub Calculate_GWT_SurchargeStresses(ByRef GP(,) As GroundWaterPoint, ByRef GWT As GroundWater, ByVal MyN As Integer, ByRef ST As Stage, ByRef MyB As Boring,
                                               ByRef MyW As Wall, ByRef MyU As Integer, ByRef MySoils As Soil(), ByRef DS As DesignSection, ByRef tempUserCode As General_SoilCode)

        Dim ii, jj As Integer
        Dim UBz As Integer
        Dim UBx As Integer
        Dim NBuilding As Integer
        UBz = GP.GetUpperBound(0)
        UBx = GP.GetUpperBound(1)

        Dim Xi As Double

        Dim ix, iz As Double  'x and z of a point defining the spatial grid

        Dim Xw As Double

        ' Passed as dblXi for every node. The uniform-area, point-load and vehicle routines below
        ' use the same 0.35 as zLoad.
        Xi = 0.35R

        Xw = MyW.X

        ' The grid pass is skipped only when all four collections are Nothing. If any one exists,
        ' every node at or below the soil surface is evaluated.
        If Buildings Is Nothing And Footings Is Nothing And DS.LineLoads Is Nothing And DS.Surcharges Is Nothing Then
            'No buildings, footings, line loads or surcharges
        Else
            Dim Zexc As Double
            Dim Zsoil As Double
            For ii = 0 To UBz
                For jj = 0 To UBx

                    ix = GP(ii, jj).X
                    iz = GP(ii, jj).Y


                    Zsoil = Y_Surface(MyN, ix, ST, MyW)
                    ' Zexc is reset to zero for each node and passed as
                    ' aTreatAreaAsLineLoadIfPossible. Whatever it holds after the call is stored
                    ' as the permanent part, and the rest of qZ becomes the temporary part.
                    Zexc = 0.0R

                    ' Nodes above the soil surface at their x get no surcharge, so their qZ and
                    ' its split keep their previous values.
                    If iz <= Zsoil Then
                        'NON-PERMANENT SURCHARGE DUE TO BUILDING HAS BEEN CALCULATED ABOVE: the FLAG aTreatAreaAsLineLoadIfPossible IS SET TO FALSE
                        GP(ii, jj).qZ = Calculate_SZ3D_AtPoint(MyN:=MyN, Buildings:=Buildings, Footings:=Footings, LineLoads:=DS.LineLoads,
                                                           Surcharges:=DS.Surcharges, x:=ix, xWall:=Xw, z:=iz, dblXi:=Xi, ST:=ST, myWall:=MyW, DS:=DS, tempUserCode:=tempUserCode,
                                                           aTreatAreaAsLineLoadIfPossible:=Zexc, IgnoreRigidFootingsForSoilStresses:=False)
                        GP(ii, jj).qZperm = Zexc
                        GP(ii, jj).qZtemp = GP(ii, jj).qZ - Zexc
                        ' Adds to SVT and SVE instead of setting them. This keeps the soil
                        ' stresses from Calculate_GWT_SoilStresses_RT_Wal, but calling this twice
                        ' would double-count the surcharge.
                        GP(ii, jj).SVT += GP(ii, jj).qZ
                        GP(ii, jj).SVE += GP(ii, jj).qZ
                    End If

                Next jj
            Next ii

            'Building Uniform The Respective Surcharge
            If Buildings IsNot Nothing Then
                For ii = 0 To Buildings.GetUpperBound(0)
                    ' Clamps the stage index to the building's last activity flag, so a building
                    ' with flags up to index 2 uses flag 2 for stage 5 and every later stage.
                    NBuilding = Min(MyN, Buildings(ii).IsActive.GetUpperBound(0))
                    If Buildings(ii).IsActive(NBuilding) = True Then
                        If Buildings(ii).UseBaseSlab = True Then
                            Try
                                ' Building base slabs are applied to the stage's own Pwp grid
                                ' rather than the GP argument. An exception in one building is
                                ' swallowed and the loop goes on to the next building.
                                Calc_SZ3D_DueToUniformAreaSurcharge(MyN1:=MyN, MyW:=MyW, GP:=ST.Pwp,
                                                        U:=Buildings(ii).BaseArea, ST:=ST, tempUserCode:=tempUserCode)
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Next ii
            End If
        End If
        'Calculate The UniformAreaSurcharges
        Try
            ' A Nothing collection throws at GetUpperBound and is skipped as a whole. An exception
            ' in one surcharge does not stop the surcharges after it.
            For ii = 0 To UniformAreaSurcharges.GetUpperBound(0)
                Try
                    Calc_SZ3D_DueToUniformAreaSurcharge(MyN1:=MyN, MyW:=MyW, GP:=GP,
                                                    U:=UniformAreaSurcharges(ii), ST:=ST, tempUserCode:=tempUserCode)
                Catch ex As Exception

                End Try
            Next ii
        Catch ex As Exception

        End Try
        Try
            ' Same pattern as the uniform area surcharges: a Nothing collection throws at
            ' GetUpperBound and skips the whole block, and a failure in one point load does not
            ' stop the rest.
            For ii = 0 To PointLoads.GetUpperBound(0)
                Try
                    Calc_SZ3D_DuePointLoadSurcharge(MyN1:=MyN, MyW:=MyW, GP:=GP,
                                                    U:=PointLoads(ii), ST:=ST, tempUserCode:=tempUserCode)
                Catch ex As Exception

                End Try
            Next ii
        Catch ex As Exception

        End Try
        Try
            ' Vehicles follow the same skip-on-failure pattern as point loads.
            For ii = 0 To Vehicles.GetUpperBound(0)
                Try
                    Calc_SZ3D_DueVehicleSurcharge(MyN1:=MyN, MyW:=MyW, GP:=GP,
                                                    U:=Vehicles(ii), ST:=ST, tempUserCode:=tempUserCode)
                Catch ex As Exception

                End Try

            Next ii
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Adds one uniform area surcharge to every grid column whose top node lies on the same side of
    ''' the wall as the load. Each column is processed from its first node at or below the lower of
    ''' the soil surface and the load level, down to the last node.
    ''' </summary>
    Public Sub Calc_SZ3D_DueToUniformAreaSurcharge(ByRef MyN1 As Integer, ByRef MyW As Wall, ByRef GP(,) As GroundWaterPoint,
                                                   ByRef U As UniformAreaSurcharge, ByRef ST As Stage, ByRef tempUserCode As General_SoilCode)


        ' A load with fewer activity flags than the stage number uses its last flag.
        Dim myN As Integer = Min(MyN1, U.IsActive.GetUpperBound(0))

        If U.IsActive(myN) = False Then Exit Sub

        Dim PileOffset As Double

        ' And binds tighter than Or, so the pile offset applies when UsePileOffset is set with
        ' WallType 0, or whenever WallType is 3, whatever UsePileOffset says.
        If MyW.UsePileOffset = True And MyW.WallType = 0 Or MyW.WallType = 3 Then
            PileOffset = MyW.PileOffset
        End If

        Dim NBz, j, ss, NBx, i, LevelB4, num As Integer
        Dim Index As Integer
        Dim DPoints As Integer
        Dim xValues(), yValues(), xTValues(), yTValues(), QGPerm() As Double
        Dim ifromHere As Double
        Dim UBz As Integer = GP.GetUpperBound(0)
        Dim UBx As Integer = GP.GetUpperBound(1)
        Dim Xi, iBOS_M As Double
        Xi = 0.35R
        Dim TopLimit(UBz) As Double
        Dim ix, iz, ymax As Double
        Dim Perm As Double
        Perm = 1.0R
        ' The load factor is F_LP for permanent loads and F_LV for variable ones, taken from the
        ' first entry of tempUserCode.S.
        If U.IsPerm = True Then
            Perm = tempUserCode.S(0).F_LP
        Else
            Perm = tempUserCode.S(0).F_LV
        End If

        ' The outer index walks the grid columns. For each column the inner scan stops at the
        ' first node whose Y is at or below ymax, and every node from there to UBx is treated as
        ' lying below that level.
        For NBz = 0 To UBz
            For NBx = 0 To UBx
                ix = GP(NBz, NBx).X
                iz = GP(NBz, NBx).Y
                ' The start level is whichever is lower, the soil surface or the load's own Z, so
                ' a load placed below ground starts at its level.
                ymax = Min(Y_Surface(myN, ix, ST, MyW), U.Z(myN))

                If iz <= ymax Then 'This is the first node below the surface line (therefore above the surcharge line if any)
                    TopLimit(NBz) = NBx
                    Exit For
                End If
            Next NBx


            'Wall on the left and surcharge on the right: Skip this surcharge
            If NBx > UBx Then Continue For
            ' The load's first x and the column's top node must both be at or left of the wall
            ' face, or both at or right of X + W + PileOffset. For example, with wall X 10, W 1
            ' and no offset, a load at x 12 skips a column at x 8, and columns inside the wall
            ' width are always skipped.
            If U.X(0) <= MyW.X And GP(NBz, NBx).X <= MyW.X Then
                'OK
            ElseIf U.X(0) >= MyW.X + (MyW.W + PileOffset) And GP(NBz, NBx).X >= MyW.X + (MyW.W + PileOffset) Then
                'OK
            Else
                Continue For
            End If

            ' Index is the last position in the per-column arrays. For example, UBx 40 and
            ' TopLimit 12 give Index 28, which is 29 nodes from the top node down to the grid
            ' bottom.
            Index = Round(UBx - TopLimit(NBz))
            If Index < 0 Then Continue For 'VERY STRANGE
            ' ReDim gives fresh zeroed arrays for each column, so yValues from one column never
            ' leaks into the next.
            ReDim xTValues(Index)
            ReDim yTValues(Index)
            ReDim xValues(Index)
            ReDim yValues(Index)
            ReDim QGPerm(Index)
            For ss = 0 To Index
                LevelB4 = Round(ss + TopLimit(NBz))
                xTValues(ss) = GP(NBz, LevelB4).X
                yTValues(ss) = GP(NBz, LevelB4).Y
                ' xValues holds MyW.Y for every node and is passed as zT, so all nodes in the
                ' column share the wall's Y.
                xValues(ss) = MyW.Y
                QGPerm(ss) = Xi
            Next ss


            ' yValues is passed as f and is read back below as the stress at each node. XA and ZA
            ' are fixed here, and the load factor chosen above is applied through LoadFactor.
            CALC_UniformAreaSurchargeQz(N:=myN, f:=yValues, xT:=xTValues, zT:=xValues, yT:=yTValues, zLoad:=QGPerm, U:=U, XA:=0.25R, ZA:=5.0R, LoadFactor:=Perm)
            For ss = 0 To Index
                LevelB4 = Round(ss + TopLimit(NBz))
                ' Each node's result goes into qZ, SVT and SVE together, and also into the
                ' permanent or temporary share, so qZ stays equal to qZperm plus qZtemp added for
                ' this load.
                GP(NBz, LevelB4).qZ += yValues(ss)
                GP(NBz, LevelB4).SVT += yValues(ss)
                GP(NBz, LevelB4).SVE += yValues(ss)
                If U.IsPerm = True Then
                    GP(NBz, LevelB4).qZperm += yValues(ss)
                Else
                    GP(NBz, LevelB4).qZtemp += yValues(ss)
                End If
            Next ss
        Next NBz

    End Sub
    ''' <summary>
    ''' Same column pattern as the uniform area routine, with a point load and CALC_PointLoadQz.
    ''' Here the load's X is a single value rather than indexed.
    ''' </summary>
    Public Sub Calc_SZ3D_DuePointLoadSurcharge(ByRef MyN1 As Integer, ByRef MyW As Wall, ByRef GP(,) As GroundWaterPoint,
                                                   ByRef U As PointLoad, ByRef ST As Stage, ByRef tempUserCode As General_SoilCode)


        Dim myN As Integer = Min(MyN1, U.IsActive.GetUpperBound(0))

        If U.IsActive(myN) = False Then Exit Sub

        Dim PileOffset As Double

        If MyW.UsePileOffset = True And MyW.WallType = 0 Or MyW.WallType = 3 Then
            PileOffset = MyW.PileOffset
        End If

        Dim NBz, j, ss, NBx, i, LevelB4, num As Integer
        Dim Index As Integer
        Dim DPoints As Integer
        Dim xValues(), yValues(), xTValues(), yTValues(), QGPerm() As Double
        Dim ifromHere As Double
        Dim UBz As Integer = GP.GetUpperBound(0)
        Dim UBx As Integer = GP.GetUpperBound(1)
        Dim Xi, iBOS_M As Double
        Xi = 0.35R
        Dim TopLimit(UBz) As Double
        Dim ix, iz, ymax As Double
        Dim Perm As Double
        Perm = 1.0R
        If U.IsPerm = True Then
            Perm = tempUserCode.S(0).F_LP
        Else
            Perm = tempUserCode.S(0).F_LV
        End If

        For NBz = 0 To UBz
            For NBx = 0 To UBx
                ix = GP(NBz, NBx).X
                iz = GP(NBz, NBx).Y
                ' The start level is the lower of the soil surface and the point load's Z for this
                ' stage.
                ymax = Min(Y_Surface(myN, ix, ST, MyW), U.Z(myN))

                If iz <= ymax Then 'This is the first node below the surface line (therefore above the surcharge line if any)
                    TopLimit(NBz) = NBx
                    Exit For
                End If
            Next NBx


            'Wall on the left and surcharge on the right: Skip this surcharge
            If NBx > UBx Then Continue For
            ' Uses the same side test as the uniform area routine, with the point load's single X.
            If U.X <= MyW.X And GP(NBz, NBx).X <= MyW.X Then
                'OK
            ElseIf U.X >= MyW.X + (MyW.W + PileOffset) And GP(NBz, NBx).X >= MyW.X + (MyW.W + PileOffset) Then
                'OK
            Else
                Continue For
            End If

            Index = Round(UBx - TopLimit(NBz))
            If Index < 0 Then Continue For 'VERY STRANGE
            ReDim xTValues(Index)
            ReDim yTValues(Index)
            ReDim xValues(Index)
            ReDim yValues(Index)
            ReDim QGPerm(Index)
            For ss = 0 To Index
                LevelB4 = Round(ss + TopLimit(NBz))
                xTValues(ss) = GP(NBz, LevelB4).X
                yTValues(ss) = GP(NBz, LevelB4).Y
                xValues(ss) = MyW.Y
                QGPerm(ss) = Xi
            Next ss


            ' There is no XA or ZA for a point load. The column arrays have the same meaning as in
            ' the uniform area routine.
            CALC_PointLoadQz(N:=myN, f:=yValues, xT:=xTValues, zT:=xValues, yT:=yTValues, zLoad:=QGPerm, U:=U, LoadFactor:=Perm)
            For ss = 0 To Index
                LevelB4 = Round(ss + TopLimit(NBz))
                GP(NBz, LevelB4).qZ += yValues(ss)
                GP(NBz, LevelB4).SVT += yValues(ss)
                GP(NBz, LevelB4).SVE += yValues(ss)
                If U.IsPerm = True Then
                    GP(NBz, LevelB4).qZperm += yValues(ss)
                Else
                    GP(NBz, LevelB4).qZtemp += yValues(ss)
                End If
            Next ss
        Next NBz

    End Sub
    ''' <summary>
    ''' Vehicles are always treated as variable loads. Each axle is split into two half-load points,
    ''' and every result goes to the temporary share.
    ''' </summary>
    Public Sub Calc_SZ3D_DueVehicleSurcharge(ByRef MyN1 As Integer, ByRef MyW As Wall, ByRef GP(,) As GroundWaterPoint,
                                                   ByRef U As Vehicle, ByRef ST As Stage, ByRef tempUserCode As General_SoilCode)


        Dim myN As Integer = Min(MyN1, U.IsActive.GetUpperBound(0))

        If U.IsActive(myN) = False Then Exit Sub

        Dim PileOffset As Double

        If MyW.UsePileOffset = True And MyW.WallType = 0 Or MyW.WallType = 3 Then
            PileOffset = MyW.PileOffset
        End If

        Dim NBz, j, ss, NBx, i, LevelB4, num As Integer
        Dim Index As Integer
        Dim DPoints As Integer
        Dim xValues(), yValues(), xTValues(), yTValues(), QGPerm() As Double
        Dim ifromHere As Double
        Dim UBz As Integer = GP.GetUpperBound(0)
        Dim UBx As Integer = GP.GetUpperBound(1)
        Dim Xi, iBOS_M As Double
        Xi = 0.35R
        Dim TopLimit(UBz) As Double
        Dim ix, iz, ymax As Double
        Dim Perm As Double
        Perm = 1.0R
        ' One scratch PointLoad is reused for every wheel of every axle in every column. Its
        ' fields are overwritten before each call.
        Dim PointLoadT As New PointLoad(myN, "Temp")

        ' Uses the variable-load factor F_LV for every vehicle.
        Perm = tempUserCode.S(0).F_LV

        For NBz = 0 To UBz
            For NBx = 0 To UBx
                ix = GP(NBz, NBx).X
                iz = GP(NBz, NBx).Y
                ymax = Min(Y_Surface(myN, ix, ST, MyW), U.Z(myN))

                If iz <= ymax Then 'This is the first node below the surface line (therefore above the surcharge line if any)
                    TopLimit(NBz) = NBx
                    Exit For
                End If
            Next NBx


            'Wall on the left and surcharge on the right: Skip this surcharge
            If NBx > UBx Then Continue For
            ' The side test uses the vehicle's X for this stage.
            If U.X(myN) <= MyW.X And GP(NBz, NBx).X <= MyW.X Then
                'OK
            ElseIf U.X(myN) >= MyW.X + (MyW.W + PileOffset) And GP(NBz, NBx).X >= MyW.X + (MyW.W + PileOffset) Then
                'OK
            Else
                Continue For
            End If

            Index = Round(UBx - TopLimit(NBz))
            If Index < 0 Then Continue For 'VERY STRANGE
            ReDim xTValues(Index)
            ReDim yTValues(Index)
            ReDim xValues(Index)
            ReDim yValues(Index)
            ReDim QGPerm(Index)
            For ss = 0 To Index
                LevelB4 = Round(ss + TopLimit(NBz))
                xTValues(ss) = GP(NBz, LevelB4).X
                yTValues(ss) = GP(NBz, LevelB4).Y
                xValues(ss) = MyW.Y
                QGPerm(ss) = Xi
            Next ss

            ' Runs once per AxleOffset entry. Wheel index 0 and wheel 1 each carry half of
            ' AxleLoad, so an axle load of 100 gives two points of 50.
            For num = 0 To U.AxleOffset.GetUpperBound(0)
                PointLoadT.X = U.xA(num, 0, myN)
                PointLoadT.Y = U.yA(num, 0, myN)
                PointLoadT.Z(myN) = U.zA(num, 0, myN)
                PointLoadT.Pz(myN) = U.AxleLoad(num) * 0.5
                ' Set once per axle before the first wheel. The second wheel call keeps the same
                ' flag.
                PointLoadT.IsActive(myN) = True
                ' Both wheel calls, for every axle, receive the same yValues array. That array is
                ' written to the grid only after the axle loop ends.
                CALC_PointLoadQz(N:=myN, f:=yValues, xT:=xTValues, zT:=xValues, yT:=yTValues, zLoad:=QGPerm, U:=PointLoadT, LoadFactor:=Perm)
                PointLoadT.X = U.xA(num, 1, myN)
                PointLoadT.Y = U.yA(num, 1, myN)
                PointLoadT.Z(myN) = U.zA(num, 1, myN)
                PointLoadT.Pz(myN) = U.AxleLoad(num) * 0.5
                CALC_PointLoadQz(N:=myN, f:=yValues, xT:=xTValues, zT:=xValues, yT:=yTValues, zLoad:=QGPerm, U:=PointLoadT, LoadFactor:=Perm)
            Next


            For ss = 0 To Index
                LevelB4 = Round(ss + TopLimit(NBz))
                GP(NBz, LevelB4).qZ += yValues(ss)
                GP(NBz, LevelB4).SVT += yValues(ss)
                GP(NBz, LevelB4).SVE += yValues(ss)
                ' Vehicle stress goes only to qZtemp, never to qZperm.
                GP(NBz, LevelB4).qZtemp += yValues(ss)
            Next ss
        Next NBz

    End Sub

    ''' <summary>
    ''' Computes a hydraulic factor FShyd on every node, then stores the smallest one among
    ''' saturated nodes below the water table as the stage value.
    ''' </summary>
    Public Sub Calculate_GWT_FShyd(ByRef GP(,) As GroundWaterPoint, ByVal MyN As Integer, ByRef DS As DesignSection,
                                   ByRef MyU As Integer, ByRef tempUserCode As General_SoilCode)
        Dim ii, jj As Integer
        Dim UBz, NBz As Integer
        Dim UBx, NBy As Integer
        Dim ix, iz As Double
        Dim iy, iBOS_M As Double 'Surface at x Of a point defining the spatial grid
        UBz = GP.GetUpperBound(0)
        UBx = GP.GetUpperBound(1)

        Dim F_HYDgSTAB, F_HYDgDST As Double
        F_HYDgSTAB = 1.0R
        F_HYDgDST = 1.0R
        ' These stabilising and destabilising partial factors scale the numerator and the
        ' denominator of the ratio below.
        F_HYDgSTAB = tempUserCode.S(0).F_HYDgSTAB
        F_HYDgDST = tempUserCode.S(0).F_HYDgDST

        Dim Surfx, WGWT, gR, gw, LoadAtBase As Double
        gw = DS.Water(0).g
        ' gw is the water unit weight of the first water entry, scaled by the project's ConvG.
        gw *= DS.ProjectInfo.ConvG

        For ii = 0 To UBz
            For jj = 0 To UBx
                ix = GP(ii, jj).X
                iz = GP(ii, jj).Y
                Try
                    ' If the surface lookup throws, Surfx keeps its value from the previous node,
                    ' or zero at the first node.
                    Surfx = Y_SurfaceGeneral(MyN, ix, DS)
                Catch ex As Exception

                End Try

                If DS.Water(0).UseCustomSurface(MyN) = False Then
                    ' Nodes at or left of the left wall's X use its retained-side Z, and all other
                    ' nodes start from its Zexc.
                    If ix <= DS.MyWall(0).X Then 'LEFT SIDE OF THE protected LEFT WALL
                        WGWT = DS.Water(0).Z(MyN)
                    Else 'RIGHT SIDE OF THE protected LEFT WALL
                        WGWT = DS.Water(0).Zexc(MyN) 'This is A Left Wall Zexc
                    End If
                    If DS.UseRightWall = True Then
                        ' With a right wall, nodes at or beyond its X + W switch to the second
                        ' water entry's Zexc. This overrides the left-wall choice.
                        If ix >= DS.MyWall(1).X + DS.MyWall(1).W Then 'RIGHT of protected wall
                            WGWT = DS.Water(1).Zexc(MyN)
                        End If
                    End If
                Else
                    WGWT = DS.Water(0).CustomSurface(MyN).Y_Surface(ix)
                End If
                Try
                    ' Free water standing above the ground surface adds a load. For example, water
                    ' at 5, surface at 3 and gw 9.81 give 19.62, while water at or below the
                    ' surface gives zero.
                    If WGWT > Surfx Then
                        LoadAtBase = (WGWT - Surfx) * gw
                    Else
                        LoadAtBase = 0.0R
                    End If
                Catch ex As Exception
                    LoadAtBase = 0.0R
                End Try

                If GP(ii, jj).u > 0.0R Then
                    GP(ii, jj).FShyd = 1.0R
                    Try
                        If GP(ii, jj).DefinedHead = False Then
                            If GP(ii, jj).u - LoadAtBase <> 0.0R Then
                                ' The temporary surcharge is removed from the stabilising side,
                                ' and the ponded-water load is removed from both sides. For
                                ' example, SVT 200, LoadAtBase 20, qZtemp 30, u 100, F_HYDgSTAB
                                ' 0.9 and F_HYDgDST 1.0 give 0.9·150 / 80 = 1.6875.
                                GP(ii, jj).FShyd = (F_HYDgSTAB * (GP(ii, jj).SVT - LoadAtBase - GP(ii, jj).qZtemp)) / (F_HYDgDST * (GP(ii, jj).u - LoadAtBase))
                            Else
                                ' A zero denominator gets 2.0 instead of a division.
                                GP(ii, jj).FShyd = 2.0R
                            End If
                        Else 'SCREEN POINT
                            ' Nodes with a defined head also get 2.0, whatever their stresses are.
                            GP(ii, jj).FShyd = 2.0R
                        End If
                    Catch ex As Exception

                    End Try

                Else
                    ' The value -100 marks dry nodes. The u > 0 test below keeps them out of the
                    ' minimum.
                    GP(ii, jj).FShyd = -100.0R
                End If
            Next jj
        Next ii

        ' 10000 is a sentinel. If no node passes the filters, the stage's FShyd and its calculated
        ' flag are left as they were.
        Dim MinFic As Double = 10000
        For NBz = 0 To UBz
            For NBy = 0 To UBx
                If GP(NBz, NBy).IsAboveGWT = False And GP(NBz, NBy).IsActive = True Then 'GP(NBz, NBy).IsActive Is always true for GWT model
                    If GP(NBz, NBy).u > 0.0R Then
                        MinFic = Min(GP(NBz, NBy).FShyd, MinFic)
                    End If
                End If
            Next NBy
        Next NBz
        If MinFic <> 10000 Then 'Preliminary Cautionary measure: Make sure that not further evaluations were done for this stage
            DS.Stages(MyN).FShyd = MinFic
            DS.Stages(MyN).FShydIsCalculated = True
        End If

    End Sub
    ''' <summary>
    ''' Builds and solves the finite-difference flow net on the stage's Pwp grid for an RT_Wall,
    ''' then places pore pressures on the grid and on the wall. The steps must run in the order
    ''' shown.
    ''' </summary>
    Public Sub Solve_FiniteDifferenceFlow_RT_Wal(ByVal MyN As Integer, ByVal Niter As Integer, ByRef R As RT_Wall, ByRef MyW As Wall,
                                                 ByRef MyST As Stage, ByRef GWT As GroundWater,
                                                 ByRef GRF As GraphSetting, ByRef MyU As Integer, ByRef MySoils As Soil(),
                                                 ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByVal MyB As Boring, ByRef UseCustomLineMode As Boolean)
        ' Any Niter passed in is replaced by 100. It is ByVal, so the caller's value is not
        ' changed.
        Niter = 100
        Dim RowsDownxsec, ColumnsXsec, jj, kk, UBx, Levelat, I1Center, J1Center, FristRow As Integer
        Dim X0, Perm, NewD As Double
        Dim DefinedTop() As Integer
        Try

            X0 = MyW.X
            ' When the two R.y entries match, the x used for back-face drainage moves right to
            ' R.X(2) if that is beyond the wall's X.
            If R.y(1) = R.y(2) Then 'BMS
                X0 = Max(X0, R.X(2))
            End If
            ' Grid setup fills DefinedTop, RowsDownxsec, I1Center and J1Center through ByRef. The
            ' next three steps depend on those values.
            Set_GroundWaterGrid_RT_Wal(MyN, R, MyW, MyST, MyST.Pwp, GWT, GRF, DefinedTop, RowsDownxsec, I1Center, J1Center, MySoils, tempUserCode, MyB, DS, UseCustomLineMode)

            Set_DefaultFlowBoundaries_RT_Wall(MyN, R, MyW, MyST, MyST.Pwp, GWT, RowsDownxsec, I1Center, J1Center)

            Set_FullFlowNodes_RT_Wal(MyN, MyW, MyST.Pwp, GWT, DefinedTop, RowsDownxsec, I1Center, J1Center, R)

            Second_Round_Refine_GW_RT_Wal(MyN, R, MyST.Pwp, DefinedTop, GWT)

            ' The top node of column I1Center and the top node of the last column get fixed heads
            ' before the iterations.
            MyST.Pwp(I1Center, DefinedTop(I1Center)).DefinedHead = True
            UBx = MyST.Pwp.GetUpperBound(0)
            MyST.Pwp(UBx, DefinedTop(UBx)).DefinedHead = True 'FOR ROCK TOE

            If R.DrainBackFace = True Then
                RT_Wall_DrainBackFace(MyN, MyST.Pwp, GWT, X0, R)
            End If

            ' Pore pressure is placed only after the iterations finish. U_Wall_FlowNet_RT then
            ' reads the solved grid.
            Perform_FiniteDifferenceFlowIterations(MyST.Pwp, Niter, DefinedTop)
            ' The flag is set before the remaining steps. If PlaceU or the wall step throws, the
            ' handler turns it back off.
            MyST.FlowNetIsCalculated = True
            PlaceU_FiniteDifferenceFlow(MyST.Pwp, GWT, MyU, DS.ProjectInfo)


            U_Wall_FlowNet_RT(MyN, R, MyW, MyST, GWT, MyU, DS.ProjectInfo)

        Catch ex As Exception
            ' Any failure in any step is shown in a message box and leaves FlowNetIsCalculated
            ' false. The routine never rethrows to its caller.
            MsgBox(ex.ToString, , )
            MyST.FlowNetIsCalculated = False
            Exit Sub
        End Try
        MyST.FlowNetIsCalculated = True
    End Sub


End Module
