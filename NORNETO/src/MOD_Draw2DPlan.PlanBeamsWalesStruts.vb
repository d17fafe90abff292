' Draws the plan view of wales and struts. Each member is built as a rectangle lying along +x from
' its first node, sized by its section's width as seen in plan, skewed at its ends, turned onto
' its node line and mapped to pixels. DrawPlan_Wales and DrawPlan_3DStruts walk the wale segments
' and struts for stage MyN and skip inactive ones. They work out each member's plan end nodes and
' section angle, then pass each piece to DrawPlan_WaleSegment or DrawPlan_3DStrut, which choose
' the steel path (DrawPlan_Beam) or the concrete path (DrawPlan_ConcreteBeam). Section sizes are
' scaled by SCL and positions by SCLP, so a member's drawn thickness does not follow the plan
' zoom. Exceptions are caught and dropped at every level, so a bad index skips a member instead of
' stopping the drawing.
Option Strict Off
Option Explicit On
Imports System.Drawing
Imports System.Drawing.Drawing2D
Partial Module MOD_Draw2DPlan

#Region "Global Variables"

#End Region


#Region "Beams"

    ''' <summary>
    ''' Draws a steel beam or pipe between NN1 and NN2. The outer outline is filled, and two inner
    ''' lines mark the flange faces, the web faces or the pipe wall. THETA1 and THETA2 are end-cut
    ''' skews in degrees at NN1 and NN2, and 0 gives a square end.
    ''' </summary>
    Public Sub DrawPlan_Beam(ByRef g As Graphics, ByRef MyBM As SteelBeam, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphSetting, ByRef SCLP As Double, ByRef SCL As Double, ByRef NN1 As NODE, ByRef NN2 As NODE, ByRef BETA As Double, ByRef C_Off As Double, ByRef AutoC_off As Boolean, ByRef THETA1 As Double, ByRef THETA2 As Double)
        ' This sub is for drawing or beam or pipe on the Plan 2D View
        ' Calling Point: MOD_Draw2DPlan.vb -> DrawPlan_3DStrut - DrawPlan_WaleSegment

        Dim PE As New Pen(Color.DimGray)
        Dim Pn As New Pen(Color.Black)
        Dim ii As Integer
        Dim SolidBrush1 As New SolidBrush(Color.LightGray)
        Dim Tn As Double, m As Double, ix As Double

        Dim x(), y() As Double
        Dim alpha As Double = BETA * Math.PI / 180
        Dim C12 As Double, C56 As Double, thetaR As Double, C_offLC As Double
        Dim Theta1_Rad As Double, Theta2_Rad As Double
        Theta1_Rad = THETA1 * Math.PI / 180
        Theta2_Rad = THETA2 * Math.PI / 180

        Dim Btf As Double = 0
        Dim Btw As Double = 0

        ' Btf becomes the full outer width seen in plan and Btw the spacing of the inner lines.
        ' BETA 90 shows depth D with solid lines at the flange inner faces, and BETA 0 shows bf
        ' with dashed lines at the web faces. Any other angle uses the projected width: D 0.4, bf
        ' 0.2 and BETA 30 give 0.4·0.5 + 0.2·0.866 = 0.373. A section that is neither beam nor
        ' pipe keeps both at 0 and draws as a line.
        If MyBM.IsBeam Then
            If BETA = 90 Then
                Btf = MyBM.D
                Btw = MyBM.D - 2 * MyBM.tf
                Pn.DashStyle = Drawing2D.DashStyle.Solid
            ElseIf BETA = 0 Then
                Btf = MyBM.bf
                Btw = MyBM.tw
                Pn.DashStyle = Drawing2D.DashStyle.Dash
            Else
                Btf = MyBM.D * Math.Abs(Math.Sin(alpha)) + MyBM.bf * Math.Abs(Math.Cos(alpha))
                Btw = Btf - 2 * MyBM.tw
                Pn.DashStyle = Drawing2D.DashStyle.Dash
            End If
        ElseIf MyBM.IsPipe Then
            Btf = MyBM.D
            Btw = Btf - 2 * MyBM.tP
            Pn.DashStyle = Drawing2D.DashStyle.Dash
        End If

        ' Halving turns widths into offsets from the center line. Dividing by SCLP here and
        ' multiplying by SCLP at the pixel step leaves a pixel half-width of width·SCL/2, whatever
        ' the plan scale.
        Btf *= SCL / SCLP / 2
        Btw *= SCL / SCLP / 2

        ' m is the plan length only, because node Z is ignored.
        m = Math.Sqrt((NN1.X - NN2.X) ^ 2 + (NN1.Y - NN2.Y) ^ 2)
        ReDim x(7)
        ReDim y(7)
        Dim X8(7) As Integer
        Dim Y8(7) As Integer

        ' With AutoC_off, a positive C_Off shifts the member by its half width so that one face
        ' lies on the node line, and a negative C_Off shifts it to the other side. A C_Off of 0
        ' leaves C_offLC at its default 0, so the member stays centered. Without AutoC_off, C_Off
        ' is used directly as a shift in model units.
        If AutoC_off Then
            If C_Off > 0 Then
                C_offLC = Btf
            ElseIf C_Off < 0 Then
                C_offLC = -Btf
            End If
        Else
            C_offLC = C_Off
        End If

        ' Points 0 to 3 are the outer corners in order round the rectangle, starting at the NN1
        ' end on the +y side. Points 4 to 7 are the ends of the two inner lines, with 4–5 on the
        ' −y side and 6–7 on the +y side.
        x(0) = NN1.X
        x(1) = NN1.X + m
        x(2) = x(1)
        x(3) = x(0)
        x(4) = x(0)
        x(5) = x(1)
        x(6) = x(1)
        x(7) = x(0)

        y(0) = NN1.Y + Btf + C_offLC
        y(1) = y(0)
        y(2) = NN1.Y - Btf + C_offLC
        y(3) = y(2)

        y(4) = NN1.Y - Btw + C_offLC
        y(5) = y(4)
        y(6) = NN1.Y + Btw + C_offLC
        y(7) = y(6)

        ' Each NN1-end point moves along x by minus its y distance from the center times
        ' tan(THETA1), so all four stay on one straight end line tilted THETA1 from square. For
        ' example, THETA1 45 and Btf 0.2 move x(0) back by 0.2 and x(3) forward by 0.2.
        If Theta1_Rad <> 0 Then
            ix = Math.Tan(Theta1_Rad)
            x(0) += -Btf * ix
            x(3) += Btf * ix

            x(4) += Btw * ix
            x(7) += -Btw * ix
        End If

        ' Same tilt at the NN2 end, using THETA2.
        If Theta2_Rad <> 0 Then
            ix = Math.Tan(Theta2_Rad)
            x(1) += -Btf * ix
            x(2) += Btf * ix

            x(5) += Btw * ix
            x(6) += -Btw * ix
        End If

        '-------------------------------------------
        ' ROTATE ALL COORDINATES AS REQUIRED
        '-------------------------------------------
        thetaR = FindAnglefromX(NN2.X, NN2.Y, NN1.X, NN1.Y)

        ' The shape was built along +x from NN1. thetaR, from FindAnglefromX on the two nodes, is
        ' passed to Rotate_CoordinatesMult with NN1 as the pivot to lay the shape on the node
        ' line, and the call is skipped when thetaR is 0.
        If thetaR <> 0 Then
            Rotate_CoordinatesMult(x, y, NN1.X, NN1.Y, thetaR)
        End If

        '-------------------------------------------
        ' DRAW BEAM
        '-------------------------------------------

        Dim BeamPath As New GraphicsPath
        ' Model x counts right from MyG.Xmin, and model y is flipped because screen y grows
        ' downward. For example, SCLP 20, Xo 5, Yo 5, Xmin 0 and Ymax 10 map (2, 3) to (45, 145).
        For ii = 0 To x.GetUpperBound(0)
            X8(ii) = CInt(Xo + SCLP * (x(ii) - MyG.Xmin))
            Y8(ii) = CInt(Yo + SCLP * (MyG.Ymax - y(ii)))
        Next

        ' Edges 0→1, 1→2 and 2→3, plus the closing 3→0 added below, form the outline. Only the
        ' outer corners go into the path, so the fill covers the full outer width.
        For ii = 0 To 2
            BeamPath.AddLine(X8(ii), Y8(ii), X8(ii + 1), Y8(ii + 1))
        Next

        Dim x1 As Integer = X8(0)
        Dim x2 As Integer = X8(3)
        Dim y1 As Integer = Y8(0)
        Dim y2 As Integer = Y8(3)

        BeamPath.AddLine(x2, y2, x1, y1)

        g.FillPath(Brushes.Crimson, BeamPath)
        g.DrawPath(Pens.Black, BeamPath)
        ' The inner lines are drawn after the fill so the fill does not hide them, using the dash
        ' style chosen with the widths.
        g.DrawLine(Pn, X8(7), Y8(7), X8(6), Y8(6))
        g.DrawLine(Pn, X8(4), Y8(4), X8(5), Y8(5))
        PE.Dispose()
        Pn.Dispose()
        SolidBrush1.Dispose()
        BeamPath.Dispose()

    End Sub
    ''' <summary>
    ''' Same construction as DrawPlan_Beam, but with only the four outer corners, a light gray fill
    ''' and no inner lines. Sizes come from the Slab's D, Bf, Tf and Tw, and only Btf shapes the
    ''' outline.
    ''' </summary>
    Public Sub DrawPlan_ConcreteBeam(ByRef g As Graphics, ByRef MyBM As Slab, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphSetting, ByRef SCLP As Double, ByRef SCL As Double, ByRef NN1 As NODE, ByRef NN2 As NODE, ByRef BETA As Double, ByRef C_off As Double, ByRef AutoC_Off As Boolean, ByRef THETA1 As Double, ByRef THETA2 As Double)
        ' This sub is for drawing or a concrete beam or Pile on the Plan 2D View

        ' Calling Point: MOD_Draw2DPlan.vb -> DrawPlan_3DStrut - DrawPlan_WaleSegment
        Dim ii As Integer
        Dim PE As New Pen(Color.DimGray)
        Dim Pn As New Pen(Color.Black)

        Dim SolidBrush1 As New SolidBrush(Color.LightGray)
        Dim Tn As Double, m As Double, ix As Double

        Dim x(), y() As Double
        Dim alpha As Double = BETA * Math.PI / 180
        Dim C12 As Double, C56 As Double, thetaR As Double, C_offLC As Double
        Dim Theta1_Rad As Double, Theta2_Rad As Double

        Dim Btf As Double
        Dim Btw As Double

        ' BETA 90 draws depth D, BETA 0 draws width Bf, and other angles draw the projected width
        ' D·|sin| + Bf·|cos|.
        If BETA = 90 Then
            Btf = MyBM.D
            Btw = MyBM.D - 2 * MyBM.Tf
            Pn.DashStyle = Drawing2D.DashStyle.Solid
        ElseIf BETA = 0 Then
            Btf = MyBM.Bf
            Btw = MyBM.Tw
            Pn.DashStyle = Drawing2D.DashStyle.Dash
        Else
            Btf = MyBM.D * Math.Abs(Math.Sin(alpha)) + MyBM.Bf * Math.Abs(Math.Cos(alpha))
            Btw = Btf - 2 * MyBM.Tw
            Pn.DashStyle = Drawing2D.DashStyle.Dash
        End If

        Btf *= SCL / SCLP / 2
        Btw *= SCL / SCLP / 2

        m = Math.Sqrt((NN1.X - NN2.X) ^ 2 + (NN1.Y - NN2.Y) ^ 2)
        ReDim x(3)
        ReDim y(3)
        Dim X8(3) As Integer
        Dim Y8(3) As Integer

        Theta1_Rad = THETA1 * Math.PI / 180
        Theta2_Rad = THETA2 * Math.PI / 180

        If AutoC_Off Then
            If C_off > 0 Then
                C_offLC = Btf
            ElseIf C_off < 0 Then
                C_offLC = -Btf
            End If
        Else
            C_offLC = C_off
        End If

        x(0) = NN1.X
        x(1) = NN1.X + m
        x(2) = x(1)
        x(3) = x(0)

        y(0) = NN1.Y + Btf + C_offLC
        y(1) = y(0)
        y(2) = NN1.Y - Btf + C_offLC
        y(3) = y(2)

        If Theta1_Rad <> 0 Then
            ix = Math.Tan(Theta1_Rad)
            x(0) += -Btf * ix
            x(3) += Btf * ix
        End If

        If Theta2_Rad <> 0 Then
            ix = Math.Tan(Theta2_Rad)
            x(1) += -Btf * ix
            x(2) += Btf * ix
        End If

        '-------------------------------------------
        ' ROTATE ALL COORDINATES AS REQUIRED
        '-------------------------------------------
        thetaR = FindAnglefromX(NN2.X, NN2.Y, NN1.X, NN1.Y)

        If thetaR <> 0 Then
            Rotate_CoordinatesMult(x, y, NN1.X, NN1.Y, thetaR)
        End If

        '-------------------------------------------
        ' DRAW BEAM
        '-------------------------------------------

        Dim BeamPath As New GraphicsPath
        For ii = 0 To x.GetUpperBound(0)
            X8(ii) = CInt(Xo + SCLP * (x(ii) - MyG.Xmin))
            Y8(ii) = CInt(Yo + SCLP * (MyG.Ymax - y(ii)))
        Next

        For ii = 0 To 2
            BeamPath.AddLine(X8(ii), Y8(ii), X8(ii + 1), Y8(ii + 1))
        Next

        Dim x1 As Integer = X8(0)
        Dim x2 As Integer = X8(3)
        Dim y1 As Integer = Y8(0)
        Dim y2 As Integer = Y8(3)

        BeamPath.AddLine(x2, y2, x1, y1)

        g.FillPath(Brushes.LightGray, BeamPath)
        g.DrawPath(Pens.Black, BeamPath)
        PE.Dispose()
        Pn.Dispose()
        SolidBrush1.Dispose()
        BeamPath.Dispose()

    End Sub

    ''' <summary>
    ''' Draws one wale piece using the section at WS.WL_Index. Type 0 goes to the steel path with
    ''' its SteelBeam, type 1 goes to the concrete path with its Slab, and any other type draws
    ''' nothing. Both ends are square (0, 0), and an exception such as an index outside WSG is
    ''' swallowed.
    ''' </summary>
    Public Sub DrawPlan_WaleSegment(ByRef g As Graphics, ByRef WS As WaleSegment, ByRef WSG() As WaleSection, ByRef NN1 As NODE, ByRef NN2 As NODE, ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByRef MyHeight As Integer, ByRef MyWidth As Integer, ByRef Xo As Double, ByRef Yo As Double, ByRef SCLP As Double, ByRef SCL As Double, ByRef BETA As Double, ByRef C_Off As Double, ByRef AutoC_off As Boolean)
        ' Calling Point: MOD_Draw2DPlan.vb -> DrawPlan_Wales
        Try
            Dim III As Integer = WS.WL_Index
            Select Case WSG(III).Type

                Case 0
                    DrawPlan_Beam(g, WSG(III).BM, Xo, Yo, MyG, SCLP, SCL, NN1, NN2, BETA, C_Off, AutoC_off, 0, 0)

                Case 1
                    DrawPlan_ConcreteBeam(g, WSG(III).SL, Xo, Yo, MyG, SCLP, SCL, NN1, NN2, BETA, C_Off, AutoC_off, 0, 0)

            End Select


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' For each wale segment active at stage MyN, works out its plan nodes and section angle and
    ''' draws it through DrawPlan_WaleSegment. The wale is drawn either once between two nodes or
    ''' once per segment of its wall perimeter.
    ''' </summary>
    Public Sub DrawPlan_Wales(ByRef g As Graphics, ByRef MyN As Integer, ByRef WS() As WaleSegment, ByRef WSEC() As WaleSection, ByRef WP() As WallPerimeter, ByRef DS() As DesignSection, ByRef NN() As NODE, ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByRef MyHeight As Integer, ByRef MyWidth As Integer, ByRef Xo As Double, ByRef Yo As Double, ByRef SCLP As Double, ByRef SCL As Double, ByRef NV() As NODE_VAR)
        ' Calling Point: DrawPlan_3DView
        ' Calls Point: MOD_Draw2DPlan.vb -> DrawPlan_WaleSegment

        Try

            Dim n As Integer = WS.GetUpperBound(0)
            Dim I, P As Integer

            Dim N1 As New NODE
            Dim N2 As New NODE

            Dim BETA, MyLS As Double
            Dim MgS, M3Start As Integer

            Dim WaleActiveFlag As Boolean

            For I = 0 To n

                WaleActiveFlag = True

                If WS(I).UserActive Then
                    ' With UserActive on, the wale is drawn only if its IsActive entry for stage
                    ' MyN is set, and stages past the end of IsActive use the last entry. With
                    ' UserActive off, the wale is always drawn.
                    If WS(I).IsActive(Math.Min(MyN, WS(I).IsActive.GetUpperBound(0))) Then
                        WaleActiveFlag = True
                    Else
                        WaleActiveFlag = False
                    End If
                End If

                If Not WaleActiveFlag Then Continue For

                ' BETA resets to 90 for each wale, and concrete sections keep 90.
                BETA = 90
                M3Start = WS(I).WL_Index
                MgS = WS(I).SP_Index

                ' Both branches pass C_Off −1 with AutoC_off True, so the wale lies wholly on one
                ' side of its node line, offset by its half width.
                If WS(I).UseWallSegment = False Then

                    Try

                        ' The plan nodes come from segment WS_Index of wall perimeter WP_Index
                        ' when that index is 0 or more, and from the wale's own N1 and N2
                        ' otherwise. If a lookup throws, N1 and N2 keep the previous wale's
                        ' values.
                        If WS(I).WP_Index >= 0 Then

                            P = WS(I).WP_Index
                            Dim II = WS(I).WS_Index

                            N1 = NN(WP(P).SEGS(II).N1)
                            N2 = NN(WP(P).SEGS(II).N2)

                        Else
                            N1 = NN(WS(I).N1)
                            N2 = NN(WS(I).N2)
                        End If

                    Catch ex As Exception

                    End Try

                    ' For a steel section with Auto_Angle, a perimeter-based wale whose
                    ' design-section support SP_Index has Type 0 gets BETA = 90 − support Angle,
                    ' so an Angle of 30 gives 60. In every other Auto_Angle case BETA stays 90.
                    ' Without Auto_Angle, the section's own Beta is used.
                    If WSEC(M3Start).Type = 0 Then
                        If WSEC(M3Start).Auto_Angle = True Then

                            Try
                                If WS(I).WP_Index >= 0 AndAlso DS(WP(P).DS_Index).Supports(MgS).Type = 0 Then
                                    BETA = 90 - DS(WP(P).DS_Index).Supports(MgS).Angle
                                End If
                            Catch ex As Exception

                            End Try

                        Else
                            BETA = WSEC(M3Start).Beta
                        End If
                    End If

                    '------------------------------------
                    'Draw Every Element of the 3D Wall
                    '------------------------------------

                    DrawPlan_WaleSegment(g, WS(I), WSEC, N1, N2, MyG, MyI, MyHeight, MyWidth, Xo, Yo, SCLP, SCL, BETA, -1, True)

                Else

                    ' WallSegment
                    If WS(I).UseWallSegment Then

                        ' An exception here ends only the remaining segments of this wale, and the
                        ' outer loop moves on to the next wale.
                        Try

                            P = WS(I).WP_Index

                            Dim jj As Integer

                            For jj = 0 To WP(P).SEGS.GetUpperBound(0)

                                ' BETA is worked out again for each segment from the same section
                                ' and support, so every segment of one wale gets the same value.
                                BETA = 90
                                If WSEC(M3Start).Type = 0 Then
                                    If WSEC(M3Start).Auto_Angle = True Then
                                        Try
                                            If DS(WP(P).DS_Index).Supports(MgS).Type = 0 Then
                                                BETA = 90 - DS(WP(P).DS_Index).Supports(MgS).Angle
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    Else
                                        BETA = WSEC(M3Start).Beta
                                    End If
                                End If

                                ' Fixed nodes are copied from NN. Variable nodes take X and Y from
                                ' NV and Z from its stage MyN entry, though only X and Y affect
                                ' the plan.
                                If WP(P).SEGS(jj).IsVar1 = False Then
                                    N1 = NN(WP(P).SEGS(jj).N1)
                                Else
                                    N1.X = NV(WP(P).SEGS(jj).N1).X
                                    N1.Y = NV(WP(P).SEGS(jj).N1).Y
                                    N1.Z = NV(WP(P).SEGS(jj).N1).Z(MyN)
                                End If

                                If WP(P).SEGS(jj).IsVar2 = False Then
                                    N2 = NN(WP(P).SEGS(jj).N2)
                                Else
                                    N2.X = NV(WP(P).SEGS(jj).N2).X
                                    N2.Y = NV(WP(P).SEGS(jj).N2).Y
                                    N2.Z = NV(WP(P).SEGS(jj).N2).Z(MyN)
                                End If

                                '------------------------------------
                                'Draw Every Element of the 3D Wall
                                '------------------------------------
                                DrawPlan_WaleSegment(g, WS(I), WSEC, N1, N2, MyG, MyI, MyHeight, MyWidth, Xo, Yo, SCLP, SCL, BETA, -1, True)

                            Next

                        Catch ex As Exception


                        End Try

                    End If
                End If

            Next

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Draws each strut that GEN3D_SupportIsActive reports active at stage MyN. It tries
    ''' DrawPlan_3DStrutFromPerimeter first and falls back to DrawPlan_3DStrut when that returns
    ''' False.
    ''' </summary>
    Public Sub DrawPlan_3DStruts(ByRef g As Graphics, ByRef MyN As Integer, ByRef STR3D() As Strut3D, ByRef NN() As NODE, ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByRef MyHeight As Integer, ByRef MyWidth As Integer, ByRef Xo As Double, ByRef Yo As Double, ByRef SCLP As Double, ByRef SCL As Double, ByRef WLS() As WaleSegment, ByRef WP() As WallPerimeter, ByRef PER() As Perimeter3D, ByRef NV() As NODE_VAR)
        ' Calling Point: DrawPlan_3DView
        ' Calls Point: MOD_Draw2DPlan.vb -> DrawPlan_3DStrutFromPerimeter - DrawPlan_3DStrut
        Dim alpha As Double
        Try
            Dim i As Integer
            Dim GG As Boolean

            ' The loop bound is taken from Struts3D while each strut is read from STR3D, and the
            ' node array passed on is NODES.
            For i = 0 To Struts3D.GetUpperBound(0)

                GG = GEN3D_SupportIsActive(MyN, STR3D(i), WallPerimeters, WLS, DesignSections)

                If GG Then

                    Dim Flag1 As Boolean = False
                    ' alpha goes in ByRef as BETA, and DrawPlan_3DStrut overwrites it, so its
                    ' value carries over to later struts.
                    Flag1 = DrawPlan_3DStrutFromPerimeter(MyN, g, STR3D(i), NODES, MyG, MyI, MyHeight, MyWidth, Xo, Yo, SCLP, SCL, alpha, 0, True, WLS, WP, PER, NV)

                    If Flag1 = False Then
                        ' C_Off 0 with AutoC_off True leaves C_offLC at 0, so the strut is drawn
                        ' centered on its node line.
                        DrawPlan_3DStrut(g, STR3D(i), NODES, MyG, MyI, MyHeight, MyWidth, Xo, Yo, SCLP, SCL, alpha, 0, True, WLS)
                    End If

                End If

            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Draws one strut from STR3D.N1 to N2. An end tied to a wale is instead placed at an offset
    ''' along that wale, with its end cut skewed to meet the wale. When GenMultiple is set, the
    ''' strut is repeated at spacing S.
    ''' </summary>
    Public Sub DrawPlan_3DStrut(ByRef g As Graphics, ByRef STR3D As Strut3D, ByRef NN() As NODE, ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByRef MyHeight As Integer, ByRef MyWidth As Integer, ByRef Xo As Double, ByRef Yo As Double, ByRef SCLP As Double, ByRef SCL As Double, ByRef BETA As Double, ByRef C_Off As Double, ByRef AutoC_off As Boolean, ByRef WLS() As WaleSegment)
        ' Calling Point from: DrawPlan_3DStruts
        ' Calls Points: DrawPlan_ConcreteBeam and DrawPlan_Beam

        Dim IsConcrete As Boolean = True

        Try
            Dim MgS As Integer = STR3D.SP_Index
            ' SP_Index: Support Index
            Dim j As Integer
            Dim K As Integer
            Dim num1 As Integer
            Dim num2 As Integer
            Dim N_1 As NODE = NN(STR3D.N1) 'left side
            Dim N_2 As NODE = NN(STR3D.N2) 'Right side
            Dim Alpha As Double = 0 'left side
            Dim Alpha2 As Double = 0 'right side
            '---------------------------------------------------------

            Dim OXX1 As Double = 0.0
            Dim OXX2 As Double = 0.0
            ' OXX1 and OXX2 are the current distances along each wale, and they grow by S for each
            ' repeated strut.
            If STR3D.UseWaleN1 Then OXX1 = STR3D.OFFset1
            If STR3D.UseWaleN2 Then OXX2 = STR3D.OFFset2

            Dim N_1w As NODE
            Dim N_2w As NODE

            Dim dttW As Double
            Dim dtt As Double
            Dim DLwale1 As Double
            Dim DLwale2 As Double

' Restart point for repeated struts: everything below is recomputed from OXX1 and OXX2 on each
' pass.
Goouut:

            '----------------------
            If STR3D.UseWaleN1 Then


                ' The offset is measured from the wale end that matches the strut's N1, or from
                ' the wale's N2 if neither end matches. N_1w is that start end and N_2w the far
                ' end.
                If STR3D.N1 = WLS(STR3D.WL1_Index).N1 Then
                    j = WLS(STR3D.WL1_Index).N1
                Else
                    j = WLS(STR3D.WL1_Index).N2
                End If


                If j = WLS(STR3D.WL1_Index).N1 Then
                    N_1w = NN(WLS(STR3D.WL1_Index).N1)
                    N_2w = NN(WLS(STR3D.WL1_Index).N2)
                Else
                    N_1w = NN(WLS(STR3D.WL1_Index).N2)
                    N_2w = NN(WLS(STR3D.WL1_Index).N1)
                End If

                ' The step direction divides plan X and Y by the 3D wale length, so a sloping wale
                ' shortens the plan step. For example, a wale from (0,0,0) to (10,0,0) with OXX1 2
                ' puts N_1 at (2,0).
                DLwale1 = Math.Sqrt((N_2w.X - N_1w.X) ^ 2 + (N_2w.Y - N_1w.Y) ^ 2 + (N_2w.Z - N_1w.Z) ^ 2)
                dttW = (N_2w.X - N_1w.X) / DLwale1
                dtt = (N_2w.Y - N_1w.Y) / DLwale1

                N_1.X = N_1w.X + OXX1 * dttW
                N_1.Y = N_1w.Y + OXX1 * dtt

            End If

            If STR3D.UseWaleN2 Then

                ' Same placement for the N2 end, using WL2_Index and OXX2.
                If STR3D.N2 = WLS(STR3D.WL2_Index).N1 Then
                    K = WLS(STR3D.WL2_Index).N1
                Else
                    K = WLS(STR3D.WL2_Index).N2
                End If

                If K = WLS(STR3D.WL2_Index).N1 Then
                    N_1w = NN(WLS(STR3D.WL2_Index).N1)
                    N_2w = NN(WLS(STR3D.WL2_Index).N2)
                Else
                    N_1w = NN(WLS(STR3D.WL2_Index).N2)
                    N_2w = NN(WLS(STR3D.WL2_Index).N1)
                End If

                DLwale2 = Math.Sqrt((N_2w.X - N_1w.X) ^ 2 + (N_2w.Y - N_1w.Y) ^ 2 + (N_2w.Z - N_1w.Z) ^ 2)
                dttW = (N_2w.X - N_1w.X) / DLwale2
                dtt = (N_2w.Y - N_1w.Y) / DLwale2

                N_2.X = N_1w.X + OXX2 * dttW
                N_2.Y = N_1w.Y + OXX2 * dtt

            End If

            If STR3D.UseWaleN1 Then
                ' The returned angle is converted from radians to degrees and reduced by 90, so a
                ' right angle gives an end cut of 0, which is a square end.
                Alpha = Mod_Math.FindAngle_From3Points(N_1.X, N_1.Y, N_2.X, N_2.Y, NN(j).X, NN(j).Y) * 180 / Math.PI
                Alpha -= 90
            End If

            If STR3D.UseWaleN2 Then
                Alpha2 = Mod_Math.FindAngle_From3Points(N_2.X, N_2.Y, N_1.X, N_1.Y, NN(K).X, NN(K).Y) * 180 / Math.PI
                Alpha2 -= 90
            End If


            ' Concrete struts draw with Slabs(SP_Index) at BETA 0, so their width is Bf. Steel
            ' struts are converted from Struts(SP_Index) by Pass_Strut_To_Beam and drawn at that
            ' strut's Rotation. BETA is ByRef, so the caller's variable changes as well.
            If STR3D.IsConcrete = True Then

                '---------------------------------
                'Transform it to a Concrete Beam
                '---------------------------------

                BETA = 0
                DrawPlan_ConcreteBeam(g, Slabs(MgS), Xo, Yo, MyG, SCLP, SCL, N_1, N_2, BETA, C_Off, AutoC_off, Alpha, Alpha2)

            Else

                '---------------------------------
                'Transform it to a Steel Beam
                '---------------------------------

                Dim MyBM As SteelBeam

                Pass_Strut_To_Beam(Struts(MgS), MyBM)
                BETA = Struts(MgS).Rotation
                DrawPlan_Beam(g, MyBM, Xo, Yo, MyG, SCLP, SCL, N_1, N_2, BETA, C_Off, AutoC_off, Alpha, Alpha2)

            End If


            ' num1 is how many struts fit: the smaller number of whole S steps left on either wale
            ' after its offset, plus one for the first strut. num2 counts the struts drawn,
            ' starting from 0. For example, DLwale1 10, OFFset1 1, DLwale2 12, OFFset2 2 and S 3
            ' give num1 = 4, with struts at offsets 1, 4, 7, 10 and 2, 5, 8, 11.
            If STR3D.GenMultiple And STR3D.UseWaleN1 And STR3D.UseWaleN2 Then

                ' Each quotient is rounded down before it is stored in the Integer num1, so a
                ' quotient of 3.6 counts as 3. num1 is rebuilt from OFFset1 and OFFset2 on
                ' every pass, not from OXX1, so it stays fixed. An S of zero gives an infinite
                ' quotient whose conversion throws, and the Catch ends the sub after the first
                ' strut.
                num1 = CInt(Math.Floor((DLwale1 - STR3D.OFFset1) / STR3D.S))
                num1 = CInt(Math.Min(num1, Math.Floor((DLwale2 - STR3D.OFFset2) / STR3D.S)))
                num1 += 1
                num2 += 1

                ' The jump back repeats while fewer than num1 struts have been drawn, moving both
                ' ends along by S each time.
                If num2 < num1 Then
                    OXX1 += STR3D.S
                    OXX2 += STR3D.S

                    GoTo Goouut
                End If

            End If

        Catch ex As Exception

        End Try
    End Sub

#End Region

End Module
