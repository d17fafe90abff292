' Hit-tests a cursor position, in section coordinates, against the objects drawn for a design
' section: prescribed loads, walls and wall elements, borings, supports, surcharges, line and
' moment loads, groundwater, footings, buildings, surface vertices and single points. Most
' collection functions scan in index order and return the first matching index, or -1 when nothing
' matches. DetectFootings and DetectBuildings instead gather every match into the caller's array
' and return whether any was found. Each collection function hands its items to a per-item test
' that checks a rectangle, a band around a line or a square around a point, reading
' stage-dependent heights at the given stage. Many pick sizes are 6 divided by the smaller drawing
' scale, so the pick area shrinks as the scales grow.
Imports System.Math
Partial Module MOD_DetectItems
''' <summary>
''' Returns the index of the first prescribed load that Detect_Prescribed reports under (X, Z), or
''' -1 when none does or the array cannot be read.
''' </summary>
Function DetectPrescribedLoads(ByVal P() As MOD_PrescribedConditions.PrescribedLoad, ByVal X As Double, ByVal Z As Double, ByRef MyInfo As MODprojectInfo.ProjectInformation) As Integer
        Dim i As Integer, ub As Integer, Detected As Boolean
        Detected = False
        DetectPrescribedLoads = -1
        Try

            ub = P.GetUpperBound(0)
            For i = 0 To ub
                Detected = MOD_PrescribedConditions.Detect_Prescribed(X, Z, P(i), MyInfo)
                If Detected = True Then
                    DetectPrescribedLoads = i
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Returns the wall index, not the element index, even when the hit is on one of the wall's
    ''' elements; the first wall in index order that matches wins.
    ''' </summary>
    Function DetectWall(ByRef DS As MOD_DesignSections.DesignSection, ByRef Xcur As Double, ByRef Zcur As Double, ByRef IncludeWallElementsB As Boolean, ByRef IncludeOnlyActiveElementsB As Boolean, ByRef MyN As Integer) As Integer
        Dim ub As Integer, i As Integer, j As Integer
        ub = DS.MyWall.GetUpperBound(0)
        DetectWall = -1
        Dim Detected As Boolean
        For i = 0 To ub
            If DS.MyWall(i).WallType <> ModMain.WallType.RETAINING_WALL Then

                ' A width below 0.5 is widened to 0.5 so thin walls stay pickable: W = 0.2 at X =
                ' 10 tests X from 10 to 10.5, and Z from Top - L up to Top.
                If Xcur >= DS.MyWall(i).X And Xcur <= DS.MyWall(i).X + Max(DS.MyWall(i).W, 0.5) Then
                    If Zcur <= DS.MyWall(i).Top And Zcur >= DS.MyWall(i).Top - DS.MyWall(i).L Then
                        DetectWall = i
                        Exit For
                    End If
                End If
                Try
                    If IncludeWallElementsB Then
                        For j = 0 To DS.WallElements.GetUpperBound(0)

                            ' With IncludeOnlyActiveElementsB set, elements that are inactive at
                            ' stage MyN are skipped before any of their geometry is read.
                            If IncludeOnlyActiveElementsB = True And DS.WallElements(j).IsActive(MyN) = False Then
                                Continue For
                            End If

                            If DS.WallElements(j).WallIndex = i Then

                                ' Element width comes from the wall section chosen for stage MyN,
                                ' with the same 0.5 minimum; the vertical range is the element's
                                ' own Bottom to Top.
                                If Xcur >= DS.WallElements(j).X And Xcur <= DS.WallElements(j).X + Max(WallSections(DS.WallElements(j).WallProperty(MyN)).W, 0.5) Then
                                    If Zcur <= DS.WallElements(j).Top And Zcur >= DS.WallElements(j).Bottom Then
                                        DetectWall = i
                                        Exit Function
                                    End If
                                End If
                            End If
                        Next
                    End If
                Catch ex As Exception

                End Try
            ElseIf DS.MyWall(i).WallType = ModMain.WallType.RETAINING_WALL Then
                ' Retaining walls use their own shape test on RT_Wal, whose entries share their
                ' index with MyWall.
                Detected = MOD_RT_WALL.Detect_RT_Wall(DS.RT_Wal(i), Xcur, Zcur)
                If Detected = True Then
                    DetectWall = i
                    Exit For
                End If

            End If

        Next

    End Function
    ''' <summary>
    ''' Borings are scanned from index 1. The pick band starts at the boring's X and is 10 / ScaleX
    ''' wide, so ScaleX = 20 gives 0.5, and it runs from the graph's Ymin up to EL(1).
    ''' </summary>
    Function DetectBorings(ByRef B() As Boring, ByRef GLXY As MODgraphs.GraphSetting, ByRef Xcur As Double, ByRef Zcur As Double) As Integer
        Dim ub As Integer, i As Integer
        ub = Borings.GetUpperBound(0)
        DetectBorings = -1
        For i = 1 To ub
            If Xcur >= B(i).X And Xcur <= B(i).X + 10 / GLXY.ScaleX Then

                If Zcur <= B(i).EL(1) And Zcur >= GLXY.Ymin Then
                    DetectBorings = i
                    Exit For
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Each support is treated as a segment ending at its (X, Z) and reaching back along its Angle
    ''' by Lfix + Lfree. The cursor hits when it lies within a vertical band around that segment,
    ''' and near-vertical struts get a box test instead. Returns -1 when Supports cannot be read.
    ''' </summary>
    Function DetectSupport(ByRef DS As MOD_DesignSections.DesignSection, ByRef GLXY As MODgraphs.GraphSetting, ByRef Xcur As Double, ByRef Zcur As Double) As Integer
        Dim i As Integer, ub As Integer, Detected As Boolean, Tolerance As Double = 12
        Dim TanA As Double, Xa As Double, Za As Double, k As Double, MIDZ As Double, XA1 As Double, XB1 As Double
        Dim ZA1 As Double, Xb As Double, Zb As Double, ZB1 As Double

        Dim X1 As Double
        Dim x2 As Double
        Dim z1 As Double
        Dim z2 As Double
        DetectSupport = -1
        Dim Lfix As Double
        Try
            ub = DS.Supports.GetUpperBound(0)

        Catch ex As Exception
            Exit Function
        End Try

        Dim Tolerance1 As Double = 0.5
        If DS.MyInfo.UnitSystem = UnitsType.EnglishUnits Then
            Tolerance1 = 0.15

            ' Tolerance is used only as the divisor in the strut width below.
            Tolerance = 100
        End If
        Dim ScaleX As Double = GLXY.ScaleX
        Dim ScaleY As Double = GLXY.ScaleY
        For i = 0 To ub
            ' TanA holds the angle in radians, not a tangent.
            TanA = DS.Supports(i).Angle * Math.PI / 180
            Lfix = DS.Supports(i).Lfix + DS.Supports(i).Lfree


            x2 = DS.Supports(i).X
            z2 = DS.Supports(i).Z
            ' Example: X = 5, Z = 0, Angle = 0 and a length of 10 put the far end at (-5, 0).
            X1 = x2 - Lfix * Cos(TanA)
            z1 = z2 - Lfix * Sin(TanA)
            ' A half-band of 0.5 stays in force for any support that the Select below does not
            ' change.
            Tolerance1 = 0.5

            Select Case DS.Supports(i).Type
                Case ModMain.SupportType.STRUT
                    If DS.Supports(i).Angle >= 60 And DS.Supports(i).Angle <= 120 Then
                        X1 = X1
                        x2 = x2
                        ' Near-vertical struts get a horizontal half-width from the strut's D: at
                        ' 90 degrees with D = 24 and Tolerance = 12, Tolerance1 = 1.
                        Tolerance1 = Sin(TanA) * Struts(DS.Supports(i).Index).D / (2 * Tolerance)
                        If DS.Supports(i).Angle >= 80 And DS.Supports(i).Angle <= 110 Then
                            ' Between 80 and 110 degrees the segment covers almost no X range, so
                            ' it is tested as a box; struts between 60 and 80 or between 110 and
                            ' 120 degrees fall through to the line test with this Tolerance1.
                            If Zcur <= Max(z1, z2) And Zcur >= Min(z1, z2) Then
                                If Xcur >= Min(X1, x2) - Tolerance1 And Xcur <= Max(X1, x2) + Tolerance1 Then
                                    DetectSupport = i
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                Case ModMain.SupportType.TIEBACK
                    ' Tiebacks keep the angled segment but use a vertical half-band of 4 / ScaleY.
                    Tolerance1 = 4 / ScaleY
                Case ModMain.SupportType.TIEROD
                    ' Tie rods and deadman anchors replace the X range with a fixed span around
                    ' the support's X, while z1 and z2 still come from the angled segment.
                    X1 = DS.Supports(i).X - 7.5 / ScaleX
                    x2 = DS.Supports(i).X + 7.5 / ScaleX
                    Tolerance1 = 7.5 / ScaleY
                Case ModMain.SupportType.DEADMAN_ANCHOR
                    X1 = DS.Supports(i).X - 4 / ScaleX
                    x2 = DS.Supports(i).X + 7.5 / ScaleX
                    Tolerance1 = 7.5 / ScaleY
            End Select

            ' must be careful as a support line could be a point
            If x2 < X1 Then
                XB1 = X1 : ZB1 = z1
                X1 = x2 : z1 = z2
                x2 = XB1 : z2 = ZB1
            End If

            If Xcur >= X1 And Xcur <= x2 Then
                k = 0
                ' A zero-width segment keeps slope 0, so MIDZ is z1 and the test becomes a band
                ' around that end.
                If X1 <> x2 Then
                    k = (z2 - z1) / (x2 - X1)
                End If
                ' Example: ends (0, 0) and (10, -5) with Xcur = 4 give k = -0.5 and MIDZ = -2, so
                ' Zcur from -2.5 to -1.5 hits when Tolerance1 = 0.5.
                MIDZ = z1 + k * (Xcur - X1)
                If Zcur <= MIDZ + Tolerance1 And Zcur >= MIDZ - Tolerance1 Then
                    DetectSupport = i
                    Exit For
                End If
            End If

        Next

    End Function
    ''' <summary>
    ''' Each surcharge goes to the test for its kind; one flagged as both surface and on-wall is
    ''' tried against both, and the first index that hits is returned.
    ''' </summary>
    Function DetectSurcharges(ByRef DS As MOD_DesignSections.DesignSection, ByRef MyN As Integer, ByRef Xcur As Double, ByRef Zcur As Double) As Integer
        Dim ub As Integer, i As Integer
        DetectSurcharges = -1
        Try
            ub = DS.Surcharges.GetUpperBound(0)
            Dim Detected As Boolean
            For i = 0 To ub
                If DS.Surcharges(i).IsSurface Then
                    Detected = DetectSurfaceSurcharge(DS.Surcharges(i), MyN, Xcur, Zcur, DS)
                    If Detected Then
                        DetectSurcharges = i
                        Exit For
                    End If
                End If
                If DS.Surcharges(i).IsOnWall Then
                    Detected = DetectWallSurcharge(DS.Surcharges(i), MyN, Xcur, Zcur, DS)
                    If Detected Then
                        DetectSurcharges = i
                        Exit For
                    End If
                End If
                If DS.Surcharges(i).IsOnWall = False And DS.Surcharges(i).IsSurface = False Then
                    Detected = DetectSurcharge(DS.Surcharges(i), MyN, Xcur, Zcur, DS)

                    If Detected Then
                        DetectSurcharges = i
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Returns the first line load whose marker square at stage MyN contains the cursor, or -1.
    ''' </summary>
    Function DetectLineLoads(ByRef DS As MOD_DesignSections.DesignSection, ByRef MyN As Integer, ByRef Xcur As Double, ByRef Zcur As Double) As Integer
        Dim ub As Integer, i As Integer
        DetectLineLoads = -1

        Try
            ub = DS.LineLoads.GetUpperBound(0)
            Dim Detected As Boolean
            For i = 0 To ub
                Detected = DetectLineLoad(DS.LineLoads(i), MyN, Xcur, Zcur, DS)
                If Detected Then
                    DetectLineLoads = i
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Groundwater lines are tested against the section's first wall only.
    ''' </summary>
    Function DetectWater(ByRef DS As MOD_DesignSections.DesignSection, ByRef MyN As Integer, ByRef Xcur As Double, ByRef Zcur As Double) As Integer
        Dim ub As Integer, i As Integer
        DetectWater = -1
        Try
            ub = DS.Water.GetUpperBound(0)
            Dim Detected As Boolean
            For i = 0 To ub
                Detected = DetectGroundWater(DS.Water(i), DS.MyWall(0), MyN, Xcur, Zcur, DS)
                If Detected Then
                    DetectWater = i
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Collects every matching footing index into FACT, starting at FACT(0) and growing it by one
    ''' per hit. FACT is left as passed when nothing hits, and the result tells whether anything was
    ''' added.
    ''' </summary>
    Function DetectFootings(ByRef FACT() As Integer, ByRef MyN As Integer, ByRef Xcur As Double, ByRef Zcur As Double, ByRef DS As MOD_DesignSections.DesignSection) As Boolean
        Dim ub As Integer, i As Integer, Detected As Boolean = False, XCul As Boolean = False, FootingIndex As Integer = -1
        DetectFootings = False
        Try
            ub = Footings.GetUpperBound(0)

            Dim Yb1 As Double, Yb2 As Double, MyT As Double
            For i = 0 To ub
                ' Yb1 and Yb2 bound the footing along Y at 1.5 times its rotated half-size: y =
                ' 10, By = 2, Bx = 0 and THETA = 0 give 8.5 to 11.5.
                MyT = Footings(i).THETA * Math.PI / 180
                Yb1 = Footings(i).y - 1.5 * (Footings(i).By * 0.5 * Math.Cos(MyT) + Footings(i).Bx * 0.5 * Math.Sin(MyT))
                Yb2 = Footings(i).y + 1.5 * (Footings(i).By * 0.5 * Math.Cos(MyT) + Footings(i).Bx * 0.5 * Math.Sin(MyT))
                ' Footings whose band lies wholly on one side of the first wall's Y are skipped,
                ' so only footings crossed by that plane are tested; in the example above, a wall
                ' Y of 12 skips the footing.
                If Yb1 < DS.MyWall(0).Y And Yb2 < DS.MyWall(0).Y Then Continue For
                If Yb1 > DS.MyWall(0).Y And Yb2 > DS.MyWall(0).Y Then Continue For
                XCul = DetectFooting(Footings(i), MyN, Xcur, Zcur, DS)
                If XCul Then
                    FootingIndex = FootingIndex + 1
                    ReDim Preserve FACT(FootingIndex)
                    FACT(FootingIndex) = i
                End If
            Next
        Catch ex As Exception

        End Try
        If FootingIndex >= 0 Then Detected = True
        DetectFootings = Detected


    End Function
    ''' <summary>
    ''' Two rectangles are tried at stage MyStage, and either one is a hit. The first is Bx wide and
    ''' rises T above F.z. The second has a half-width of MyTol (1 in SI, 0.5 otherwise) and rises L
    ''' above F.z.
    ''' </summary>
    Function DetectFooting(ByVal F As MOD_Footings.Footing, ByVal MyStage As Integer, ByVal X As Double, ByVal Y As Double, ByRef DS As MOD_DesignSections.DesignSection) As Boolean
        Dim xmin As Double, xmax As Double, ymin As Double, Ymax As Double, MyTol As Double
        If DS.MyInfo.UnitSystem = ModMain.UnitsType.SIunits Then
            MyTol = 1
        Else
            MyTol = 0.5
        End If
        Dim Detected As Boolean = False


        xmin = F.x - F.Bx / 2
        xmax = F.x + F.Bx / 2
        Ymax = F.z(MyStage) + F.T
        ymin = F.z(MyStage)

        If X >= xmin And X <= xmax Then
            If Y >= ymin And Y <= Ymax Then
                Detected = True
                Return Detected
            End If
        End If

        xmin = F.x - MyTol
        xmax = F.x + MyTol
        Ymax = F.z(MyStage) + F.L
        ymin = F.z(MyStage)

        If X >= xmin And X <= xmax Then
            If Y >= ymin And Y <= Ymax Then
                Detected = True
            End If
        End If

        Return Detected
    End Function
    ''' <summary>
    ''' Tests a surcharge lying on the ground surface: its two ends, plus the stage's surface points
    ''' between them, form a polyline, and the cursor hits when it is within 1 of that polyline at
    ''' X.
    ''' </summary>
    Function DetectSurfaceSurcharge(ByVal MySU As Surcharge, ByVal MyStage As Integer, ByVal X As Double, ByVal Y As Double, ByRef DS As MOD_DesignSections.DesignSection) As Boolean
        Dim TMPint As Integer, TMPINT2 As Double, Xl As Double, Zl As Double, UB As Integer, k As Integer
        Dim DeltaX As Double, DeltaZ As Double, STminiDX As Double, SlopeUP As Double, MyTolerance As Double
        Dim AddElement As Boolean = False, SlpeDwn As Double, XcurD As Double, ZCURD As Double
        DetectSurfaceSurcharge = False
        MyTolerance = 1
        STminiDX = 1
        Dim MyC As Integer = 20
        Dim N1 As Integer = 8
        Dim Detected As Boolean = False
        Dim iCounter As Integer = 0
        Dim XcurU As Double, ZCURU As Double
        If MySU.IsSurface Then
            ' Equal end X values would leave an empty range, so X(0) is moved left by STminiDX for
            ' the test and moved back before returning.
            If MySU.X(0) = MySU.X(1) Then
                MySU.X(0) = MySU.X(1) - STminiDX
                AddElement = True
            End If

            If MySU.X(0) <= X And MySU.X(1) >= X Then
                Dim TMPSTX(0) As Double
                Dim TMPSTZ(0) As Double
                TMPSTX(0) = MySU.X(0)
                TMPSTZ(0) = MySU.Z(0, MyStage)
                ' IsAtLeft chooses SurfaceL or SurfaceR; points 0 to UB - 1 whose X lies inside
                ' the surcharge are inserted, in array order, between the two ends.
                If MySU.IsAtLeft Then
                    UB = DS.Stages(MyStage).SurfaceL.GetUpperBound(0)

                    For TMPint = 0 To UB - 1
                        XcurU = DS.Stages(MyStage).SurfaceL(TMPint).X
                        ZCURU = DS.Stages(MyStage).SurfaceL(TMPint).Y
                        If XcurU >= MySU.X(0) And XcurU <= MySU.X(1) Then
                            iCounter += 1
                            ReDim Preserve TMPSTX(iCounter), TMPSTZ(iCounter)
                            TMPSTX(iCounter) = XcurU
                            TMPSTZ(iCounter) = ZCURU
                        End If
                    Next
                Else
                    UB = DS.Stages(MyStage).SurfaceR.GetUpperBound(0)
                    For TMPint = 0 To UB - 1
                        XcurU = DS.Stages(MyStage).SurfaceR(TMPint).X
                        ZCURU = DS.Stages(MyStage).SurfaceR(TMPint).Y
                        If XcurU >= MySU.X(0) And XcurU <= MySU.X(1) Then
                            iCounter += 1
                            ReDim Preserve TMPSTX(iCounter), TMPSTZ(iCounter)
                            TMPSTX(iCounter) = XcurU
                            TMPSTZ(iCounter) = ZCURU
                        End If
                    Next
                End If
                iCounter += 1
                ReDim Preserve TMPSTX(iCounter), TMPSTZ(iCounter)
                TMPSTX(iCounter) = MySU.X(1)
                TMPSTZ(iCounter) = MySU.Z(1, MyStage)
                ' The line through each consecutive pair is evaluated at X, and equal X values
                ' give slope 0. Example: (0, 10) and (4, 8) at X = 2 give 9, so Y from 8 to 10
                ' hits.
                For TMPint = 0 To iCounter - 1
                    Try
                        If TMPSTX(TMPint + 1) <> TMPSTX(TMPint) Then
                            SlopeUP = (TMPSTZ(TMPint + 1) - TMPSTZ(TMPint)) / (TMPSTX(TMPint + 1) - TMPSTX(TMPint))
                        Else
                            SlopeUP = 0
                        End If
                    Catch ex As Exception
                        SlopeUP = 0
                    End Try
                    TMPINT2 = TMPSTZ(TMPint) + SlopeUP * (X - TMPSTX(TMPint))
                    If Y <= TMPINT2 + MyTolerance And Y >= TMPINT2 - MyTolerance Then
                        Detected = True
                        Exit For
                    End If
                Next

            End If
        End If

        If AddElement Then
            MySU.X(0) += STminiDX
        End If
        Return Detected

    End Function

    ''' <summary>
    ''' Tests a surcharge that is neither on the surface nor on a wall, as one straight segment
    ''' between its two ends at stage MyStage.
    ''' </summary>
    Function DetectSurcharge(ByVal MySU As Surcharge, ByVal MyStage As Integer, ByVal X As Double, ByVal Y As Double, ByRef DS As MOD_DesignSections.DesignSection) As Boolean
        Dim TMPint As Integer, Xl As Double, Zl As Double, UB As Integer, k As Integer
        Dim DeltaX As Double, DeltaZ As Double, MyTolerance As Double
        Dim AddElement As Boolean = False, SlopeDwn As Double, XcurD As Double, ZCURD As Double
        Dim MyC As Integer = 20
        Dim N1 As Integer = 8

        MyTolerance = 1
        ' The band is 1 in SI and 0.3 in English units.
        If DS.MyInfo.UnitSystem = UnitsType.EnglishUnits Then MyTolerance = 0.3
        Dim Detected As Boolean = False
        Dim iCounter As Integer = 0


        If MySU.IsSurface = False Then
            If MySU.IsOnWall = False Then
                If MySU.X(0) <= X And MySU.X(1) >= X Then
                    Dim TMPSTX(1) As Double
                    Dim TMPSTZ(1) As Double
                    TMPSTX(0) = MySU.X(0)
                    TMPSTZ(0) = MySU.Z(0, MyStage)
                    TMPSTX(1) = MySU.X(1)
                    TMPSTZ(1) = MySU.Z(1, MyStage)
                    TMPint = 0
                    Try
                        SlopeDwn = (TMPSTZ(TMPint + 1) - TMPSTZ(TMPint)) / (TMPSTX(TMPint + 1) - TMPSTX(TMPint))
                    Catch ex As Exception
                        SlopeDwn = 0
                    End Try

                    ' Example: ends (0, 10) and (10, 5) with X = 4 give a slope of -0.5 and ZCURD
                    ' = 8, so in SI a Y from 7 to 9 hits.
                    ZCURD = TMPSTZ(TMPint) + SlopeDwn * (X - TMPSTX(TMPint))
                    If Y <= ZCURD + MyTolerance And Y >= ZCURD - MyTolerance Then
                        Detected = True
                    Else

                    End If


                Else

                End If
            Else
            End If
        Else


        End If

        Return Detected
    End Function
    Function DetectWallSurcharge(ByVal MySU As Surcharge, ByVal MyStage As Integer, ByVal X As Double, ByVal Y As Double, ByRef DS As MOD_DesignSections.DesignSection) As Boolean
        ' WALL SURCHARGES ARE DEFINED BY A Vertical LINE AT the left side
        Dim TMPint As Integer, Xl As Double, Zl As Double, UB As Integer, k As Integer
        Dim DeltaX As Double, DeltaZ As Double, MyTolerance As Double
        Dim AddElement As Boolean = False, SlopeDwn As Double, XcurD As Double, ZCURD As Double
        Dim MyC As Integer = 20
        Dim N1 As Integer = 8

        MyTolerance = 1
        If DS.MyInfo.UnitSystem = UnitsType.EnglishUnits Then MyTolerance = 0.3
        Dim Detected As Boolean = False
        Dim iCounter As Integer = 0
        Dim XcurU As Double, ZCURU As Double

        If MySU.IsOnWall Then

            ' The horizontal test uses X(0) alone, within MyTolerance on either side.
            If MySU.X(0) <= X + MyTolerance And MySU.X(0) >= X - MyTolerance Then
                Dim TMPSTX(0) As Double
                Dim TMPSTZ(0) As Double
                TMPSTX(0) = MySU.X(0)
                TMPSTZ(0) = MySU.Z(0, MyStage)
                iCounter += 1
                ReDim Preserve TMPSTX(iCounter), TMPSTZ(iCounter)
                TMPSTX(iCounter) = MySU.X(1)
                TMPSTZ(iCounter) = MySU.Z(1, MyStage)

                ' Z(0) has to be the upper end: if it lies below Z(1), no Y passes.
                If Y <= MySU.Z(0, MyStage) And Y >= MySU.Z(1, MyStage) Then
                    Detected = True
                Else

                End If


            Else

            End If
        Else

        End If

        Return Detected
    End Function
    ' LINE LOAD DETECTION FUNCTION
    Function DetectLineLoad(ByVal MyL As LineLoad, ByRef MyStage As Integer, ByVal X As Double, ByVal Y As Double, ByRef DS As MOD_DesignSections.DesignSection) As Boolean
        Dim MYVAR As Double
        ' The pick half-size is 6 divided by the smaller of the two scales, with that scale
        ' floored at 1: ScaleX = 20 and ScaleY = 30 give 0.3, and scales under 1 give 6. The point
        ' tests further down compute the same value.
        MYVAR = 6 / Max(Min(DS.GlobalXY.ScaleY, DS.GlobalXY.ScaleX), 1)
        DetectLineLoad = False

        Dim X1 As Double, x2 As Double, Z1 As Double, z2 As Double

        ' The marker is a square around X and the stage's Z, so the same load is picked at
        ' different heights in different stages.
        Z1 = MyL.Z(MyStage)
        X1 = MyL.X

        If X <= X1 + MYVAR And X >= X1 - MYVAR Then
            If Y >= Z1 - MYVAR And Y <= Z1 + MYVAR Then
                DetectLineLoad = True
            End If
        End If


    End Function
    ''' <summary>
    ''' Returns the first left-surface vertex of the stage lying within the shared half-size in both
    ''' X and Y, or -1; DetectStagePointR does the same for SurfaceR.
    ''' </summary>
    Public Function DetectStagePointL(ByVal MyST As Stage, ByVal X As Double, ByVal Y As Double, ByRef DS As MOD_DesignSections.DesignSection) As Integer
        Dim MYVAR As Double = 1
        MYVAR = 6 / Max(Min(DS.GlobalXY.ScaleY, DS.GlobalXY.ScaleX), 1)
        DetectStagePointL = -1
        Dim ub As Integer
        ub = MyST.SurfaceL.GetUpperBound(0)
        For i = 0 To ub
            If Y >= MyST.SurfaceL(i).Y - MYVAR And Y <= MyST.SurfaceL(i).Y + MYVAR Then
                If X >= MyST.SurfaceL(i).X - MYVAR And X <= MyST.SurfaceL(i).X + MYVAR Then
                    DetectStagePointL = i
                    Exit For
                End If
            End If
        Next

    End Function
    Public Function DetectStagePointR(ByVal MyST As Stage, ByVal X As Double, ByVal Y As Double, ByRef DS As MOD_DesignSections.DesignSection) As Integer
        Dim MYVAR As Double = 1
        MYVAR = 6 / Max(Min(DS.GlobalXY.ScaleY, DS.GlobalXY.ScaleX), 1)
        DetectStagePointR = -1
        Dim ub As Integer
        ub = MyST.SurfaceR.GetUpperBound(0)
        For i = 0 To ub
            If Y >= MyST.SurfaceR(i).Y - MYVAR And Y <= MyST.SurfaceR(i).Y + MYVAR Then
                If X >= MyST.SurfaceR(i).X - MYVAR And X <= MyST.SurfaceR(i).X + MYVAR Then
                    DetectStagePointR = i
                    Exit For
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Left of the wall's X the water level Z(MyN) is tested, and right of X + W the level
    ''' Zexc(MyN); a cursor within the wall's width never hits.
    ''' </summary>
    Function DetectGroundWater(ByVal MyW As MODwater.GroundWater, ByVal MyWL As Wall, ByVal MyN As Integer, ByVal X As Double, ByVal Y As Double, ByRef DS As MOD_DesignSections.DesignSection) As Boolean
        Dim MYVAR As Double = 1
        MYVAR = 6 / Max(Min(DS.GlobalXY.ScaleY, DS.GlobalXY.ScaleX), 1)
        DetectGroundWater = False

        If X < MyWL.X And Y <= MyW.Z(MyN) + MYVAR And Y >= MyW.Z(MyN) - MYVAR Then
            DetectGroundWater = True
        Else
            If X > MyWL.X + MyWL.W And Y <= MyW.Zexc(MyN) + MYVAR And Y >= MyW.Zexc(MyN) - MYVAR Then
                DetectGroundWater = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Y is the section's position across the plane. The building is tested only when its widened Y
    ''' band straddles that position, and then by a rectangle in X and Z.
    ''' </summary>
    Function DetectBuilding(ByRef B As MOD_Buildings.Building, ByRef MyN As Integer, ByRef X As Double, ByRef Z As Double, ByRef Y As Double) As Boolean


        Dim Xa As Double, Xb As Double, ZA As Double, ZB As Double, MyT As Double, Ym1 As Double, Ym2 As Double
        DetectBuilding = False
        Xa = B.X0 - B.Xwidth
        ZA = B.GradeEL - B.Hb
        ZB = B.GradeEL + B.H
        Xb = B.X0

        MyT = B.THETA * Math.PI / 180
        ' Example: Y0 = 0, Xwidth = 4 and THETA = 0 give a band from -5 to 5.
        Ym1 = B.Y0 - 1.25 * (B.Xwidth * Math.Sin(MyT) + B.Xwidth * Math.Cos(MyT))
        Ym2 = B.Y0 + 1.25 * (B.Xwidth * Math.Sin(MyT) + B.Xwidth * Math.Cos(MyT))
        If Ym1 < Y And Ym2 < Y Then Exit Function
        If Ym1 > Y And Ym2 > Y Then Exit Function

        ' The X range runs from X0 - Xwidth to X0, and Z runs from GradeEL - Hb to GradeEL + H.
        If X >= Xa And X <= Xb Then
            If Z >= ZA And Z <= ZB Then
                DetectBuilding = True
            End If
        End If


    End Function
    ''' <summary>
    ''' Like DetectFootings, every hit index goes into L starting at L(0), growing it by one per
    ''' hit, and L stays as passed when nothing hits.
    ''' </summary>
    Function DetectBuildings(ByRef MyN As Integer, ByRef B() As MOD_Buildings.Building, ByRef X As Double, ByRef Z As Double, ByRef L() As Integer, ByRef Ysection As Double) As Boolean
        DetectBuildings = False
        Dim i As Integer, ub As Integer = B.GetUpperBound(0), Detected As Boolean, BuildingIndex As Integer = -1
        For i = 0 To ub
            Detected = DetectBuilding(B(i), MyN, X, Z, Ysection)
            If Detected Then
                BuildingIndex = BuildingIndex + 1
                ReDim Preserve L(BuildingIndex)
                L(BuildingIndex) = i
                DetectBuildings = True

            End If
        Next

    End Function
    ''' <summary>
    ''' Square test around (Xp, Yp) with the same scale-based half-size as DetectLineLoad, taken
    ''' from MyG rather than from a section.
    ''' </summary>
    Function DetectPoint(ByRef X As Double, ByRef Y As Double, ByRef Xp As Double, ByRef Yp As Double, ByRef MyG As MODgraphs.GraphSetting) As Boolean
        Dim Mytolerance As Double = 1
        Mytolerance = 6 / Max(Min(MyG.ScaleY, MyG.ScaleX), 1)
        Dim Xucs As Double = 1, Yucs As Double = 1, Xucc As Double = 1, YUCc As Double = 1
        DetectPoint = False
        If Y >= (Yp - Mytolerance) And Y <= (Yp + Mytolerance) Then
            If X >= Xp - Mytolerance And X <= Xp + Mytolerance Then
                DetectPoint = True

            End If
        End If
    End Function

    ''' <summary>
    ''' The position comes from MyL.X and MyL.Z with no stage index, so the same square applies at
    ''' every stage; DetectPrescribedLoad below works the same way.
    ''' </summary>
    Function DetectMomentLoad(ByVal MyL As MomentLoad, ByRef MyStage As Integer, ByVal X As Double, ByVal Y As Double, ByRef DS As MOD_DesignSections.DesignSection) As Boolean
        Dim Za As Double, Zb As Double, Zc As Double, Zd As Double, CurZ As Double, Xa As Double, Xb As Double, Xc As Double, Xd As Double, CurX As Double
        Dim MYVAR As Double
        MYVAR = 6 / Max(Min(DS.GlobalXY.ScaleY, DS.GlobalXY.ScaleX), 1)
        DetectMomentLoad = False
        Zc = MyL.Z : Xc = MyL.X

        If X <= Xc + MYVAR And X >= Xc - MYVAR Then
            If Y >= Zc - MYVAR And Y <= Zc + MYVAR Then
                DetectMomentLoad = True
            End If
        End If

    End Function
    Function DetectPrescribedLoad(ByVal MyL As MOD_PrescribedConditions.PrescribedLoad, ByRef MyStage As Integer, ByVal X As Double, ByVal Y As Double, ByRef DS As MOD_DesignSections.DesignSection) As Boolean
        Dim Za As Double, Zb As Double, Zc As Double, Zd As Double, CurZ As Double, Xa As Double, Xb As Double, Xc As Double, Xd As Double, CurX As Double
        Dim MYVAR As Double
        MYVAR = 6 / Max(Min(DS.GlobalXY.ScaleY, DS.GlobalXY.ScaleX), 1)
        DetectPrescribedLoad = False
        Zc = MyL.Z : Xc = MyL.X

        If X <= Xc + MYVAR And X >= Xc - MYVAR Then
            If Y >= Zc - MYVAR And Y <= Zc + MYVAR Then
                DetectPrescribedLoad = True
            End If
        End If

    End Function
End Module
