' Finds the ground-surface elevation at a horizontal position from a stage's left and right
' surface polylines, and builds a vertical stress at a point from the boring's layer elevations,
' the water level and optional extra loads. Y_Surface interpolates along the polylines or returns
' the wall top, and Y_SurfaceGeneral uses X to pick the stage set, the wall and the overload. The
' SVE wrappers choose between the given boring and one generated from DS.LayerLines(0) at X, call
' SVE_BASE, and add slab stress on request. SVE_BASE gets its surface elevation from the matching
' Y_Surface overload, so the two must agree on wall type. SoilAt_XYZ and LayerAt_XYZ make the same
' boring choice before delegating to their BASE functions.
Option Strict Off
Option Explicit On

Imports System.Math
Partial Module ModMain


    ''' <summary>
    ''' Walls of type other than 7 split X into three zones: left of the wall (SurfaceL), at or
    ''' right of its right face (SurfaceR), and strictly inside (wall Top). Type 7 merges both
    ''' polylines into one and returns the highest elevation among all segments that contain X.
    ''' </summary>
    Public Function Y_Surface(ByVal MyN As Integer, ByVal X As Double, ByVal MyST As Stage, ByVal MyW As Wall) As Double
        'this function returns the elevation of the surface at a given X value
        Dim i As Integer
        Dim mn As Integer
        Dim slope As Double

        If MyW.WallType <> 7 Then

            'Left of the Wall
            If X <= MyW.X Then
                ' mn is the last index, so the loop visits segments 0..mn-1. The default of the
                ' first point's Y is kept when X is at or before that point. It is also kept when
                ' X lies past the last left point but is still left of the wall, because the later
                ' zone tests do not overwrite it there.
                mn = MyST.SurfaceL.GetUpperBound(0)
                Y_Surface = MyST.SurfaceL(0).Y
                For i = 0 To mn - 1
                    ' Each segment covers the half-open range (x_i, x_i+1], and the first segment
                    ' that contains X wins. A value exactly at a shared vertex therefore takes the
                    ' left-hand segment's end point.
                    If X > MyST.SurfaceL(i).X And X <= MyST.SurfaceL(i + 1).X Then
                        ' Worked example: points (0,10) and (5,8) with X=2.5 give slope -0.4 and
                        ' elevation 10 - 0.4*2.5 = 9.
                        slope = (MyST.SurfaceL(i + 1).Y - MyST.SurfaceL(i).Y) / (MyST.SurfaceL(i + 1).X - MyST.SurfaceL(i).X)
                        Y_Surface = MyST.SurfaceL(i).Y + slope * (X - MyST.SurfaceL(i).X)
                        Exit Function
                    End If

                    ' A vertical step (two points with equal X) cannot pass the half-open test
                    ' above. This check is reached only when no earlier segment already ended at
                    ' X, for example when the polyline starts with a vertical step at X. It then
                    ' returns the higher of the two ends.
                    If MyST.SurfaceL(i).X = MyST.SurfaceL(i + 1).X And MyST.SurfaceL(i).X = X Then
                        If MyST.SurfaceL(i).Y <> MyST.SurfaceL(i + 1).Y Then
                            Y_Surface = Max(MyST.SurfaceL(i).Y, MyST.SurfaceL(i + 1).Y)
                            Exit Function
                        End If
                    End If
                Next
            End If

            'Right of the Wall
            If Round(X, 3) >= Round(MyW.X + MyW.W, 3) Then
                ' The rounding to 3 decimals makes an X that is a hair short of the wall's right
                ' face still count as right of the wall. Here the segment test is inclusive at
                ' both ends, and segments of zero width are skipped so the slope never divides by
                ' zero.
                mn = MyST.SurfaceR.GetUpperBound(0)
                For i = 0 To mn - 1
                    If X >= MyST.SurfaceR(i).X And X <= MyST.SurfaceR(i + 1).X And MyST.SurfaceR(i + 1).X > MyST.SurfaceR(i).X Then
                        slope = (MyST.SurfaceR(i + 1).Y - MyST.SurfaceR(i).Y) / (MyST.SurfaceR(i + 1).X - MyST.SurfaceR(i).X)
                        Y_Surface = MyST.SurfaceR(i).Y + slope * (X - MyST.SurfaceR(i).X)
                        Exit Function
                    End If
                    If MyST.SurfaceR(i).X = MyST.SurfaceR(i + 1).X And MyST.SurfaceR(i).X = X Then
                        If MyST.SurfaceR(i).Y <> MyST.SurfaceR(i + 1).Y Then
                            Y_Surface = Max(MyST.SurfaceR(i).Y, MyST.SurfaceR(i + 1).Y)
                            Exit Function
                        End If
                    End If
                Next
                ' No segment contained X, meaning X lies before the first right point or past the
                ' last one, so the last right point's elevation is returned.
                Y_Surface = MyST.SurfaceR(mn).Y
            Else

                'Inside the Wall
                If X > MyW.X And X < MyW.X + MyW.W Then
                    ' Only a point strictly between the two wall faces gets the wall top. A point
                    ' exactly on the left face was already handled by the left-side branch.
                    Y_Surface = MyW.Top
                Else
                End If

            End If

        ElseIf MyW.WallType = 7 Then 'new 1.3.23

            'THIS SEGMENT CAN HAVE SHARP BENDS

            Try
                ' nL starts at -1 so that, when SurfaceL is Nothing, the right points are copied
                ' starting at index 0.
                Dim nL As Integer = -1
                Dim N As Integer
                Dim MyPNT() As Dpoint
                If MyST.SurfaceL IsNot Nothing Then
                    N = MyST.SurfaceL.GetUpperBound(0)
                    ReDim MyPNT(N)
                    For i = 0 To N : MyPNT(i) = MyST.SurfaceL(i) : Next
                    nL = MyPNT.GetUpperBound(0)
                End If
                If MyST.SurfaceR IsNot Nothing Then
                    ' Worked example of the index mapping: with nL=2 and three right points (upper
                    ' bound 2), N = 2+1+2 = 5, and i=3..5 copies SurfaceR(0..2).
                    N = nL + 1 + MyST.SurfaceR.GetUpperBound(0)
                    ReDim Preserve MyPNT(N)
                    For i = nL + 1 To N : MyPNT(i) = MyST.SurfaceR(i - 1 - nL) : Next
                End If

                N = MyPNT.GetUpperBound(0)
                Dim found As Boolean = False
                Dim nHITS As Integer = -1
                Dim ALLXval() As Double
                ' The first merged point's elevation is the fallback when no segment contains X.
                Y_Surface = MyPNT(0).Y
                ' Unlike the other branch, this loop does not stop at the first hit. The merged
                ' polyline can fold back at sharp bends, so several segments may contain the same
                ' X, and each interpolated value is stored in ALLXval.
                For i = 0 To N - 1
                    If X > MyPNT(i).X And X <= MyPNT(i + 1).X Then
                        If MyPNT(i + 1).X = MyPNT(i).X Then
                            Y_Surface = Max(MyPNT(i).Y, MyPNT(i + 1).Y)
                            found = True
                        Else
                            slope = (MyPNT(i + 1).Y - MyPNT(i).Y) / (MyPNT(i + 1).X - MyPNT(i).X)
                            Y_Surface = MyPNT(i).Y + slope * (X - MyPNT(i).X)
                            found = True
                        End If
                        nHITS = nHITS + 1
                        ReDim Preserve ALLXval(nHITS)
                        ALLXval(nHITS) = Y_Surface
                    End If
                Next
                ' The largest stored value wins. For example, hits of 8 and 12 return 12.
                If found = True Then
                    Y_Surface = ALLXval(0)
                    For i = 0 To ALLXval.GetUpperBound(0)
                        Y_Surface = Max(Y_Surface, ALLXval(i))
                    Next
                End If

            Catch ex As Exception
                ' Any exception shows its text in a message box, and the function returns whatever
                ' elevation had been set so far; that is 0 if the failure came before the fallback
                ' was assigned.
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: Ysurface Error")
            End Try

        End If

    End Function
    ''' <summary>
    ''' Overload used for type-7 walls, where R supplies the wall's outline points. For other wall
    ''' types it behaves like the first overload, but without the vertical-step check, without
    ''' rounding at the right face, and with the inside-wall test placed before the right-side test.
    ''' </summary>
    Public Function Y_Surface(ByVal MyN As Integer, ByVal X As Double, ByVal MyST As Stage, ByVal MyW As Wall, ByRef R As RT_Wall) As Double
        'this function returns the elevation of the surface at a given X value
        Dim i As Integer
        Dim mn As Integer
        Dim slope As Double

        If MyW.WallType <> 7 Then

            If X <= MyW.X Then
                mn = MyST.SurfaceL.GetUpperBound(0)
                Y_Surface = MyST.SurfaceL(0).Y
                For i = 0 To mn - 1
                    If X > MyST.SurfaceL(i).X And X <= MyST.SurfaceL(i + 1).X Then
                        slope = (MyST.SurfaceL(i + 1).Y - MyST.SurfaceL(i).Y) / (MyST.SurfaceL(i + 1).X - MyST.SurfaceL(i).X)
                        Y_Surface = MyST.SurfaceL(i).Y + slope * (X - MyST.SurfaceL(i).X)
                        Exit Function
                    End If
                Next
            End If
            ' A point that was left of the wall but matched no left segment fails both tests here
            ' when the wall width is positive, so it keeps the first left point's elevation.
            If X > MyW.X And X < MyW.X + MyW.W Then
                Y_Surface = MyW.Top
            Else
                If X >= MyW.X + MyW.W Then
                    mn = MyST.SurfaceR.GetUpperBound(0)
                    For i = 0 To mn - 1
                        ' Both ends are inclusive and the first matching segment wins.
                        If X >= MyST.SurfaceR(i).X And X <= MyST.SurfaceR(i + 1).X Then
                            slope = (MyST.SurfaceR(i + 1).Y - MyST.SurfaceR(i).Y) / (MyST.SurfaceR(i + 1).X - MyST.SurfaceR(i).X)
                            Y_Surface = MyST.SurfaceR(i).Y + slope * (X - MyST.SurfaceR(i).X)
                            Exit Function
                        End If
                    Next
                    Y_Surface = MyST.SurfaceR(mn).Y
                End If
            End If

        ElseIf MyW.WallType = 7 Then 'new 1.3.23

            'THIS SEGMENT CAN HAVE SHARP BENDS USUALLY A RETAINED STAGE

            Try
                ' Both polylines must exist in this branch. A missing one makes GetUpperBound
                ' throw, and the Catch below handles it.
                Dim nL As Integer = MyST.SurfaceL.GetUpperBound(0)
                Dim nR As Integer = MyST.SurfaceR.GetUpperBound(0)

                ' X outside the overall span is clamped: past the last right point it takes that
                ' point's Y, and at or before the first left point it takes the first left point's
                ' Y.
                If X >= MyST.SurfaceR(nR).X Then
                    Y_Surface = MyST.SurfaceR(nR).Y
                    Exit Function
                End If

                If X <= MyST.SurfaceL(0).X Then
                    Y_Surface = MyST.SurfaceL(0).Y
                    Exit Function
                End If

                Dim MyPNT(nL) As Dpoint
                Dim N As Integer
                For i = 0 To nL : MyPNT(i) = MyST.SurfaceL(i) : Next

                ' When R's points 1 and 2 share an elevation and point 2 lies right of the wall's
                ' X, corner points from R are placed between the left and right polylines. Point 3
                ' is added only if it is not above the last left point, and point 2 is always
                ' added. This lets the max-of-hits pass below follow the wall outline.
                If R.y(1) = R.y(2) And R.x(2) > MyW.X Then
                    If R.y(3) <= MyPNT(nL).Y Then
                        nL = nL + 1
                        ReDim Preserve MyPNT(nL)
                        MyPNT(nL).X = R.x(3)
                        MyPNT(nL).Y = R.y(3)
                    End If
                    nL = nL + 1
                    ReDim Preserve MyPNT(nL)        'SHARP CORNER @ THE TOP WALL
                    MyPNT(nL).X = R.x(2)
                    MyPNT(nL).Y = R.y(2)
                End If
                ' nR is reused here to hold the last index of the extended left array, so the
                ' right points are appended after any inserted corners.
                nR = MyPNT.GetUpperBound(0)
                N = nR + 1 + MyST.SurfaceR.GetUpperBound(0)
                ReDim Preserve MyPNT(N)
                For i = nR + 1 To N : MyPNT(i) = MyST.SurfaceR(i - 1 - nR) : Next

                Dim found As Boolean = False
                Dim nHITS As Integer = -1
                Dim ALLXval() As Double
                Y_Surface = MyPNT(0).Y
                ' Same collect-and-take-maximum pass as in the first overload, applied to the
                ' merged array that now includes the corner points.
                For i = 0 To N - 1
                    If X > MyPNT(i).X And X <= MyPNT(i + 1).X Then
                        If MyPNT(i + 1).X = MyPNT(i).X Then
                            Y_Surface = Max(MyPNT(i).Y, MyPNT(i + 1).Y)
                            found = True
                        Else
                            slope = (MyPNT(i + 1).Y - MyPNT(i).Y) / (MyPNT(i + 1).X - MyPNT(i).X)
                            Y_Surface = MyPNT(i).Y + slope * (X - MyPNT(i).X)
                            found = True
                        End If
                        nHITS = nHITS + 1
                        ReDim Preserve ALLXval(nHITS)
                        ALLXval(nHITS) = Y_Surface
                    End If
                Next
                If found = True Then
                    Y_Surface = ALLXval(0)
                    For i = 0 To ALLXval.GetUpperBound(0)
                        Y_Surface = Max(Y_Surface, ALLXval(i))
                    Next
                End If

            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: Ysurface Error")
            End Try


        End If

    End Function
    ''' <summary>
    ''' With no right wall, every X uses the left wall and Stages. With a right wall, X at or left
    ''' of MyWall(1).X uses the left wall and Stages, and anything further right uses MyWall(1) and
    ''' StagesR. For example, with the right wall at X=40, X=40 still reads the left stage. Type-7
    ''' walls are routed to the overload that takes their RT_Wal entry.
    ''' </summary>
    Public Function Y_SurfaceGeneral(ByRef MyN As Integer, ByRef X As Double, ByRef DS As DesignSection) As Double
        If DS.UseRightWall = False Then
            If DS.MyWall(0).WallType <> 7 Then
                Y_SurfaceGeneral = Y_Surface(MyN, X, DS.Stages(MyN), DS.MyWall(0))
            Else
                Y_SurfaceGeneral = Y_Surface(MyN, X, DS.Stages(MyN), DS.MyWall(0), DS.RT_Wal(0))
            End If
        Else
            If X <= DS.MyWall(1).X Then
                If DS.MyWall(0).WallType <> 7 Then
                    Y_SurfaceGeneral = Y_Surface(MyN, X, DS.Stages(MyN), DS.MyWall(0))
                Else
                    Y_SurfaceGeneral = Y_Surface(MyN, X, DS.Stages(MyN), DS.MyWall(0), DS.RT_Wal(0))
                End If
            Else
                If DS.MyWall(1).WallType <> 7 Then
                    Y_SurfaceGeneral = Y_Surface(MyN, X, DS.StagesR(MyN), DS.MyWall(1))
                Else
                    Y_SurfaceGeneral = Y_Surface(MyN, X, DS.StagesR(MyN), DS.MyWall(1), DS.RT_Wal(1))
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Adds slab stress on top of SVE_BASE for walls of type other than 7; this overload forwards
    ''' the field-surcharge flag to SVE_BASE.
    ''' </summary>
    Public Function SVE(ByVal MyN As Integer, ByVal X As Double, ByVal Y As Double, ByVal ELW As Double, _
                        ByVal u As Double, ByRef MyST As Stage, ByRef MyB As Boring, _
                        ByRef MyW As Wall, ByVal AddWaterAboveY As Boolean, ByVal MyU As Integer, _
                            ByRef MySoils() As Soil, ByRef DS As DesignSection, _
                            ByRef IncludeFieldSurchargesB As Boolean, ByRef UseCustomLines As Boolean, _
                            ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef IncludeSlabsB As Boolean) As Double

        Dim sve1 As Double

        Dim TempB As Boring

        ' In custom-line mode, TempB is handed to GenerateEquivalentBoringAtX for this X and is
        ' then used as the boring, so MyB is ignored in that mode.
        If UseCustomLines = True Then
            DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, X, DS, TempB, MySoils)
            sve1 = SVE_BASE(MyN, X, Y, ELW, u, MyST, TempB, MyW, AddWaterAboveY, MyU, MySoils, DS, IncludeFieldSurchargesB)
        Else
            sve1 = SVE_BASE(MyN, X, Y, ELW, u, MyST, MyB, MyW, AddWaterAboveY, MyU, MySoils, DS, IncludeFieldSurchargesB)
        End If


        Dim SlabStress As Double
        ' The slab term is added after SVE_BASE, so it is included even when SVE_BASE found the
        ' point above the surface.
        If IncludeSlabsB = True Then
            SlabStress = MOD_DesignSections.Slab_VerticalStressAtXZ(MyN, X, Y, DS, tempUserCode)
            sve1 = sve1 + SlabStress
        End If

        SVE = sve1
    End Function
    ''' <summary>
    ''' RT_Wall overload. It takes no field-surcharge flag, because the SVE_BASE overload it calls
    ''' adds the wall-section term from R instead.
    ''' </summary>
    Public Function SVE(ByVal MyN As Integer, ByVal X As Double, ByVal Y As Double, ByVal ELW As Double, _
                ByVal u As Double, ByRef MyST As Stage, ByRef MyB As Boring, _
                ByRef MyW As Wall, ByVal AddWaterAboveY As Boolean, ByVal MyU As Integer, _
                ByRef MySoils() As Soil, ByRef DS As DesignSection, ByRef R As RT_Wall, _
                        ByRef UseCustomLines As Boolean, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef IncludeSlabsB As Boolean) As Double

        Dim sve1 As Double
        Dim TempB As Boring

        If UseCustomLines = True Then

            DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, X, DS, TempB, MySoils)
            sve1 = SVE_BASE(MyN, X, Y, ELW, u, MyST, TempB, MyW, AddWaterAboveY, MyU, MySoils, DS, R)
        Else
            sve1 = SVE_BASE(MyN, X, Y, ELW, u, MyST, MyB, MyW, AddWaterAboveY, MyU, MySoils, DS, R)
        End If


        Dim SlabStress As Double
        If IncludeSlabsB = True Then
            SlabStress = MOD_DesignSections.Slab_VerticalStressAtXZ(MyN, X, Y, DS, tempUserCode)
            sve1 = sve1 + SlabStress
        End If


        SVE = sve1
    End Function

    ''' <summary>
    ''' Used where the caller does not know which side's stage and wall apply. The side is chosen
    ''' here from X, and SVE_BASE is then called with the matching stage set, wall and overload.
    ''' </summary>
    Public Function SVE(ByVal MyN As Integer, ByVal X As Double, ByVal Y As Double, _
        ByVal ELW As Double, ByVal u As Double, ByRef MyB As Boring, _
        ByVal AddWaterAboveY As Boolean, ByVal MyU As Integer, ByRef MySoils() As Soil, _
        ByRef DS As DesignSection, ByRef IncludeFieldSurchargesB As Boolean, ByRef UseCustomLineMode As Boolean, _
            ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef IncludeSlabsB As Boolean) As Double
        'method for trabsition zones

        Dim sve1 As Double
        Dim TempB As Boring
        Dim slabstress As Double

        If UseCustomLineMode = True Then
            DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, X, DS, TempB, MySoils)
            Try
                ' Wind indexes DS.MyWall and DS.RT_Wal: 0 means the left side, 1 the right side.
                ' It stays 0 when there is no right wall.
                Dim Wind As Integer = 0
                If DS.UseRightWall = False Then
                Else
                    ' The right side starts at the right wall's X, or at the first X of its RT_Wal
                    ' outline for a type-7 wall. For example, with Rtstart=40, X=40 already
                    ' selects the right side.
                    Dim Rtstart As Double = DS.MyWall(1).X
                    If DS.MyWall(1).WallType = 7 Then
                        Rtstart = DS.RT_Wal(1).x(0)
                    End If
                    If X >= Rtstart Then
                        Wind = 1
                    End If
                End If
                ' Type-7 walls go to the SVE_BASE overload that takes their RT_Wal entry. Other
                ' wall types go to the one that takes the field-surcharge flag.
                If DS.MyWall(Wind).WallType <> 7 Then
                    If Wind = 0 Then sve1 = SVE_BASE(MyN, X, Y, ELW, u, DS.Stages(MyN), TempB, DS.MyWall(Wind), AddWaterAboveY, MyU, MySoils, DS, IncludeFieldSurchargesB)
                    If Wind = 1 Then sve1 = SVE_BASE(MyN, X, Y, ELW, u, DS.StagesR(MyN), TempB, DS.MyWall(Wind), AddWaterAboveY, MyU, MySoils, DS, IncludeFieldSurchargesB)
                Else
                    If Wind = 0 Then sve1 = SVE_BASE(MyN, X, Y, ELW, u, DS.Stages(MyN), TempB, DS.MyWall(Wind), AddWaterAboveY, MyU, MySoils, DS, DS.RT_Wal(Wind))
                    If Wind = 1 Then sve1 = SVE_BASE(MyN, X, Y, ELW, u, DS.StagesR(MyN), TempB, DS.MyWall(Wind), AddWaterAboveY, MyU, MySoils, DS, DS.RT_Wal(Wind))
                End If

            Catch ex As Exception
                ' Any failure while choosing the side or computing the stress yields 0, and slab
                ' stress may still be added to it below.
                sve1 = 0
            End Try
        Else
            ' Same side selection as the branch above, but it uses the caller's boring MyB instead
            ' of a generated one.
            Try
                Dim Wind As Integer = 0
                If DS.UseRightWall = False Then
                Else
                    Dim Rtstart As Double = DS.MyWall(1).X
                    If DS.MyWall(1).WallType = 7 Then
                        Rtstart = DS.RT_Wal(1).x(0)
                    End If
                    If X >= Rtstart Then
                        Wind = 1
                    End If
                End If

                If DS.MyWall(Wind).WallType <> 7 Then
                    If Wind = 0 Then sve1 = SVE_BASE(MyN, X, Y, ELW, u, DS.Stages(MyN), MyB, DS.MyWall(Wind), AddWaterAboveY, MyU, MySoils, DS, IncludeFieldSurchargesB)
                    If Wind = 1 Then sve1 = SVE_BASE(MyN, X, Y, ELW, u, DS.StagesR(MyN), MyB, DS.MyWall(Wind), AddWaterAboveY, MyU, MySoils, DS, IncludeFieldSurchargesB)
                Else
                    If Wind = 0 Then sve1 = SVE_BASE(MyN, X, Y, ELW, u, DS.Stages(MyN), MyB, DS.MyWall(Wind), AddWaterAboveY, MyU, MySoils, DS, DS.RT_Wal(Wind))
                    If Wind = 1 Then sve1 = SVE_BASE(MyN, X, Y, ELW, u, DS.StagesR(MyN), MyB, DS.MyWall(Wind), AddWaterAboveY, MyU, MySoils, DS, DS.RT_Wal(Wind))
                End If

            Catch ex As Exception
                sve1 = 0
            End Try

        End If

        If IncludeSlabsB = True Then
            slabstress = MOD_DesignSections.Slab_VerticalStressAtXZ(MyN, X, Y, DS, tempUserCode)
            sve1 = sve1 + slabstress
        End If

        SVE = sve1
    End Function

    ''' <summary>
    ''' Works in the boring's layer frame, where layer i has top elevation EL(i). It sums layer
    ''' thickness times gt from the top of the boring down to Y, removes the column above the
    ''' surface, reduces the part above GWT by gt - gd, then scales by gconv and subtracts u. Water
    ''' above the surface and field surcharges are added last.
    ''' </summary>
    Public Function SVE_BASE(ByVal MyN As Integer, ByVal X As Double, ByVal Y As Double, ByVal ELW As Double, ByVal u As Double, ByRef MyST As Stage, ByRef MyB As Boring, ByRef MyW As Wall, _
                                    ByVal AddWaterAboveY As Boolean, ByVal MyU As Integer, ByRef MySoils() As Soil, ByRef DS As DesignSection, ByRef IncludeFieldSurchargesB As Boolean) As Double

        'this function returns the vertical effective stress at a given X and Y point

        '1.5.2013
        Dim tempB As Boolean

        Dim i, j, m As Integer
        Dim k As Integer
        Dim n As Integer
        Dim Delta As Double
        Dim GWT As Double '1.7.2009
        Dim WL As Double
        Dim SurfaceY As Double
        Dim Sv As Double
        Dim dh As Double
        Dim Stot As Double
        Dim sw As Double
        Dim MyLayer As Integer
        Dim MyTopLayer As Integer
        Dim MyBottomLayer As Integer
        Dim MyWLlayer As Integer

        Dim t As Double
        Dim InSoil As Boolean
        Dim MyFactor As Double 'locals '10.21.04
        Dim u0 As Double
        Dim dw As Double

        Dim SetSVas0 As Boolean

        Dim gconv As Double = 1000.0
        ' The 1000 default is always replaced by the project's ConvG. It multiplies every layer
        ' term, but u is subtracted unscaled, so u must already be in the scaled units.
        gconv = DS.ProjectInfo.ConvG

        n = MyB.Nlayers

        GWT = ELW
        WL = ELW
        ' Uses the overload without R, so a type-7 wall gets only the merged-polyline logic and
        ' none of the corner points.
        SurfaceY = Y_Surface(MyN, X, MyST, MyW)


        ' For a point at or above the surface, Stot stays 0, so the function returns only the
        ' water and surcharge terms added below.
        If Y >= SurfaceY Then
            SVE_BASE = 0
        Else
            '        '****************SUBMERGED*************************


            If n = 1 Then
                'JUST ONE SOIL
                Stot = ((SurfaceY - Y) * MySoils(MyB.Layers(1)).gt * gconv)
                ' Worked example with one layer: surface 10, Y=4, GWT=7, gt=20, gd=10, gconv=1
                ' gives 6*20 = 120, minus (10-7)*10 = 30, which is 90 before u.
                If GWT < SurfaceY And Y < GWT Then
                    Stot = Stot - ((SurfaceY - GWT) * (MySoils(MyB.Layers(1)).gt - MySoils(MyB.Layers(1)).gd) * gconv)
                End If
                ' With the water table below Y, the whole depth from the surface to Y is reduced
                ' by gt - gd.
                If GWT < Y Then
                    Stot = Stot - ((SurfaceY - Y) * (MySoils(MyB.Layers(1)).gt - MySoils(MyB.Layers(1)).gd) * gconv)
                End If

                Stot = Stot - u


            Else

                Dim MyTopWL As Integer = 1
                Dim ihighTW As Integer = 1
                MyTopLayer = 1
                MyWLlayer = 1
                ' Later thicknesses are EL(i) - EL(i+1), so EL decreases with i and each scan
                ' keeps the deepest layer whose top is above the target. For example, with EL =
                ' 10, 6, 2 and Y=4, MyTopLayer becomes 2.
                For i = 1 To n
                    Dim mytop As Double = MyB.EL(i)
                    If SurfaceY <= mytop Then MyTopWL = i
                    If Y < mytop Then MyTopLayer = i
                    If ELW < mytop Then MyWLlayer = i
                Next

                Dim Stot0 As Double
                '        '------------------stot0 here

                Stot = 0
                ' Continuing the example with gt 18 and 20: full layer 1 gives (10-6)*18 = 72, and
                ' part of layer 2 gives (6-4)*20 = 40, for 112 from the boring top to Y.
                If MyTopLayer > 1 Then
                    ihighTW = MyTopLayer - 1
                    For i = 1 To ihighTW
                        Stot = Stot + ((MyB.EL(i) - MyB.EL(i + 1)) * (MySoils(MyB.Layers(i)).gt)) 'wetted section
                    Next
                    Stot = Stot + ((MyB.EL(MyTopLayer) - Y) * (MySoils(MyB.Layers(MyTopLayer)).gt)) 'wetted section
                Else
                    Stot = Stot + ((MyB.EL(MyTopLayer) - Y) * (MySoils(MyB.Layers(MyTopLayer)).gt)) 'wetted section
                End If
                ' A surface above the boring top is treated as extra layer-1 material.
                If SurfaceY > MyB.EL(1) Then
                    Stot = Stot + ((SurfaceY - MyB.EL(1)) * (MySoils(MyB.Layers(1)).gt))  'dry section
                End If

                'DRY STRESS
                Stot0 = 0
                ' When the surface is below the boring top, the column from the boring top down to
                ' the surface is built the same way and subtracted. With surface 8 in the example:
                ' Stot0 = (10-8)*18 = 36, and 112 - 36 = 76, which equals (8-6)*18 + (6-4)*20.
                If SurfaceY < MyB.EL(1) Then
                    If MyTopWL > 1 Then 'NEW CODE 03.09.2015
                        ihighTW = MyTopWL - 1
                        For i = 1 To ihighTW
                            Stot0 = Stot0 + ((MyB.EL(i) - MyB.EL(i + 1)) * (MySoils(MyB.Layers(i)).gt)) 'wetted section WAS GWT 1.7.2009 changed to well look 2.20.09
                        Next
                        Stot0 = Stot0 + ((MyB.EL(MyTopWL) - SurfaceY) * (MySoils(MyB.Layers(MyTopWL)).gt)) 'wetted section
                    Else
                        Stot0 = Stot0 + ((MyB.EL(MyTopWL) - SurfaceY) * (MySoils(MyB.Layers(MyTopWL)).gt)) 'wetted section
                    End If

                    Stot = Stot - Stot0


                End If

                'SUBMERGED CASE
                Dim SubStot As Double = 0.0
                ' For each layer from 1 through the one holding GWT, delh is the height of that
                ' layer lying above GWT, below the surface and not below Y. That height is reduced
                ' by gt - gd, so material above the water table ends up counted with gd and
                ' material below it with gt.
                If GWT < SurfaceY And Y < SurfaceY Then
                    Dim Sstart As Integer
                    ' Nsoils is the last EL index. A layer at that index has no EL(i+1), so its
                    ' lower bound is only GWT or Y.
                    Dim Nsoils As Integer = MyB.EL.GetUpperBound(0)
                    Sstart = MyWLlayer

                    Dim delh As Double

                    If Sstart = 2 Then
                        Sstart = Sstart
                    End If

                    For i = 1 To Sstart
                        If i < Nsoils Then
                            delh = Min(MyB.EL(i), SurfaceY) - Max(Max(GWT, MyB.EL(i + 1)), Y)
                        Else
                            delh = Min(MyB.EL(i), SurfaceY) - Max(GWT, Y)
                        End If

                        ' Layers lying wholly below GWT or below Y give a negative overlap, which
                        ' is clamped to 0.
                        delh = Max(delh, 0)
                        SubStot = SubStot + (delh * ((MySoils(MyB.Layers(i)).gt) - (MySoils(MyB.Layers(i)).gd)))  'submerged layers

                    Next

                    ' The height of surface above the boring top, added as layer-1 material
                    ' earlier, is reduced here by layer 1's gt - gd.
                    If SurfaceY > MyB.EL(1) Then
                        SubStot = SubStot + ((SurfaceY - MyB.EL(1)) * ((MySoils(MyB.Layers(1)).gt) - (MySoils(MyB.Layers(1)).gd)))
                    End If

                End If

                Stot = Stot - SubStot


                ' The scale is applied once to the whole layer sum, and u is subtracted
                ' afterwards.
                Stot = (Stot * gconv) - u
            End If

        End If


        ' Free water standing above the surface adds (ELW - SurfaceY) times DS.Water(0).g times
        ' gconv, even when the point is above the surface.
        If AddWaterAboveY = True Then
            If ELW > SurfaceY Then
                Stot = Stot + ((ELW - SurfaceY) * DS.Water(0).g * gconv)
            End If
        End If

        Dim SurchA As Double = 0.0
        ' Surcharges are added only when requested and when the section has a surcharge list; they
        ' are evaluated at X only, not at Y.
        If IncludeFieldSurchargesB = True Then
            If DS.Surcharges Is Nothing Then
            Else
                SurchA = QfieldSuchargesAtX(MyN, X, DS.Surcharges)
                Stot = Stot + SurchA
            End If
        End If

        SVE_BASE = Stot 'total vertical stress

    End Function

    ''' <summary>
    ''' Same layer calculation as the other SVE_BASE, but the surface comes from the RT_Wall
    ''' overload of Y_Surface. It adds no field surcharges; instead it adds the wall-section term
    ''' from R when X lies within R's horizontal extent.
    ''' </summary>
    Public Function SVE_BASE(ByVal MyN As Integer, ByVal X As Double, ByVal Y As Double, ByVal ELW As Double, ByVal u As Double, ByRef MyST As Stage, ByRef MyB As Boring, ByRef MyW As Wall, _
                        ByVal AddWaterAboveY As Boolean, ByVal MyU As Integer, ByRef MySoils() As Soil, ByRef DS As DesignSection, ByRef R As RT_Wall) As Double

        'this function returns the vertical effective stress at a given X and Y point

        Dim i, j, m As Integer
        Dim k As Integer
        Dim n As Integer
        Dim Delta As Double
        Dim GWT As Double
        Dim WL As Double
        Dim SurfaceY As Double
        Dim Sv As Double
        Dim dh As Double
        Dim Stot As Double
        Dim sw As Double
        Dim MyLayer As Integer
        Dim MyTopLayer As Integer
        Dim MyBottomLayer As Integer
        Dim MyWLlayer As Integer

        Dim gconv As Double = 1000.0
        gconv = DS.ProjectInfo.ConvG

        Dim t As Double
        Dim InSoil As Boolean
        Dim MyFactor As Double 'locals '10.21.04
        Dim u0 As Double
        Dim dw As Double

        Dim SetSVas0 As Boolean

        n = MyB.Nlayers

        GWT = ELW
        WL = ELW
        ' The R overload adds the wall's corner points to the surface polyline.
        SurfaceY = Y_Surface(MyN, X, MyST, MyW, R)


        If Y >= SurfaceY Then
            SVE_BASE = 0
        Else
            '****************SUBMERGED*************************


            If n = 1 Then
                'JUST ONE SOIL
                Stot = ((SurfaceY - Y) * MySoils(MyB.Layers(1)).gt * gconv)
                If GWT < SurfaceY And Y < GWT Then
                    Stot = Stot - ((SurfaceY - GWT) * (MySoils(MyB.Layers(1)).gt - MySoils(MyB.Layers(1)).gd) * gconv)
                End If
                If GWT < Y Then
                    Stot = Stot - ((SurfaceY - Y) * (MySoils(MyB.Layers(1)).gt - MySoils(MyB.Layers(1)).gd) * gconv)
                End If

                Stot = Stot - u


            Else

                Dim MyTopWL As Integer = 1
                Dim ihighTW As Integer = 1
                MyTopLayer = 1
                MyWLlayer = 1
                For i = 1 To n
                    Dim mytop As Double = MyB.EL(i)
                    If SurfaceY <= mytop Then MyTopWL = i
                    If Y < mytop Then MyTopLayer = i
                    If ELW < mytop Then MyWLlayer = i
                Next

                Dim Stot0 As Double

                '------------------stot0 here

                Stot = 0
                If MyTopLayer > 1 Then
                    ihighTW = MyTopLayer - 1
                    For i = 1 To ihighTW
                        Stot = Stot + ((MyB.EL(i) - MyB.EL(i + 1)) * (MySoils(MyB.Layers(i)).gt)) 'wetted section
                    Next
                    Stot = Stot + ((MyB.EL(MyTopLayer) - Y) * (MySoils(MyB.Layers(MyTopLayer)).gt)) 'wetted section
                Else
                    Stot = Stot + ((MyB.EL(MyTopLayer) - Y) * (MySoils(MyB.Layers(MyTopLayer)).gt)) 'wetted section
                End If
                If SurfaceY > MyB.EL(1) Then
                    Stot = Stot + ((SurfaceY - MyB.EL(1)) * (MySoils(MyB.Layers(1)).gt))  'dry section
                End If

                'DRY STRESS
                Stot0 = 0
                If SurfaceY < MyB.EL(1) Then
                    If MyTopWL > 1 Then 'NEW CODE 03.09.2015
                        ihighTW = MyTopWL - 1
                        For i = 1 To ihighTW
                            Stot0 = Stot0 + ((MyB.EL(i) - MyB.EL(i + 1)) * (MySoils(MyB.Layers(i)).gt)) 'wetted section WAS GWT 1.7.2009 changed to well look 2.20.09
                        Next
                        Stot0 = Stot0 + ((MyB.EL(MyTopWL) - SurfaceY) * (MySoils(MyB.Layers(MyTopWL)).gt)) 'wetted section
                    Else
                        Stot0 = Stot0 + ((MyB.EL(MyTopWL) - SurfaceY) * (MySoils(MyB.Layers(MyTopWL)).gt)) 'wetted section
                    End If

                    Stot = Stot - Stot0
                End If

                'SUBMERGED CASE
                Dim SubStot As Double = 0.0
                If GWT < SurfaceY And Y < SurfaceY Then
                    Dim Sstart As Integer
                    Dim Nsoils As Integer = MyB.EL.GetUpperBound(0)
                    Sstart = MyWLlayer

                    Dim delh As Double

                    If Sstart = 2 Then
                        Sstart = Sstart
                    End If

                    For i = 1 To Sstart
                        If i < Nsoils Then
                            delh = Min(MyB.EL(i), SurfaceY) - Max(Max(GWT, MyB.EL(i + 1)), Y)
                        Else
                            delh = Min(MyB.EL(i), SurfaceY) - Max(GWT, Y)
                        End If

                        delh = Max(delh, 0)
                        SubStot = SubStot + (delh * ((MySoils(MyB.Layers(i)).gt) - (MySoils(MyB.Layers(i)).gd)))  'submerged layers

                    Next

                    If SurfaceY > MyB.EL(1) Then
                        SubStot = SubStot + ((SurfaceY - MyB.EL(1)) * ((MySoils(MyB.Layers(1)).gt) - (MySoils(MyB.Layers(1)).gd)))
                    End If

                End If

                Stot = Stot - SubStot

                ' The scale is applied once to the whole layer sum, and u is subtracted
                ' afterwards, as in the other overload.
                Stot = (Stot * gconv) - u
            End If

        End If


        'NEW CODE
        If AddWaterAboveY = True Then
            If ELW > SurfaceY Then
                Stot = Stot + ((ELW - SurfaceY) * DS.Water(0).g * gconv)
            End If
        End If

        'ADDED 4.10.2018
        'NETWORK NAIL STRESS
        Dim siteNAIL As Double = 0.0
        ' MyTA and MyTB become the largest and smallest X of R's points. For example, x = 2, 5, 5,
        ' 3 gives the range 2 to 5.
        Dim MyTA As Double = R.x(0)
        Dim MyTB As Double = R.x(0)
        For i = 0 To R.x.GetUpperBound(0)
            MyTA = Max(MyTA, R.x(i))
            MyTB = Min(MyTB, R.x(i))
        Next
        If X >= MyTB And X <= MyTA Then 'check only for this specific wall!

            ' The section term is computed only inside that range, and it is added after the water
            ' term.
            siteNAIL = MOD_RT_WALL.RT_Wall_SectionW_NET(R, MyW.gConc, X, True, MyN, Y, ELW, 0, MyST, MyB, MyW, True, MyU, MySoils, DS)
            Stot = Stot + siteNAIL
        End If
        'END OF 4.10.2018
        SVE_BASE = Stot 'total vertical stress

    End Function

    ''' <summary>
    ''' In custom-line mode, TempB is handed to GenerateEquivalentBoringAtX for this X and replaces
    ''' MyB; otherwise MyB is passed through to SoilAt_XYZ_BASE along with DS.
    ''' </summary>
    Public Function SoilAt_XYZ(ByRef MyN As Integer, ByRef X As Double, ByRef Z As Double,
                               ByRef DS As DesignSection, ByRef MyB As Boring, ByRef MySoils() As Soil,
                               ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef UseRadians As Boolean,
                               ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean, ByRef ForceNailMassParametersB As Boolean) As Soil
        'November 2021 - POSSIBLE NEW METHOD FOR MULTIPLE LAYER LINES
        Dim FoundSoil As Soil
        Dim TempB As Boring

        If UseCustomLineMode = False Then
            FoundSoil = SoilAt_XYZ_BASE(MyN, X, Z, DS, MyB, MySoils, tempUserCode, UseRadians, UseSlopeCodeB, ForceNailMassParametersB)
        Else
            DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, X, DS, TempB, MySoils)
            FoundSoil = SoilAt_XYZ_BASE(MyN, X, Z, DS, TempB, MySoils, tempUserCode, UseRadians, UseSlopeCodeB, ForceNailMassParametersB)

        End If


        Return FoundSoil

    End Function
    ''' <summary>
    ''' sr is fixed at 0, so this overload always passes the first entry of DS.SlopeSR to
    ''' SoilAt_XYZ_BASE, along with the stage and wall.
    ''' </summary>
    Public Function SoilAt_XYZ(ByVal MyN As Integer, ByVal X As Double, ByVal Z As Double, ByRef MyST As Stage, ByRef MyB As Boring, _
                ByRef MyW As Wall, ByRef MySoils() As Soil, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, _
                    ByRef UseRadians As Boolean, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean,
                                                            ByRef UseSlopeCodeB As Boolean,
                                                                  ByRef ForceNailMassParametersB As Boolean) As Soil

        'Generalized representation of this function

        Dim sr As Integer = 0 '3.3.2022
        Dim FoundSoil As Soil
        Dim TempBoring As Boring

        ' The boring choice follows the same rule as the other overload: MyB unless custom-line
        ' mode regenerates one at X.
        If UseCustomLineMode = False Then
            FoundSoil = SoilAt_XYZ_BASE(MyN, X, Z, MyST, MyB, MyW, MySoils, tempUserCode, UseRadians, UseSlopeCodeB, DS.SlopeSR(sr))
        Else
            DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, X, DS, TempBoring, MySoils)
            FoundSoil = SoilAt_XYZ_BASE(MyN, X, Z, MyST, TempBoring, MyW, MySoils, tempUserCode, UseRadians, UseSlopeCodeB, DS.SlopeSR(sr))

        End If

        Return FoundSoil

    End Function


    ''' <summary>
    ''' The -1 initial value is always replaced by LayerAt_XYZ_BASE's result.
    ''' </summary>
    Public Function LayerAt_XYZ(ByVal MyN As Integer, ByVal X As Double, ByVal Z As Double,
                                    ByRef MyST As Stage, ByRef MyB As Boring, ByRef MyW As Wall,
                                   ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean) As Integer

        'NOVEMBER 2021 - possible new method solution
        Dim MyLayer As Integer = -1
        Dim TempBoring As Boring

        If UseCustomLineMode = False Then
            MyLayer = LayerAt_XYZ_BASE(MyN, X, Z, MyST, MyB, MyW)
        Else
            ' Unlike SoilAt_XYZ, the soil list handed to the boring generator is MODsoils.Soils,
            ' not a parameter.
            DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, X, DS, TempBoring, MODsoils.Soils)
            MyLayer = LayerAt_XYZ_BASE(MyN, X, Z, MyST, TempBoring, MyW)
        End If

        Return MyLayer

    End Function


End Module
