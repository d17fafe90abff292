' Adds new supports (rakers, struts, floor slabs, fixities, springs), surcharges, line loads and
' buildings to a design section held in the module-level DesignSections array, picked by
' nSectionCur. Each support, surcharge and line-load routine grows the caller's ByRef array by one
' element, or creates it. It sizes the new element's per-stage arrays to the upper bound of the
' section's Stages and fills in defaults. It then activates the element from the current stage and
' calls UpdateBitmapsNow last, so that call sees the finished element. Text-box read/write
' helpers, a directory-emptying routine and a license warning box follow.
Imports System.Math

Partial Module ModMain



#Region "ADD OBJECTS"
    ''' <summary>
    ''' Places a sloped support between two picked points. The angle comes from the slope of
    ''' (X1,Y1)-(X2,Y2), and the length is the point distance. The X position is then moved either
    ''' to the wall or to the first surface point of the stage profile, depending on which way the
    ''' raker leans.
    ''' </summary>
    Public Sub AddNewRaker(ByRef MySPR() As Support, ByVal FirstSupport As Boolean, ByVal MyX1 As Double, ByVal MyY1 As Double, ByVal MyX2 As Double, ByVal MyY2 As Double, ByVal Lfix As Double, ByVal MyT As Strut, ByVal nSectionCur As Integer, ByVal MyWallIndex As Integer, ByRef StageCur As Integer)
        Dim Nspr, j, Index As Integer
        Dim MyAngle, MyLx, MyEA, MySi As Double
        ' Nspr is the highest stage index, not the stage count, so every per-stage loop below runs
        ' from 0 to Nspr inclusive.
        Nspr = DesignSections(nSectionCur).Stages.GetUpperBound(0)
        ' When the array does not exist yet, Index keeps its default 0, so the new support goes
        ' into the first slot that RedimMySupports allocates.
        If (MySPR Is Nothing) Then
            Call RedimMySupports(MySPR, DesignSections(nSectionCur))
        Else
            Index = MySPR.GetUpperBound(0)
            Index = Index + 1
            ReDim Preserve MySPR(Index)
        End If
        ' This has to run before the loop below, because it sizes the per-stage arrays wL and
        ' ThermalE that the loop writes into.
        Call Redim_Support_Nstages(MySPR(Index), Nspr, MyWallIndex)
        MySPR(Index).WallIndexEnd = -1
        For j = 0 To Nspr
            MySPR(Index).wL(j) = 0.6
            MySPR(Index).ThermalE(j) = 0
        Next j

        MySPR(Index).Z = MyY1
        MySPR(Index).X = MyX1
        MySPR(Index).Type = 2
        MySPR(Index).Index = 0
        ' Gives the angle in degrees. Example: (0,-2) to (4,-5) gives Atan(3/-4) = -36.87, and
        ' since X2 > X1 it becomes 143.13. A vertical pick with X1 = X2 divides by zero, which
        ' gives ±Infinity and so ±90 degrees; those are then pulled to ±70 below.
        MyAngle = System.Math.Atan((MyY1 - MyY2) / (MyX1 - MyX2)) * 180 / System.Math.PI
        If (MyX2 > MyX1) Then
            MyAngle = MyAngle + 180
        End If

        MySPR(Index).Angle = Round(MyAngle, 2)
        MySPR(Index).Rfix = 50
        ' Clamps the angle to the range -70..260.
        Select Case MySPR(Index).Angle
            Case Is < -70
                MySPR(Index).Angle = -70
            Case Is > 260
                MySPR(Index).Angle = 260
        End Select
        ' Angles in the band (70,120] are moved out of it: up to 90 they become 70, above 90 they
        ' become 120. For example, 85.3 becomes 70 and 100 becomes 120.
        If MySPR(Index).Angle > 70 And MySPR(Index).Angle <= 90 Then MySPR(Index).Angle = 70
        If MySPR(Index).Angle > 90 And MySPR(Index).Angle <= 120 Then MySPR(Index).Angle = 120

        ' The default spacing S depends on the section's unit system: 15 when UnitSystem is 1,
        ' otherwise 4.
        If DesignSections(nSectionCur).MyInfo.UnitSystem = 1 Then
            MySPR(Index).S = 15
        Else
            MySPR(Index).S = 4
        End If

        ' The free length is the straight distance between the two points. Example: (0,-2) to
        ' (4,-5) gives 5.
        MyLx = System.Math.Pow(System.Math.Pow(MyX1 - MyX2, 2) + System.Math.Pow(MyY1 - MyY2, 2), 0.5)

        MySPR(Index).Lfree = Round(MyLx, 2)
        MySPR(Index).Lfix = 0
        MySPR(Index).Kx = 0
        MySPR(Index).IsPermanent = False
        MySPR(Index).WaleBeamIndex = -1
        MySPR(Index).WaleBeamIndexEnd = -1
        ' The support is switched on from StageCur onward across the Nspr stages. The end-fixity
        ' call below covers every stage from 0.
        Call ActivateSupportForStages(MySPR(Index), True, False, StageCur, Nspr, Nspr)
        ' A positive cosine means the final angle is inside -70..70, so X snaps to the chosen
        ' wall. Otherwise (120..260), X snaps to the first surface point of the left profile (wall
        ' 0) or the right profile (wall 1). For any other wall index, X stays at MyX1.
        If Cos(MySPR(Index).Angle * System.Math.PI / 180) > 0 Then
            MySPR(Index).X = DesignSections(nSectionCur).MyWall(MyWallIndex).X
        Else
            If MyWallIndex = 0 Then
                MySPR(Index).X = DesignSections(nSectionCur).Stages(StageCur).SurfaceR(0).X
            ElseIf MyWallIndex = 1 Then
                MySPR(Index).X = DesignSections(nSectionCur).StagesR(StageCur).SurfaceR(0).X
            End If

        End If
        Call SetSupportEndFix(MySPR(Index), True, True, 0, Nspr, Nspr)
        Call UpdateBitmapsNow(DesignSections, False, nSectionCur)
        MySPR(Index).WallIndexEnd = -1
    End Sub
    ''' <summary>
    ''' Adds a horizontal strut. Its angle only records direction: 180 when the second point lies to
    ''' the right, otherwise 0. Its free length is the horizontal distance |X1-X2|.
    ''' </summary>
    Public Sub AddNewStrut(ByRef MySPR() As Support, ByVal FirstSupport As Boolean, ByVal MyX1 As Double, ByVal MyY1 As Double, ByVal MyX2 As Double, ByVal MyY2 As Double, ByVal Lfix As Double, ByVal MyST As Strut, ByVal nSectionCur As Integer, ByRef WallIndex As Integer, ByRef WallIndexEnd As Integer, ByRef StageCur As Integer)
        Dim Nspr, j, Index, NI As Integer
        Dim MyAngle, MyLx, MyEA, MySi As Double
        Nspr = DesignSections(nSectionCur).Stages.GetUpperBound(0)
        If (MySPR Is Nothing) Then
            Call RedimMySupports(MySPR, DesignSections(nSectionCur))
        Else
            Index = MySPR.GetUpperBound(0)
            Index = Index + 1
            ReDim Preserve MySPR(Index)
        End If
        ' Sizes the per-stage arrays before they are filled. WallIndex passes through to the
        ' sizing routine.
        Call Redim_Support_Nstages(MySPR(Index), Nspr, WallIndex)
        For j = 0 To Nspr
            MySPR(Index).wL(j) = 0.6
            MySPR(Index).ThermalE(j) = 0
        Next j

        MySPR(Index).Z = MyY1
        MySPR(Index).X = MyX1
        MySPR(Index).Type = 1
        MySPR(Index).Index = 0
        If MyX1 < MyX2 Then
            MyAngle = 180
        Else
            MyAngle = 0
        End If
        MySPR(Index).Angle = MyAngle
        ' The default spacing S is 10 when UnitSystem is 1, otherwise 3.
        If DesignSections(nSectionCur).MyInfo.UnitSystem = 1 Then
            MySPR(Index).S = 10
        Else
            MySPR(Index).S = 3
        End If
        MyLx = System.Math.Abs(MyX1 - MyX2)
        MySPR(Index).Lfree = Round(MyLx, 2)
        MySPR(Index).Lfix = 0
        MySPR(Index).Kx = 0
        MySPR(Index).Rfix = 50
        MySPR(Index).IsPermanent = False
        MySPR(Index).WaleBeamIndex = -1
        MySPR(Index).WaleBeamIndexEnd = -1
        ' A non-negative end wall index marks a strut that spans between two walls. The block
        ' after activation reshapes it to that case.
        MySPR(Index).WallIndexEnd = WallIndexEnd

        Call ActivateSupportForStages(MySPR(Index), True, False, StageCur, Nspr, Nspr)
        Call SetSupportEndFix(MySPR(Index), True, True, 0, Nspr, Nspr)
        ' For a wall-to-wall strut, the start is moved to the first point of the left stage
        ' surface and the direction is set to 180. The length becomes the right wall X minus that
        ' point, rounded to 3 decimals. The strut is tied to wall 0 at its start and wall 1 at its
        ' end, whatever WallIndex was.
        If MySPR(Index).WallIndexEnd >= 0 Then
            MySPR(Index).Angle = 180
            MySPR(Index).X = DesignSections(nSectionCur).Stages(StageCur).SurfaceR(0).X
            MySPR(Index).Lfree = Round(DesignSections(nSectionCur).MyWall(1).X - MySPR(Index).X, 3)
            MySPR(Index).WallIndex = 0
            MySPR(Index).WallIndexEnd = 1
        End If
        Call UpdateBitmapsNow(DesignSections, False, nSectionCur)
    End Sub
    ''' <summary>
    ''' Adds a floor slab as a horizontal support. It is marked permanent, with MomentEffective set
    ''' to 100. Its spacing is derived from the width Bf of the first entry in the Slabs array.
    ''' </summary>
    Public Sub AddNewFloorSlab(ByRef MySPR() As Support, ByVal FirstSupport As Boolean, ByVal MyX1 As Double, ByVal MyY1 As Double, ByVal MyX2 As Double, ByVal MyY2 As Double, ByVal Lfix As Double, ByVal MyST As Slab, ByVal nSectionCur As Integer, ByRef StageCur As Integer)
        Dim Nspr, j, Index As Integer
        Dim MyAngle, MyLx, MyEA, MySi As Double
        Nspr = DesignSections(nSectionCur).Stages.GetUpperBound(0)
        If (MySPR Is Nothing) Then
            Call RedimMySupports(MySPR, DesignSections(nSectionCur))
        Else
            Index = MySPR.GetUpperBound(0)
            Index = Index + 1
            ReDim Preserve MySPR(Index)
        End If
        Call Redim_Support_Nstages(MySPR(Index), Nspr, 0)
        For j = 0 To Nspr
            MySPR(Index).wL(j) = 0.6
            MySPR(Index).ThermalE(j) = 0
        Next j

        MySPR(Index).Z = MyY1
        MySPR(Index).X = MyX1
        MySPR(Index).Rfix = 50
        MySPR(Index).Type = 3
        MySPR(Index).Index = 0
        If MyX1 < MyX2 Then
            MyAngle = 180
        Else
            MyAngle = 0
        End If
        MySPR(Index).Angle = MyAngle
        ' When UnitSystem is 1, S = Bf/12 to 3 decimals; Bf = 18 gives 1.5. Otherwise S =
        ' Bf/ConvLD rounded to a whole number with Math.Round's default banker's rounding.
        If DesignSections(nSectionCur).MyInfo.UnitSystem = 1 Then
            MySPR(Index).S = Round(Slabs(0).Bf / 12, 3)
        Else
            MySPR(Index).S = Round((Slabs(0).Bf / GeneralInfo.ConvLD))
        End If
        MyLx = System.Math.Abs(MyX1 - MyX2)
        MySPR(Index).Lfree = Round(MyLx, 2)
        MySPR(Index).Lfix = 0
        MySPR(Index).Kx = 0
        MySPR(Index).IsPermanent = True

        MySPR(Index).MomentEffective = 100
        MySPR(Index).WaleBeamIndex = -1
        MySPR(Index).WaleBeamIndexEnd = -1

        Call ActivateSupportForStages(MySPR(Index), True, False, StageCur, Nspr, Nspr)
        Call SetSupportEndFix(MySPR(Index), True, True, 0, Nspr, Nspr)

        Call UpdateBitmapsNow(DesignSections, False, nSectionCur)
    End Sub
    ''' <summary>
    ''' Adds a fixity at one point. MyN is the stage it becomes active from. Angle, spacing and
    ''' lengths are fixed defaults (0, 1, 10, 10), not derived from any geometry.
    ''' </summary>
    Public Sub AddNewFixity(ByRef MySPR() As Support, ByVal FirstSupport As Boolean, ByVal MyX1 As Double, ByVal MyY1 As Double, ByVal nSectionCur As Integer, ByVal MyN As Integer)
        Dim Nspr, j, Index As Integer
        Dim MyAngle, MyLx, MyEA, MySi As Double
        Nspr = DesignSections(nSectionCur).Stages.GetUpperBound(0)
        Dim CurStage As Integer
        CurStage = MyN
        If (MySPR Is Nothing) Then
            Call RedimMySupports(MySPR, DesignSections(nSectionCur))
        Else
            Index = MySPR.GetUpperBound(0)
            Index = Index + 1
            ReDim Preserve MySPR(Index)
        End If
        Call Redim_Support_Nstages(MySPR(Index), Nspr, 0)
        For j = 0 To Nspr
            MySPR(Index).wL(j) = 0.6
            MySPR(Index).ThermalE(j) = 0
        Next j

        MySPR(Index).Z = MyY1
        MySPR(Index).X = MyX1
        MySPR(Index).Rfix = 50
        MySPR(Index).Type = 4
        MySPR(Index).Index = 0

        MyAngle = 0

        MySPR(Index).Angle = MyAngle

        MySPR(Index).S = 1

        MySPR(Index).Kx = 0

        MyLx = 10
        MySPR(Index).Lfree = 10
        MySPR(Index).Lfix = 10

        MySPR(Index).IsPermanent = False

        MySPR(Index).WaleBeamIndex = -1
        MySPR(Index).WaleBeamIndexEnd = -1

        Call ActivateSupportForStages(MySPR(Index), True, False, CurStage, Nspr, Nspr)

        Call SetSupportEndFix(MySPR(Index), True, True, 0, Nspr, Nspr)
        Call UpdateBitmapsNow(DesignSections, False, nSectionCur)
        MySPR(Index).WallIndexEnd = -1
    End Sub
    ''' <summary>
    ''' Adds a spring at one point. Its direction is -180, Lfree, Lfix and Kx are 1, and its
    ''' stiffness comes from the EA argument.
    ''' </summary>
    Public Sub AddNewSpring(ByRef MySPR() As Support, ByVal FirstSupport As Boolean, ByVal MyX1 As Double, ByVal MyY1 As Double, ByVal EA As Double, ByVal nSectionCur As Integer, ByRef StageCur As Integer)
        Dim Nspr, j, Index As Integer
        Dim MyAngle, MyLx, MyEA, MySi As Double
        Nspr = DesignSections(nSectionCur).Stages.GetUpperBound(0)

        If (MySPR Is Nothing) Then
            Call RedimMySupports(MySPR, DesignSections(nSectionCur))
        Else
            Index = MySPR.GetUpperBound(0)
            Index = Index + 1
            ReDim Preserve MySPR(Index)
        End If

        Call Redim_Support_Nstages(MySPR(Index), Nspr, 0)

        For j = 0 To Nspr
            MySPR(Index).wL(j) = 0.6
            MySPR(Index).ThermalE(j) = 0
        Next j

        MySPR(Index).Z = MyY1
        MySPR(Index).X = MyX1
        MySPR(Index).Rfix = 50
        MySPR(Index).Type = 5
        MySPR(Index).Index = 0

        MyAngle = -180

        MySPR(Index).Angle = MyAngle

        MySPR(Index).S = 1

        MyLx = 10
        MySPR(Index).Lfree = 1
        MySPR(Index).Lfix = 1
        MySPR(Index).Kx = 1
        MySPR(Index).EA = EA
        MySPR(Index).IsPermanent = False

        MySPR(Index).WaleBeamIndex = -1
        MySPR(Index).WaleBeamIndexEnd = -1

        Call ActivateSupportForStages(MySPR(Index), True, False, StageCur, Nspr, Nspr)
        Call SetSupportEndFix(MySPR(Index), True, True, 0, Nspr, Nspr)
        Call UpdateBitmapsNow(DesignSections, False, nSectionCur)
        MySPR(Index).WallIndexEnd = -1
    End Sub

    ''' <summary>
    ''' Adds a surcharge strip on the ground surface between X1 and X2. It decides which side of
    ''' wall 0 the strip lies on and its clear distance from that wall. It then gives every stage
    ''' the same end loads and lets AdjustSurfaceSurcharge fit the strip to the stage profiles.
    ''' </summary>
    Public Sub AddNewSurfaceSurcharge(ByRef MySUR() As Surcharge, ByVal MyX1 As Double, ByVal MyY1 As Double, ByVal MyX2 As Double, ByVal MyY2 As Double, ByVal MyQz As Double, ByVal MyQx As Double, ByVal nSectionCur As Integer)
        Dim Ns, i, sur, StageCur As Integer
        Dim MYBF, X0, Xtmp, ZTargetLeft, ZtargetRight, CurBF, Qy, stat_L, stat_R As Double
        ' The section's Nstages is refreshed from Stages before use, so all per-stage arrays below
        ' match the current stage list.
        DesignSections(nSectionCur).Nstages = DesignSections(nSectionCur).Stages.GetUpperBound(0)

        Ns = DesignSections(nSectionCur).Nstages
        StageCur = DesignSections(nSectionCur).StageCur
        If (MySUR Is Nothing) Then
            sur = -1
        Else
            sur = MySUR.GetUpperBound(0)
        End If
        sur = sur + 1
        ReDim Preserve MySUR(sur)
        ' Name holds the element's index in the array.
        MySUR(sur).Name = sur
        Xtmp = MyX2

        ' Swaps the ends so that X(0) <= X(1), whatever order the points were picked in.
        If MyX1 > MyX2 Then
            Xtmp = MyX2
            MyX2 = MyX1
            MyX1 = Xtmp
        End If

        ReDim Preserve MySUR(sur).X(1)
        MySUR(sur).X(0) = MyX1
        MySUR(sur).X(1) = MyX2
        ' A strip starting at or left of wall 0 counts as left of the wall.
        If MyX1 <= DesignSections(nSectionCur).MyWall(0).X Then
            MySUR(sur).IsAtLeft = True
        Else
            MySUR(sur).IsAtLeft = False
        End If
        MySUR(sur).IsSurface = True
        MySUR(sur).IsElastic = True
        MySUR(sur).IsOnWall = False
        MySUR(sur).KeepBehindWall = False

        ' XkeepBack is the gap from wall 0 to the strip end nearer to it. Example: wall at 0 and
        ' strip -8..-3 gives a left-side strip with XkeepBack = 3. A strip from 2..6 is on the
        ' right side, with XkeepBack = 2.
        If MySUR(sur).IsAtLeft Then
            MySUR(sur).XkeepBack = Abs(DesignSections(nSectionCur).MyWall(0).X - MyX2)
        Else
            MySUR(sur).XkeepBack = Abs(DesignSections(nSectionCur).MyWall(0).X - MyX1)
        End If


        ' qX, qZ and Z hold two ends by Ns+1 stages. Z is only sized here, not filled. IsActive is
        ' first cleared for every stage and then set by ActivateSurcharge from StageCur.
        ReDim MySUR(sur).IsActive(Ns)
        ReDim Preserve MySUR(sur).qX(1, Ns)
        ReDim Preserve MySUR(sur).qZ(1, Ns)
        ReDim Preserve MySUR(sur).Z(1, Ns)

        ' Both ends receive the same load in every stage, so the strip starts out uniform.
        For i = 0 To Ns
            MySUR(sur).qX(0, i) = MyQx
            MySUR(sur).qX(1, i) = MyQx
            MySUR(sur).qZ(0, i) = MyQz
            MySUR(sur).qZ(1, i) = MyQz
            MySUR(sur).IsActive(i) = False
            Call AdjustSurfaceSurcharge(MySUR(sur), DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).MyWall, DesignSections(nSectionCur))
        Next i
        Call ActivateSurcharge(MySUR(sur), True, StageCur, Ns)
        Call UpdateBitmapsNow(DesignSections, False, nSectionCur)

    End Sub
    ''' <summary>
    ''' Adds a surcharge applied along the wall between two depths. The Z ends are ordered and the
    ''' same loads are written for every stage.
    ''' </summary>
    Public Sub AddNewWallSurcharge(ByRef MySUR() As Surcharge, ByVal FirstSurcharge As Boolean, ByVal MyX1 As Double, ByVal MyY1 As Double, ByVal MyX2 As Double, ByVal MyY2 As Double, ByVal MyQz As Double, ByVal MyQx As Double, ByVal nSectionCur As Integer)
        Dim Ns, i, sur, StageCur As Integer
        Dim Ytmp, MYBF, X0, Xtmp, ZTargetLeft, ZtargetRight, CurBF, Qy, stat_L, stat_R As Double
        DesignSections(nSectionCur).Nstages = DesignSections(nSectionCur).Stages.GetUpperBound(0)

        Ns = DesignSections(nSectionCur).Nstages
        StageCur = DesignSections(nSectionCur).StageCur
        ' With FirstSurcharge True, the index is 0 and ReDim Preserve shrinks any existing array
        ' to that one element. With False, the array must already exist and the new surcharge is
        ' appended.
        If FirstSurcharge = False Then
            sur = MySUR.GetUpperBound(0)
            sur = sur + 1
        End If
        If FirstSurcharge = True Then
            sur = 0
        End If

        ReDim Preserve MySUR(sur)
        MySUR(sur).Name = sur
        Ytmp = MyX2

        ' Swaps the depths so that Z(0) holds the larger value and Z(1) the smaller one; equal
        ' values keep their order.
        If MyY1 <= MyY2 Then
            Ytmp = MyY2
            MyY2 = MyY1
            MyY1 = Ytmp
        End If


        ReDim Preserve MySUR(sur).X(1)
        MySUR(sur).X(0) = MyX1
        MySUR(sur).X(1) = MyX2
        ' IsAtLeft is always True here, so XkeepBack below is always measured from wall 0 to X2.
        MySUR(sur).IsAtLeft = True

        MySUR(sur).IsSurface = False
        MySUR(sur).IsElastic = True
        MySUR(sur).IsOnWall = True
        MySUR(sur).KeepBehindWall = False
        If MySUR(sur).IsAtLeft = True Then
            MySUR(sur).XkeepBack = Abs(DesignSections(nSectionCur).MyWall(0).X - MyX2)
        Else
            MySUR(sur).XkeepBack = Abs(DesignSections(nSectionCur).MyWall(0).X - MyX1)
        End If
        ReDim MySUR(sur).IsActive(Ns)
        ReDim Preserve MySUR(sur).qX(1, Ns)
        ReDim Preserve MySUR(sur).qZ(1, Ns)
        ReDim Preserve MySUR(sur).Z(1, Ns)

        For i = 0 To Ns
            MySUR(sur).Z(0, i) = MyY1
            MySUR(sur).Z(1, i) = MyY2
            MySUR(sur).qX(0, i) = MyQx
            MySUR(sur).qX(1, i) = MyQx
            MySUR(sur).qZ(0, i) = MyQz
            MySUR(sur).qZ(1, i) = MyQz
            MySUR(sur).IsActive(i) = False
        Next i
        Call ActivateSurcharge(MySUR(sur), True, StageCur, Ns)
        Call UpdateBitmapsNow(DesignSections, False, nSectionCur)

    End Sub

    ''' <summary>
    ''' Adds a point load on the surface at X1, with the same Px and Pz in every stage.
    ''' AdjustSurfaceLineLoad then receives the stage profiles and walls; its Z values are sized but
    ''' not written here.
    ''' </summary>
    Sub AddNewSurfaceLineLoad(ByRef MyL() As LineLoad, ByVal FirstLoad As Boolean, ByVal MyX1 As Double, ByVal MyY1 As Double, ByVal MyQz As Double, ByVal MyQx As Double, ByVal nSectionCur As Integer)
        Dim Ns, i, h, StageCur As Integer
        DesignSections(nSectionCur).Nstages = DesignSections(nSectionCur).Stages.GetUpperBound(0)

        Ns = DesignSections(nSectionCur).Nstages
        StageCur = DesignSections(nSectionCur).StageCur
        ' FirstLoad True resets the array to a single element at index 0. False appends to an
        ' existing array.
        If FirstLoad = False Then
            h = MyL.GetUpperBound(0)
            h = h + 1
        End If
        If FirstLoad = True Then
            h = 0
        End If
        ReDim Preserve MyL(h)
        MyL(h).name = h
        MyL(h).X = MyX1

        MyL(h).IsSurface = True
        MyL(h).IsElastic = True
        MyL(h).IsOnWall = False
        MyL(h).KeepBehindWall = False

        ReDim MyL(h).IsActive(Ns)
        ReDim Preserve MyL(h).Z(Ns)
        ReDim Preserve MyL(h).Px(Ns)
        ReDim Preserve MyL(h).Pz(Ns)
        For i = 0 To Ns
            MyL(h).Px(i) = MyQx
            MyL(h).Pz(i) = MyQz
            MyL(h).IsActive(i) = False
            Call AdjustSurfaceLineLoad(MyL(h), DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).MyWall, DesignSections(nSectionCur))

        Next i
        ' IsSurface was set True above, so this call always runs once more after the loop.
        If MyL(h).IsSurface = True Then
            Call AdjustSurfaceLineLoad(MyL(h), DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).StagesR, DesignSections(nSectionCur).MyWall, DesignSections(nSectionCur))
        End If

        Call ActivateLineLoad(MyL(h), True, StageCur, Ns)
        Call UpdateBitmapsNow(DesignSections, False, nSectionCur)
    End Sub
    ''' <summary>
    ''' Adds a line load on the wall at X1, depth Y1. Unlike the surface version, it writes the same
    ''' Z into every stage and needs no profile adjustment. A missing array is created rather than
    ''' depending on a flag.
    ''' </summary>
    Sub AddNewWallLineLoad(ByRef MyL() As LineLoad, ByVal MyX1 As Double, ByVal MyY1 As Double, ByVal MyQz As Double, ByVal MyQx As Double, ByVal nSectionCur As Integer)
        Dim Ns, i, h, StageCur As Integer
        DesignSections(nSectionCur).Nstages = DesignSections(nSectionCur).Stages.GetUpperBound(0)

        Ns = DesignSections(nSectionCur).Nstages
        StageCur = DesignSections(nSectionCur).StageCur
        If (MyL) Is Nothing Then
            h = -1
        Else
            h = MyL.GetUpperBound(0)
        End If

        h = h + 1
        ReDim Preserve MyL(h)
        MyL(h).name = h
        MyL(h).X = MyX1


        MyL(h).IsSurface = False
        MyL(h).IsElastic = True
        MyL(h).IsOnWall = True
        MyL(h).KeepBehindWall = False
        ReDim MyL(h).IsActive(Ns)
        ReDim Preserve MyL(h).Z(Ns)
        ReDim Preserve MyL(h).Px(Ns)
        ReDim Preserve MyL(h).Pz(Ns)
        For i = 0 To Ns
            MyL(h).Px(i) = MyQx
            MyL(h).Pz(i) = MyQz
            MyL(h).IsActive(i) = False
            MyL(h).Z(i) = MyY1
        Next i
        Call ActivateLineLoad(MyL(h), True, StageCur, Ns)
        Call UpdateBitmapsNow(DesignSections, False, nSectionCur)
    End Sub

    ''' <summary>
    ''' Opens the building wizard form with building index -1, the clicked point and the section.
    ''' The form is disposed straight after construction. Exceptions from either step are caught and
    ''' ignored, so the redraw call below runs in every case.
    ''' </summary>
    Public Sub AddNewBuilding(ByVal Xc As Double, ByVal Yc As Double, ByVal nSectionCur As Integer)
        Dim CurBuildingIndex As Integer
        Try
            CurBuildingIndex = -1
            Dim MyBuildingWiz = New FRM_BuildingWiz(CurBuildingIndex, True, Xc, Yc, nSectionCur)
            Try
                MyBuildingWiz.Dispose()
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        Call UpdateBitmapsNow(DesignSections, True, nSectionCur)
        Exit Sub

    End Sub
#End Region

    ''' <summary>
    ''' Deletes every file in the directory and, recursively, in all its subdirectories. The
    ''' directories themselves are kept, so only empty folders remain.
    ''' </summary>
    Sub DeleteDirContents(ByVal dir As System.IO.DirectoryInfo)
        Dim d As System.IO.FileInfo
        Dim f As System.IO.DirectoryInfo

        For Each d In dir.GetFiles()
            d.Delete()
        Next

        ' Recursion depth follows the depth of the folder tree.
        For Each f In dir.GetDirectories
            DeleteDirContents(f)
        Next

    End Sub

    ''' <summary>
    ''' Writes Value into the late-bound text property of target when it passes the limit, or the
    ''' word "Omitted" when it does not. GreaterEqual selects &gt;= or &gt;. Example: limValue 0,
    ''' GreaterEqual False, Value 0 gives "Omitted".
    ''' </summary>
    Sub WriteTextBox(ByRef Value As Double, ByRef target As Object, ByRef limValue As Double, ByRef GreaterEqual As Boolean)
        Dim str As String = "Omitted"
        If GreaterEqual = True Then
            If Value >= limValue Then str = Value
        Else
            If Value > limValue Then str = Value
        End If

        target.text = str
    End Sub
    ''' <summary>
    ''' Reads a number from the late-bound text of sender and checks it against limValue with &gt;=
    ''' or &gt;. A passing value is stored in Parameter and written back as text. A failing value
    ''' becomes limValue when ReplaceWithLimValue is set; otherwise it is treated like unreadable
    ''' text.
    ''' </summary>
    Sub GetTextBox(ByRef sender As Object, ByRef limValue As Double, ByRef GreaterEqual As Boolean, ByRef Parameter As Double, ByRef ReplaceWithLimValue As Boolean)
        Dim i As Integer
        Dim s As String
        Dim MyDouble As Double
        s = "Omitted"
        Try
            MyDouble = CDbl(sender.text)

            If GreaterEqual = True Then
                If MyDouble >= limValue Then
                    Parameter = MyDouble
                    s = MyDouble
                Else
                    If ReplaceWithLimValue Then
                        Parameter = limValue
                        s = Parameter
                    Else
                        ' The throw sends a rejected value to the same Catch as unreadable text,
                        ' so both leave s as "Omitted".
                        Throw New Exception("")
                    End If
                End If
            Else
                If MyDouble > limValue Then
                    Parameter = MyDouble
                    s = MyDouble
                Else
                    If ReplaceWithLimValue Then
                        Parameter = limValue
                        s = Parameter
                    Else
                        Throw New Exception("")
                    End If

                End If
            End If
        Catch ex As Exception
            ' Parameter is set just below the limit so callers can detect the failure. Example:
            ' limValue 0 with text "abc" gives Parameter -1 and the box shows "Omitted".
            Parameter = limValue - 1
        End Try
        sender.text = s
    End Sub
    ''' <summary>
    ''' Builds a two-line license warning that includes MyCODE and shows it in a modal OK-only
    ''' message box. Nothing else happens in this routine.
    ''' </summary>
    Sub ReadMyReleaseVersion(ByRef M As Object, ByRef MyCODE As Integer)

        Dim str As String
        str = "Program is not licensed: " + MyCODE.ToString + vbNewLine
        str = str + "program will close."

        MsgBox(str, MsgBoxStyle.OkOnly, "Warning: License")

    End Sub
    Partial Public Class ThreadPanel
    End Class

End Module
