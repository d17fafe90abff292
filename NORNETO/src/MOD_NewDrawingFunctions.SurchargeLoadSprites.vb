' Draws surcharge and line-load symbols as self-contained sprites on a supplied Graphics, and
' records for each drawn load a closed pixel outline in a DetectionPath that follows the drawn
' shape. The two surcharge routines convert world points and load components to pixels with the
' GraphSetting scales. They then shift everything so the smallest pixel coordinate of the drawing
' sits at a 25 px margin, which makes the sprite independent of where the load lies in the model.
' The line-load routine instead places one arrow at fixed offsets and hands both drawing and
' outline building to DrawLeader_WithDetectionPath. Whenever a routine draws, it fills DP's
' outline, handle and world position before calling Generate_DetectionPathDrawCoordinates with the
' caller's start pixel. Active loads get a red solid pen and inactive ones a grey dashed pen.
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Partial Module MOD_NewDrawingFunctions


    ''' <summary>
    ''' Draws a surcharge lying on the stage's ground surface as a strip of load arrows. The strip
    ''' follows the surface vertices between the surcharge's two X limits, and the loads at those
    ''' vertices are interpolated linearly. Nothing is drawn, and DP is left untouched, unless
    ''' MySU.IsSurface is True.
    ''' </summary>
    Public Sub DrawSurfaceSurcharge_Sprite(ByRef g As Graphics, ByVal MySU As Surcharge, ByRef ST() As Stage, ByVal MyStage As Integer, _
                                           ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, _
                                           ByVal SCLload As Double, ByRef StartPixelX As Integer, ByRef StartPixelY As Integer, ByRef DP As DetectionPath, ByRef MyFont As Font)


        Dim P1X As Integer
        Dim P1Y As Integer
        Dim P2X As Integer
        Dim P2Y As Integer
        Dim P1XLM As Integer
        Dim P1YLM As Integer
        Dim P2XLM As Integer
        Dim P2YLM As Integer
        Dim P1XLP As Integer
        Dim P1YLP As Integer
        Dim P2XLP As Integer
        Dim P2YLP As Integer


        Dim Q1X As Integer
        Dim Q1Y As Integer
        Dim Q2X As Integer
        Dim Q2Y As Integer

        Dim SX As Integer
        Dim SY As Integer

        Dim i As Integer
        Dim n As Integer
        Dim XXX As Double
        Dim ZZZ As Double
        Dim count As Integer

        Dim Ucount As Integer

        Dim PenUP As Pen
        Dim PenDOWN As Pen
        Dim SLDBrush As SolidBrush

        Dim AtS As Single
        Dim LL As Double

        Dim MyTextOffset As Integer
        Dim MyTextTick As Integer
        Dim MyDot As Integer

        Dim PrevP1X As Integer
        Dim PrevP1Y As Integer
        Dim PrevP2X As Integer
        Dim PrevP2Y As Integer


        ' LOAD LENGTH ANGLE
        Dim THETA As Single
        Dim SCLThetaLength As Double
        Dim ThetaLength As Double

        Dim PX As Double
        Dim PZ As Double
        Dim ANGLE As Double

        Dim Pact As Double

        Dim OffsetX As Integer
        Dim OffsetY As Integer

        Dim ValSteX As Integer
        Dim ValSteZ As Integer
        Dim ZSL As Double
        Dim XSL As Double
        ' Setup pallete
        ' ########################################################################################
        MyTextOffset = 8
        ' Leader lengths use the same factor as the tip offsets computed below, so each arrow's
        ' length equals the distance from its base point to its tip point.
        Pact = SCLload
        MyTextTick = 8
        PenUP = New Pen(Color.DimGray)
        SLDBrush = New SolidBrush(Color.Red)
        ' ----------------------------------------------------
        Dim MyScaleX As Double = MyG.ScaleX
        Dim MyScaleY As Double = MyG.ScaleY
        ' Setup pallete
        ' ########################################################################################


        ' CALCULATE INITIAL COORDINATES
        ' #########################################################
        ' ----------------------------------------------------
        '
        count = 0
        ValSteX = 1
        '
        ' PROBLEM WITH ZERO LOAD SURFACE
        '
        Dim StartG As Double = MyG.Xmin
        ' Pixel Y is measured downward from the top of the graph window (Ymax), because screen Y
        ' grows downward.
        Dim FinishG As Double
        Dim sXMSU() As Double
        Dim sZMSU() As Double
        Dim qXkPa() As Double
        Dim qZkPa() As Double
        Dim P1XA() As Integer
        Dim P1YA() As Integer
        Dim P1XLMA() As Integer
        Dim P1YLMA() As Integer
        Dim BMOX As Integer = 25
        Dim BMOZ As Integer = 25
        '
        ValSteZ = -1 'vertical scale order factor
        '
        ' Initial coordinates
        '
        FinishG = MyG.Ymax

        ' Setup pen
        ' ########################################################################################
        PenUP.Width = 1
        P1X = BMOX + (MySU.X(0) - StartG) * ValSteX * MyScaleX
        P1Y = BMOZ + (MySU.Z(0, 0) - FinishG) * ValSteZ * MyScaleY
        PenUP.Color = Color.Red
        ' An inactive surcharge is grey. The pen is set again before drawing, but the brush colour
        ' is only set here.
        If MySU.IsActive(MyStage) = False Then
            PenUP.Color = Color.DimGray
            SLDBrush.Color = Color.DimGray
        End If

        ' The arrays start with one slot for the start point; each surface vertex found inside the
        ' span appends one more slot.
        ReDim Preserve sXMSU(0)
        ReDim Preserve sZMSU(0)

        ReDim Preserve qXkPa(0)
        ReDim Preserve qZkPa(0)

        Dim maxpX As Integer, minpX As Integer, maxpZ As Integer, minpZ As Integer

        ' Only surface surcharges are handled; any other kind leaves the Graphics and DP
        ' unchanged.
        If MySU.IsSurface = True Then
            '
            sXMSU(0) = MySU.X(0)
            sZMSU(0) = MySU.Z(0, MyStage)

            qXkPa(0) = MySU.qX(0, MyStage)
            qZkPa(0) = MySU.qZ(0, MyStage)

            ' add points at end of surface
            '
            If MySU.IsAtLeft = True Then
                n = ST(MyStage).SurfaceL.GetUpperBound(0)
                Try
                    ' Change in vertical load per unit X along the span. Example: qZ 10 at X 0 and
                    ' 20 at X 10 gives ZSL = 1. If the computation throws, the slope becomes 0 and
                    ' every inserted vertex gets the start load.
                    ZSL = (MySU.qZ(1, MyStage) - MySU.qZ(0, MyStage)) / (MySU.X(1) - MySU.X(0))
                Catch ex As Exception
                    ZSL = 0
                End Try
                Try
                    XSL = (MySU.qX(1, MyStage) - MySU.qX(0, MyStage)) / (MySU.X(1) - MySU.X(0))
                Catch ex As Exception
                    XSL = 0
                End Try
                ' Vertices 0 to n-1 are scanned in stored order. Any vertex whose X is inside
                ' [X(0), X(1)], ends included, is appended, so a vertex exactly at an end can
                ' coincide with the start or end point.
                For i = 0 To n - 1
                    '
                    XXX = ST(MyStage).SurfaceL(i).X
                    ZZZ = ST(MyStage).SurfaceL(i).Y

                    If XXX >= MySU.X(0) And XXX <= MySU.X(1) Then
                        count = count + 1
                        '
                        ReDim Preserve sXMSU(count)
                        ReDim Preserve sZMSU(count)
                        '
                        ReDim Preserve qXkPa(count)
                        ReDim Preserve qZkPa(count)
                        '
                        sXMSU(count) = XXX
                        sZMSU(count) = ZZZ
                        '
                        qZkPa(count) = MySU.qZ(0, MyStage) + ZSL * (XXX - MySU.X(0))
                        qXkPa(count) = MySU.qX(0, MyStage) + XSL * (XXX - MySU.X(0))
                    End If
                Next i
            Else
                ' Same collection as the left-side branch, but over the right-side surface
                ' vertices.
                n = ST(MyStage).SurfaceR.GetUpperBound(0)
                Try
                    ZSL = (MySU.qZ(1, MyStage) - MySU.qZ(0, MyStage)) / (MySU.X(1) - MySU.X(0))
                Catch ex As Exception
                    ZSL = 0
                End Try
                Try
                    XSL = (MySU.qX(1, MyStage) - MySU.qX(0, MyStage)) / (MySU.X(1) - MySU.X(0))
                Catch ex As Exception
                    XSL = 0
                End Try
                For i = 0 To n - 1
                    '
                    XXX = ST(MyStage).SurfaceR(i).X
                    ZZZ = ST(MyStage).SurfaceR(i).Y

                    If XXX >= MySU.X(0) And XXX <= MySU.X(1) Then
                        count = count + 1
                        '
                        ReDim Preserve sXMSU(count)
                        ReDim Preserve sZMSU(count)
                        '
                        ReDim Preserve qXkPa(count)
                        ReDim Preserve qZkPa(count)
                        '
                        sXMSU(count) = XXX
                        sZMSU(count) = ZZZ
                        '
                        qZkPa(count) = MySU.qZ(0, MyStage) + ZSL * (XXX - MySU.X(0))
                        qXkPa(count) = MySU.qX(0, MyStage) + XSL * (XXX - MySU.X(0))
                    End If
                Next i
            End If
            '
            count = count + 1

            ReDim Preserve sXMSU(count)
            ReDim Preserve sZMSU(count)
            '
            ReDim Preserve qXkPa(count)
            ReDim Preserve qZkPa(count)
            '
            sXMSU(count) = MySU.X(1)
            sZMSU(count) = MySU.Z(1, MyStage)

            qZkPa(count) = MySU.qZ(1, MyStage)
            qXkPa(count) = MySU.qX(1, MyStage)
            '
            ReDim P1XA(count)
            ReDim P1YA(count)
            '
            ReDim P1XLMA(count)
            ReDim P1YLMA(count)
            '
            For i = 0 To count
                '
                P1XA(i) = BMOX + (sXMSU(i) - StartG) * MyScaleX
                P1YA(i) = BMOZ + (FinishG - sZMSU(i)) * MyScaleY
                '
                P1XLMA(i) = P1XA(i) - qXkPa(i) * SCLload
                P1YLMA(i) = P1YA(i) - qZkPa(i) * SCLload
                '
            Next i
            '
            ' check positions
            '
            FindMaxMinOfArray(P1XA, maxpX, minpX)
            FindMaxMinOfArray(P1XLMA, P2XLM, P1XLM)
            maxpX = Max(maxpX, P2XLM)
            minpX = Min(minpX, P1XLM)

            FindMaxMinOfArray(P1YA, maxpZ, minpZ)
            FindMaxMinOfArray(P1YLMA, P2YLM, P1YLM)
            maxpZ = Max(maxpZ, P2YLM)
            minpZ = Min(minpZ, P1YLM)
            '
            ReDim DP.X((count) * 2 + 1)
            ReDim DP.Y((count) * 2 + 1)
            ' Shifts every point so the smallest X and Y become the 25 px margin. Example: if
            ' minpZ is 45, a base at Y 65 moves to 45 and its tip at 45 moves to 25.
            For i = 0 To count
                P1XA(i) += -minpX + BMOX
                P1YA(i) += -minpZ + BMOZ
                P1XLMA(i) += -minpX + BMOX
                P1YLMA(i) += -minpZ + BMOZ

                ' surcharge detection path
                DP.X((i)) = P1XA(i)
                DP.Y((i)) = P1YA(i)
            Next i
            ' REVERSE OTHER COORDINATES (this is tobe closed so need reverse)
            For i = count To 0 Step -1
                DP.X((count * 2 + 1) - i) = P1XLMA(i)
                DP.Y((count * 2 + 1) - i) = P1YLMA(i)
            Next i


            ' DRAW LOAD
            ' #########################################################
            ' Start coordinates to join
            i = 0
            ' Both previous points start at base 0. The first pass therefore draws the connector
            ' from tip 0 down to base 0, and the base line for that pass has zero length.
            PrevP1X = P1XA(i)
            PrevP1Y = P1YA(i)
            PrevP2X = PrevP1X
            PrevP2Y = PrevP1Y
            If MySU.IsActive(MyStage) = True Then
                PenUP.Color = Color.Red
                PenUP.Width = 2
                PenUP.DashStyle = Drawing2D.DashStyle.Solid
            Else
                PenUP.Color = Color.DimGray
                PenUP.Width = 1
                PenUP.DashStyle = Drawing2D.DashStyle.Dash
            End If

            For i = 0 To count
                P1X = P1XA(i)
                P1Y = P1YA(i)
                P1XLM = P1XLMA(i)
                P1YLM = P1YLMA(i)


                ' ANGLE is measured from the vertical load direction. When qZ is 0 it is set to
                ' plus or minus Pi/2 by the sign of qX, so a purely horizontal load avoids a
                ' division by zero.
                If Not qZkPa(i) = 0 Then
                    ANGLE = Atan(qXkPa(i) / qZkPa(i))
                Else
                    If qXkPa(i) > 0 Then
                        ANGLE = Pi / 2
                    Else
                        ANGLE = -Pi / 2
                    End If
                End If
                ' Resultant magnitude rounded to 3 decimals, used for both leader length and
                ' label. Example: qX 3 and qZ 4 give 5 and ANGLE about 0.644, so the leader angle
                ' passed is about 0.927.
                XXX = Round((qXkPa(i) ^ 2 + qZkPa(i) ^ 2) ^ 0.5, 3)
                '
                Call DrawLeader(g, P1X, P1Y, (XXX * Pact), Pi / 2 - ANGLE, MyTextTick, 0, CStr(XXX), PenUP, MyFont)
                '
                g.DrawLine(PenUP, P1XLM, P1YLM, PrevP1X, PrevP1Y)
                '
                g.DrawLine(PenUP, P1X, P1Y, PrevP2X, PrevP2Y)
                PrevP1X = P1XLM
                PrevP1Y = P1YLM
                PrevP2X = P1X
                PrevP2Y = P1Y
            Next i

            ' The handle is the shifted pixel position of the start point, paired with its world
            ' coordinates below.
            DP.Handle.X = P1XA(0)
            DP.Handle.Y = P1YA(0)
            DP.ActualX = MySU.X(0)
            DP.ActualY = MySU.Z(0, MyStage)
            ' Called only after DP's outline, handle and world position are all filled.
            Call Generate_DetectionPathDrawCoordinates(DP, MyG, StartPixelX, StartPixelY)
            '
        End If
        ' #########################################################
        PenUP.Dispose()
        SLDBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Draws a wall or non-surface surcharge as a strip between its two end points only, with no
    ''' surface vertices in between. Unlike the surface routine, it always draws and always fills
    ''' DP.
    ''' </summary>
    Public Sub DrawSurchargeGeneral_Sprite(ByRef g As Graphics, ByVal MySU As Surcharge, ByRef ST() As Stage, ByVal MyStage As Integer, _
                                           ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, _
                                           ByVal SCLload As Double, ByRef StartPixelX As Integer, ByRef StartPixelY As Integer, ByRef DP As DetectionPath)

        Dim P1X As Integer
        Dim P1Y As Integer
        Dim P2X As Integer
        Dim P2Y As Integer
        Dim P1XLM As Integer
        Dim P1YLM As Integer
        Dim P2XLM As Integer
        Dim P2YLM As Integer
        Dim P1XLP As Integer
        Dim P1YLP As Integer
        Dim P2XLP As Integer
        Dim P2YLP As Integer


        Dim Q1X As Integer
        Dim Q1Y As Integer
        Dim Q2X As Integer
        Dim Q2Y As Integer

        Dim SX As Integer
        Dim SY As Integer

        Dim i As Integer
        Dim n As Integer
        Dim XXX As Double
        Dim ZZZ As Double
        Dim count As Integer

        Dim Ucount As Integer

        Dim PenUP As Pen
        Dim PenDOWN As Pen
        Dim SLDBrush As SolidBrush

        Dim AtS As Single
        Dim LL As Double

        Dim MyTextOffset As Integer
        Dim MyTextTick As Integer
        Dim MyDot As Integer

        Dim PrevP1X As Integer
        Dim PrevP1Y As Integer
        Dim PrevP2X As Integer
        Dim PrevP2Y As Integer


        ' LOAD LENGTH ANGLE
        Dim THETA As Single
        Dim SCLThetaLength As Double
        Dim ThetaLength As Double

        Dim PX As Double
        Dim PZ As Double
        Dim ANGLE As Double

        Dim Pact As Double

        Dim OffsetX As Integer
        Dim OffsetY As Integer

        Dim ValSteX As Integer
        Dim ValSteZ As Integer
        ' Setup pallete
        ' ########################################################################################
        MyTextOffset = 8
        Pact = SCLload
        MyTextTick = 8
        PenUP = New Pen(Color.DimGray)
        SLDBrush = New SolidBrush(Color.Red)
        ' ----------------------------------------------------
        Dim MyScaleX As Double = MyG.ScaleX
        Dim MyScaleY As Double = MyG.ScaleY
        ' Setup pallete
        ' ########################################################################################
        '

        ' CALCULATE INITIAL COORDINATES
        ' #########################################################
        ' ----------------------------------------------------
        '
        count = 0
        ValSteX = 1
        '
        ' PROBLEM WITH ZERO LOAD SURFACE
        '
        Dim StartG As Double = MyG.Xmin
        Dim FinishG As Double
        Dim BMOX As Integer = 25
        Dim BMOZ As Integer = 25
        '
        ValSteZ = -1 'vertical scale order factor
        '
        ' Initial coordinates
        '
        FinishG = MyG.Ymax

        ' Setup pen
        ' ########################################################################################
        PenUP.Width = 1
        P1X = BMOX + (MySU.X(0) - StartG) * ValSteX * MyScaleX
        P1Y = BMOZ + (MySU.Z(0, 0) - FinishG) * ValSteZ * MyScaleY
        PenUP.Color = Color.Red
        If MySU.IsActive(MyStage) = False Then
            PenUP.Color = Color.DimGray
            SLDBrush.Color = Color.DimGray
        End If
        '
        Dim P1XA() As Integer
        Dim P1YA() As Integer
        Dim P1XLMA() As Integer
        Dim P1YLMA() As Integer
        '
        Dim sXMSU(1) As Double
        Dim sZMSU(1) As Double
        '
        Dim qXkPa(1) As Double
        Dim qZkPa(1) As Double
        '
        If MySU.IsOnWall = True Or MySU.IsSurface = False Then
            '
            sXMSU(0) = MySU.X(0)
            sZMSU(0) = MySU.Z(0, MyStage)
            '
            qXkPa(0) = MySU.qX(0, MyStage)
            qZkPa(0) = MySU.qZ(0, MyStage)
            '
            n = ST(MyStage).SurfaceL.GetUpperBound(0)
            '
            count = 1
            '
            sXMSU(count) = MySU.X(1)
            sZMSU(count) = MySU.Z(1, MyStage)
            '
            qZkPa(count) = MySU.qZ(1, MyStage)
            qXkPa(count) = MySU.qX(1, MyStage)
            '
        End If
        '
        count = 1
        '
        ReDim P1XA(count)
        ReDim P1YA(count)
        '
        ReDim P1XLMA(count)
        ReDim P1YLMA(count)
        '
        For i = 0 To count
            '
            P1XA(i) = BMOX + (sXMSU(i) - StartG) * MyScaleX
            P1YA(i) = BMOZ + (FinishG - sZMSU(i)) * MyScaleY
            '
            P1XLMA(i) = P1XA(i) - qXkPa(i) * SCLload
            P1YLMA(i) = P1YA(i) - qZkPa(i) * SCLload
            '
        Next i
        '
        ' check positions
        '
        Dim maxpX As Integer, minpX As Integer, maxpZ As Integer, minpZ As Integer

        ' Same extent search and shift as in DrawSurfaceSurcharge_Sprite, over base and tip arrays
        ' together.
        FindMaxMinOfArray(P1XA, maxpX, minpX)
        FindMaxMinOfArray(P1XLMA, P2XLM, P1XLM)
        maxpX = Max(maxpX, P2XLM)
        minpX = Min(minpX, P1XLM)

        FindMaxMinOfArray(P1YA, maxpZ, minpZ)
        FindMaxMinOfArray(P1YLMA, P2YLM, P1YLM)
        maxpZ = Max(maxpZ, P2YLM)
        minpZ = Min(minpZ, P1YLM)
        '
        ReDim DP.X((count) * 2 + 1)
        ReDim DP.Y((count) * 2 + 1)
        For i = 0 To count
            P1XA(i) += -minpX + BMOX
            P1YA(i) += -minpZ + BMOZ
            P1XLMA(i) += -minpX + BMOX
            P1YLMA(i) += -minpZ + BMOZ

            ' surcharge detection path
            DP.X((i)) = P1XA(i)
            DP.Y((i)) = P1YA(i)
        Next i

        For i = count To 0 Step -1
            DP.X((count * 2 + 1) - i) = P1XLMA(i)
            DP.Y((count * 2 + 1) - i) = P1YLMA(i)
        Next

        ' ADD TRIANGLE
        '
        count = count + 1

        ReDim Preserve sXMSU(count)
        ReDim Preserve sZMSU(count)
        '
        ReDim Preserve qXkPa(count)
        ReDim Preserve qZkPa(count)
        '
        sXMSU(count) = MySU.X(1)
        sZMSU(count) = MySU.Z(1, MyStage)
        '
        qZkPa(count) = MySU.qZ(1, MyStage)
        qXkPa(count) = MySU.qX(1, MyStage)
        '
        ReDim P1XA(count)
        ReDim P1YA(count)
        '
        ReDim P1XLMA(count)
        ReDim P1YLMA(count)
        '
        For i = 0 To count
            '
            P1XA(i) = BMOX + (sXMSU(i) - StartG) * MyScaleX
            P1YA(i) = BMOZ + (FinishG - sZMSU(i)) * MyScaleY
            '
            P1XLMA(i) = P1XA(i) - qXkPa(i) * SCLload
            P1YLMA(i) = P1YA(i) - qZkPa(i) * SCLload
            P1XA(i) += -minpX + BMOX
            P1YA(i) += -minpZ + BMOZ
            P1XLMA(i) += -minpX + BMOX
            P1YLMA(i) += -minpZ + BMOZ
            '
        Next i


        ' DRAW LOAD
        ' #########################################################
        ' Start coordinates to join
        i = 0
        PrevP1X = P1XA(i)
        PrevP1Y = P1YA(i)
        PrevP2X = PrevP1X
        PrevP2Y = PrevP1Y
        If MySU.IsActive(MyStage) = True Then
            PenUP.Color = Color.Red
            PenUP.Width = 2
            PenUP.DashStyle = Drawing2D.DashStyle.Solid
        Else
            PenUP.Color = Color.DimGray
            PenUP.Width = 1
            PenUP.DashStyle = Drawing2D.DashStyle.Dash
        End If

        ' Loops over three entries, so the leader at the end point is drawn twice and the last
        ' pair of lines has zero length. DP keeps the four-corner outline built earlier.
        For i = 0 To count
            '
            P1X = P1XA(i)
            P1Y = P1YA(i)
            P1XLM = P1XLMA(i)
            P1YLM = P1YLMA(i)
            If Not qZkPa(i) = 0 Then
                ANGLE = Atan(qXkPa(i) / qZkPa(i))
            Else
                If qXkPa(i) > 0 Then
                    ANGLE = Pi / 2
                Else
                    ANGLE = -Pi / 2
                End If
            End If

            XXX = Round((qXkPa(i) ^ 2 + qZkPa(i) ^ 2) ^ 0.5, 3)
            Call DrawLeader(g, P1X, P1Y, (XXX * Pact), Pi / 2 - ANGLE, MyTextTick, 0, CStr(XXX), PenUP, MyFontSmall)
            '
            g.DrawLine(PenUP, P1XLM, P1YLM, PrevP1X, PrevP1Y)
            '
            g.DrawLine(PenUP, P1X, P1Y, PrevP2X, PrevP2Y)
            PrevP1X = P1XLM
            PrevP1Y = P1YLM
            PrevP2X = P1X
            PrevP2Y = P1Y
            '
        Next i

        ' Handle and world position refer to the start point, as in the surface routine.
        DP.Handle.X = P1XA(0)
        DP.Handle.Y = P1YA(0)
        DP.ActualX = MySU.X(0)
        DP.ActualY = MySU.Z(0, MyStage)
        Call Generate_DetectionPathDrawCoordinates(DP, MyG, StartPixelX, StartPixelY)
        PenUP.Dispose()
        SLDBrush.Dispose()
        '
    End Sub

    ''' <summary>
    ''' Draws a line load as a single labelled arrow with a marker at its base, using fixed pixel
    ''' offsets rather than graph coordinates. The arrow outline comes from
    ''' DrawLeader_WithDetectionPath.
    ''' </summary>
    Public Sub DrawLineLoad_SPRITE(ByRef g As Graphics, ByVal MyL As LineLoad, ByVal MyStage As Integer, _
                            ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByVal SCLLOAD As Double, _
                            ByRef DP As DetectionPath, ByRef StartPixelX As Integer, ByRef StartPixelY As Integer)

        Dim P1X As Integer
        Dim P1Y As Integer
        Dim P2X As Integer
        Dim P2Y As Integer
        Dim VLENGTH As Integer
        Dim OFFSET As Integer
        Dim ANGLE As Double
        Dim SCLLoad0 As Double
        Dim SCLLOADpX As Double
        Dim SCLLOADpZ As Double
        Dim TICKLENGTH As Integer
        Dim Pact As Double

        Dim PX As Double
        Dim PZ As Double

        Dim ValSteLx As Double
        Dim ValSteLz As Double
        Dim I As Integer
        Dim J As Integer
        Dim PrevP1X As Integer
        Dim PrevP1Y As Integer
        Dim PrevP2X As Integer
        Dim PrevP2Y As Integer

        Dim SCLLOAD0X As Double
        Dim SCLLOAD0Z As Double

        Dim AtS As Single

        Dim TextOffset As Integer

        Pact = SCLLOAD
        TICKLENGTH = 8

        ' Setup pallete
        ' ########################################################################################
        Dim PenUP As New Pen(Color.DimGray)
        Dim SLDBrush As New SolidBrush(Color.Red)


        ' ########################################################################################
        Dim MyScaleX As Double = MyG.ScaleX
        Dim MyScaleY As Double = MyG.ScaleY

        ' CALCULATE INITIAL COORDINATES
        ' #########################################################
        Dim StartG As Double
        Dim FinishG As Double
        Dim BMOX As Integer
        Dim BMOZ As Integer
        Dim X As Double
        Dim Z As Double
        Dim count As Integer = 0

        ' Setup pens
        ' ########################################################################################
        PenUP.Width = 1
        P1X = 0
        P1Y = 0
        PenUP.Color = Color.Red

        ' CALCULATE END POINT
        Dim PPX As Double
        Dim PPY As Double
        Dim RRR As Double
        Dim ThetaL As Double
        Dim B1X, B1Y, B2X, B2Y, B3X, B3Y, B4X, B4Y As Integer
        Dim cc As Integer
        '
        Try
            ' Arrow angle from the load components. If FindAnglefromX throws, ThetaL stays 0.
            ThetaL = FindAnglefromX(MyL.Px(MyStage), MyL.Pz(MyStage), 0, 0)
        Catch ex As Exception

        End Try
        '
        If MyL.Pz(MyStage) = 0 Then
            If MyL.Px(MyStage) >= 0 Then
            Else
            End If
        End If
        '

        Dim MyMarkDef As DataSeriesSettings


        ' Marker style for the base point, coloured to match the pen for active or inactive loads.
        MyMarkDef.MarkSize = 3


        If MyL.IsActive(MyStage) = True Then
            PenUP.Width = 2
            PenUP.Color = Color.Red
            PenUP.DashStyle = Drawing2D.DashStyle.Solid
            MyMarkDef.ForeColor = Color.Red
            MyMarkDef.BackColor = Color.White
            MyMarkDef.UseBackColor = True
            MyMarkDef.MarkSize = 4
            MyMarkDef.MarkStyle = 4
            '
        Else
            PenUP.Width = 1
            PenUP.Color = Color.DimGray
            PenUP.DashStyle = Drawing2D.DashStyle.Dash
            MyMarkDef.ForeColor = Color.DimGray
            MyMarkDef.BackColor = Color.White
            MyMarkDef.UseBackColor = False
            MyMarkDef.MarkSize = 4
            MyMarkDef.MarkStyle = 4
        End If
        ' Resultant load magnitude, rounded to 3 decimals, used for the arrow length and its
        ' label.
        PX = Round((MyL.Px(MyStage) ^ 2 + MyL.Pz(MyStage) ^ 2) ^ 0.5, 3)

        ' The base sits 30 px from the left and 15 px plus the scaled magnitude from the top,
        ' leaving vertical room for an arrow of that length.
        P1X = P1X + 30
        P1Y = P1Y + 15 + PX * SCLLOAD
        ' World position and handle are set here. The outline points DP.X and DP.Y are filled by
        ' the leader call that follows.
        DP.ActualX = MyL.X
        DP.ActualY = MyL.Z(MyStage)
        DP.Handle.X = P1X
        DP.Handle.Y = P1Y
        ' Draws the arrow with its head at the base point and its label, and writes the 11-point
        ' outline into DP.
        DrawLeader_WithDetectionPath(g, P1X, P1Y, (PX * Pact), ThetaL, TICKLENGTH, 0, CStr(PX), PenUP, DP)
        '
        ' DRAW DART
        DrawMark(g, P1X, P1Y, MyMarkDef)
        '
        Call Generate_DetectionPathDrawCoordinates(DP, MyG, StartPixelX, StartPixelY)
        ' Both the pen and brush are created in this routine, so they are disposed here.
        PenUP.Dispose()
        SLDBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Draws an arrow whose head is at (x1, y1), moved back by MyOffset, with the shaft running
    ''' MyLength back along THETA1. It places the text label beyond the tail and writes an 11-point
    ''' outline of head, shaft and label into DP.
    ''' </summary>
    Public Sub DrawLeader_WithDetectionPath(ByRef g As Graphics, ByVal x1 As Double, ByVal y1 As Double, ByVal MyLength As Double, _
                        ByVal THETA1 As Double, ByVal MyTick As Double, ByVal MyOffset As Double, ByVal MyText As String, _
                        ByRef MyPen As Pen, ByRef DP As DetectionPath)

        Dim P1 As Point
        Dim P2 As Point
        Dim P3 As Point
        Dim P4 As Point
        Dim P5 As Point
        Dim P6 As Point
        Dim XX1 As Double
        Dim YY1 As Double
        Dim XXX1 As Double
        Dim YYY1 As Double
        Dim XXX2 As Double
        Dim YYY2 As Double
        Dim XXX3 As Double
        Dim YYY3 As Double
        Dim XXX4 As Double
        Dim YYY4 As Double
        Dim XXX5 As Double
        Dim YYY5 As Double

        '
        Dim TextOffset As Integer = 8
        ' Label font. It is disposed after the Try block, so it is released even when drawing
        ' fails.
        Dim MyFont As New Font("Arial", TextOffset)
        '
        Dim TickOffset As Double
        '
        TickOffset = MyTick / 2
        Dim RX1 As Double, RY1 As Double, RX2 As Double, RY2 As Double
        Dim DistanceO2R1 As Double
        ' Any exception ends the whole block silently. Drawing may be partial, and DP may be left
        ' partly filled or not resized.
        Try
            '
            ' OFFSET SETA3 x and y points along line y1x1 Y1X1 Slope
            '
            XX1 = x1 - MyOffset * Cos(THETA1)
            YY1 = y1 - MyOffset * Sin(THETA1)

            ' The barb points sit half a tick to either side of the head and half a tick back
            ' along the shaft. Example: THETA1 = Pi/2 and MyTick 8 give barbs P3 at (x + 4, y - 4)
            ' and P5 at (x - 4, y - 4).
            XXX1 = XX1 + TickOffset * Cos(Pi / 2 - THETA1)
            YYY1 = YY1 - TickOffset * Sin(Pi / 2 - THETA1)

            XXX2 = XX1 - TickOffset * Cos(Pi / 2 - THETA1)
            YYY2 = YY1 + TickOffset * Sin(Pi / 2 - THETA1)
            '
            XXX3 = XXX1 - TickOffset * Cos(THETA1)
            YYY3 = YYY1 - TickOffset * Sin(THETA1)

            XXX4 = XXX2 - TickOffset * Cos(THETA1)
            YYY4 = YYY2 - TickOffset * Sin(THETA1)
            '
            XXX5 = XX1 - MyLength * Cos(THETA1)
            YYY5 = YY1 - MyLength * Sin(THETA1)
            '
            P1.X = CInt(XX1)
            P1.Y = CInt(YY1)
            '
            P2.X = CInt(XXX1)
            P2.Y = CInt(YYY1)
            '
            P3.X = CInt(XXX3)
            P3.Y = CInt(YYY3)
            '
            P4.X = CInt(XXX2)
            P4.Y = CInt(YYY2)
            '
            P5.X = CInt(XXX4)
            P5.Y = CInt(YYY4)
            '
            P6.X = CInt(XXX5)
            P6.Y = CInt(YYY5)
            '
            ' DRAW LINE WITH LEADER
            '
            g.DrawLine(MyPen, P1, P3)

            g.DrawLine(MyPen, P1, P5)

            g.DrawLine(MyPen, P1, P6)
            '
            Dim TextSize As SizeF
            Dim Theta2 As Double
            Dim a As Double


            TextSize = g.MeasureString(MyText, MyFont)

            ' a is half the measured text width plus 2 px, and b is the full text height.
            a = TextSize.ToPointF.X * 0.5 + 2
            Dim b As Double = TextSize.ToPointF.Y
            Dim MyXStart As Double
            Dim MyYStart As Double
            Dim MyXEnd As Double
            Dim MyYEnd As Double
            Dim YYY55 As Double
            Dim MyPoint As PointF
            '
            ' FIND MIDPOINT
            '

            Dim ShiftToLeft As Integer = 0
            If Not XX1 = XXX5 Then
                ' Slope of the shaft in pixels. Below 0.1 in magnitude the shaft counts as
                ' horizontal: with THETA1 = 0 the tail is left of the head, so the label goes left
                ' of the tail.
                Theta2 = (YY1 - YYY5) / (XX1 - XXX5)
                If Theta2 < 0.1 And Theta2 > -0.1 Then  ' POINTS TO THE QUADRANT 4 or 2
                    If XX1 > XXX5 Then 'pointing towards Q4
                        MyXStart = XXX5 - MyTick - a
                        MyYStart = YYY5 - b / 2
                        MyXEnd = XXX5 + a
                        MyYEnd = YYY5 + b * 2
                        ShiftToLeft = 1
                    Else 'pointing towards Q2
                        MyXStart = XXX5 + MyTick
                        MyYStart = YYY5 - b / 2
                        MyXEnd = XXX5 + a
                        MyYEnd = YYY5 + b * 2
                    End If
                End If

                ' For steeper shafts the label is centred above the tail. Both branches give the
                ' same placement.
                If Abs(Theta2) >= 0.1 Then
                    If YY1 >= YYY5 Then  'we are in the lower half nad pointing upwards
                        MyXStart = XXX5 - a / 2
                        MyYStart = YYY5 - TickOffset - b
                        MyXEnd = MyXStart + a
                        MyYEnd = YYY55 + b * 2
                    Else                'we are in the upper half and pointing downwards
                        MyXStart = XXX5 - a / 2
                        MyYStart = YYY5 - TickOffset - b
                        MyXEnd = MyXStart + a
                        MyYEnd = YYY55 + b * 2
                    End If
                End If
            End If
            ' For a vertical shaft, Cos(THETA1) is not exactly zero in floating point, so XX1 and
            ' XXX5 can differ slightly and the slope test above treats the shaft as steep.
            ' Rounding both to two decimals catches this case and overrides the placement: a head
            ' below the tail puts the label above it, otherwise the label goes below at YYY5 +
            ' TickOffset.
            If Round(XX1, 2) = Round(XXX5, 2) Then  ' pointing downwards
                If YY1 >= YYY5 Then
                    MyXStart = XXX5 - a / 2
                    MyYStart = YYY5 - TickOffset - b
                    MyXEnd = MyXStart + a
                    MyYEnd = YYY55 + b * 2
                Else
                    MyXStart = XXX5 - a / 2
                    MyYStart = YYY5 + TickOffset
                    MyXEnd = MyXStart + a
                    MyYEnd = YYY55 + b * 2
                End If

            End If
            '
            ' START DRAW RECTANGLE
            MyPoint.X = CSng(MyXStart)
            MyPoint.Y = CSng(MyYStart)
            Dim MyPoint2 As PointF
            MyPoint2.X = CSng(MyXEnd)
            MyPoint2.Y = CSng(MyYEnd)
            ' Both gradient colours are the pen colour, so the text is painted in a single colour
            ' matching the arrow.
            Dim MyBrush As New LinearGradientBrush(MyPoint, MyPoint2, MyPen.Color, MyPen.Color)

            ' MyXEnd is reused as the layout rectangle width, and the left-shift outline below
            ' uses it as the label width.
            MyXEnd = TextSize.ToPointF.X + 2

            g.DrawString(MyText, MyFont, MyBrush, New RectangleF(CSng(MyXStart), CSng(MyYStart), CSng(MyXEnd), CSng(MyYEnd)))
            MyBrush.Dispose()


            ' Indices 0 to 10 form one closed polygon around head, shaft and label.
            ReDim DP.X(10)
            ReDim DP.Y(10)
            ' SURCHARGE LOAD DETECTION PATH PART I
            Dim SCALE As Double = 2
            '
            DP.X(0) = P1.X + SCALE * Cos(THETA1)
            DP.Y(0) = P1.Y + SCALE * Sin(THETA1)
            '
            DP.X(1) = P5.X - SCALE * Sin(THETA1)
            DP.Y(1) = P5.Y + SCALE * Cos(THETA1)
            '
            DP.X(2) = P5.X + (TickOffset - 2) * Sin(THETA1)
            DP.Y(2) = P5.Y - (TickOffset - 2) * Cos(THETA1)
            '
            Select Case ShiftToLeft
                ' Right or centred label. In the vertical example, DP 3 is (x - 2, tail Y), DP 4
                ' to 7 box the label from x - a/2 up to b + 2 above the tail, and DP 8 is (x + 2,
                ' tail Y).
                Case 0 'shift to right
                    DP.X(3) = P6.X - SCALE * Sin(THETA1)
                    DP.Y(3) = P6.Y
                    '
                    DP.X(4) = MyXStart
                    DP.Y(4) = DP.Y(3)
                    '
                    DP.X(5) = DP.X(4)
                    DP.Y(5) = DP.Y(4) - b - SCALE
                    '
                    DP.X(6) = DP.X(5) + 2 * a
                    DP.Y(6) = DP.Y(5)

                    DP.X(7) = DP.X(6)
                    DP.Y(7) = DP.Y(3)
                    '
                    DP.X(8) = P6.X + SCALE * Sin(THETA1)
                    DP.Y(8) = DP.Y(3)
                ' Left label. The outline runs from the tail down to the label's bottom edge,
                ' across by the label width, up to its top edge, and back to the tail.
                Case 1 'shift to left
                    DP.X(3) = P6.X
                    DP.Y(3) = P6.Y + SCALE * Cos(THETA1)
                    '
                    DP.X(4) = DP.X(3)
                    DP.Y(4) = MyYStart + b
                    '
                    DP.X(5) = DP.X(4) - MyXEnd
                    DP.Y(5) = DP.Y(4)
                    '
                    DP.X(6) = DP.X(5)
                    DP.Y(6) = MyYStart
                    '
                    DP.X(7) = DP.X(3)
                    DP.Y(7) = DP.Y(6)
                    '
                    DP.X(8) = DP.X(3)
                    DP.Y(8) = P6.Y - SCALE * Cos(THETA1)
            End Select

            ' SURCHARGE LOAD DETECTION PATH PART II
            '
            DP.X(10) = P3.X + SCALE * Sin(THETA1)
            DP.Y(10) = P3.Y - SCALE * Cos(THETA1)
            '
            DP.X(9) = DP.X(10) - TickOffset * Sin(THETA1)
            DP.Y(9) = DP.Y(10) + TickOffset * Cos(THETA1)
            '
        Catch ex As Exception
        End Try
        MyFont.Dispose()
    End Sub


End Module
