' Draws rectangular slab or beam sections with their rebars through GDI+, and computes capacities
' for circular and pipe-encased reinforced concrete columns and for plain concrete sections. The
' drawing routines centre a D-by-Bf rectangle on (Xo, Yo), optionally rotate it by THETA degrees,
' and then place the bars of each top and bottom layer evenly across Bf. For columns,
' CIRCOL_MultCONV converts a slab copy to imperial units and calls CIRCOL_Mult. CIRCOL_Mult places
' the bars on a circle with CONC_COL_DetRebarXY, compares the load with an axial limit from
' CIRCOL_Pn, and then calls CIRCOL_FindEB and CIRCOL_Mo, which use the circular-segment helpers
' CIRCOL_Aseg and CIRCOL_Xave. Shared module state read here includes MODprojectInfo.GeneralInfo,
' EnableOnlyTrench and the ConcreteCodes array.
Imports System.Math
Imports System.Drawing.Drawing2D
Imports NORNETO.MOD_Slabs
Partial Module MOD_Concrete

    Partial Public Class ConcreteCode


        Public Name As String
        Public Index As Integer
        Public Edition As String
        Public IsAllowable As Boolean
        Public Fb As Double
        Public Fv As Double
        Public Fa As Double
        Public Ft As Double
        Public UsesGamma As Boolean


        Public gConc As Double
        Public gSteel As Double

        Public UseCaver As Boolean
        Public CaverDes As String
        Public CaverDominiumDES As String
        Public Mcubic As Double

        Public HasRelevantOppositeCode As Boolean

        Public RelevantCodeIndex As Integer
        'CRACKING PARAMETERS
        Public EnableCrackingParameters As Boolean
        Public HasCrackingCheck As Boolean
        Public Crack_K1 As Double
        Public Crack_K2 As Double
        Public Crack_K3 As Double
        Public Crack_K4 As Double
        Public Crack_KTL As Double
        Public Crack_KTS As Double
        Public FIS_Allow As Double
        Public Crack_AllowWidth_ShortTerm As Double
        Public Crack_AllowWidth_LongTerm As Double

        Public UseDeepShearCodes As Boolean
        Public FS_Live As Double
        Public FS_Dead As Double


        ''' <summary>
        ''' Defaults leave a code with neutral factors: Fb, Fv, Fa, Ft, gConc and gSteel are all 1.
        ''' Index is -1, which lies outside any array index. The cracking constants, allowable crack
        ''' widths and load factors (dead 1.2, live 1.6) hold until a caller overwrites them.
        ''' </summary>
        Sub New()
            Me.Name = "NO"
            Me.Edition = "N/A"
            Me.IsAllowable = False
            Me.Fb = 1
            Me.Fv = 1
            Me.Fa = 1
            Me.Ft = 1
            Me.Mcubic = 0.83
            Me.UsesGamma = False
            Me.gConc = 1.0
            Me.gSteel = 1.0
            Me.UseCaver = False
            Me.CaverDes = "N/A"
            Me.CaverDominiumDES = "N/A"
            Me.Index = -1

            Me.HasCrackingCheck = False
            Me.Crack_K1 = 0.8
            Me.Crack_K2 = 0.5
            Me.Crack_K3 = 3.4
            Me.Crack_K4 = 0.425
            Me.Crack_KTL = 0.4
            Me.Crack_KTS = 0.6
            Me.FIS_Allow = 0.8

            Me.Crack_AllowWidth_ShortTerm = 0.3
            Me.Crack_AllowWidth_LongTerm = 0.2
            Me.UseDeepShearCodes = False
            Me.FS_Dead = 1.2
            Me.FS_Live = 1.6

        End Sub
    End Class
    ''' <summary>
    ''' Fills and outlines the section rectangle, and returns there when EnableOnlyTrench is set.
    ''' Otherwise it draws intermediate bars as thick lines spanning the depth, then top and bottom
    ''' bars as filled circles. SCL converts model length to pixels, and THETA is in degrees.
    ''' </summary>
    Public Sub Draw_SlabSection(ByRef g As System.Drawing.Graphics, ByRef S As MOD_Slabs.Slab, ByRef THETA As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef SCL As Double, ByRef Fcolor As System.Drawing.Color)
        Dim sX() As Integer
        Dim sY() As Integer
        ReDim sX(3)
        ReDim sY(3)
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim X2 As Integer
        Dim Y2 As Integer
        Dim X3 As Double
        Dim Y3 As Integer
        Dim X4 As Integer
        Dim Y4 As Integer

        Dim Rx As Integer
        Dim Ry As Integer

        Dim hrebar As Integer
        Dim I As Integer, E As Integer, S1%
        Dim xc As Double, XX As Double, xctmp As Double
        Dim sb As New System.Drawing.SolidBrush(Fcolor)
        Dim mypen As New System.Drawing.Pen(System.Drawing.Color.Black)
        Dim z As New System.Drawing.Drawing2D.GraphicsPath
        Dim fconv As Double
        Dim fT As Double
        fconv = 12.0
        If MODprojectInfo.GeneralInfo.UnitSystem >= 2 Then fconv = MODprojectInfo.GeneralInfo.ConvLD

        Dim THETArd As Double
        Dim SCLinches As Double
        SCLinches = SCL / fconv


        'Draw Concrete Shape
        Dim Xv(3) As Double
        Dim Yv(3) As Double

        ' Vertices sit around the origin, with X along depth D and Y along width Bf. This lets one
        ' rotation about (0,0) turn the whole section before it is shifted to (Xo, Yo).
        Xv(0) = -0.5 * S.D : Yv(0) = -0.5 * S.Bf
        Xv(1) = 0.5 * S.D : Yv(1) = Yv(0)
        Xv(2) = Xv(1) : Yv(2) = 0.5 * S.Bf
        Xv(3) = Xv(0) : Yv(3) = Yv(2)

        ' THETArd is set only when THETA is non-zero, and every later use of it sits inside a
        ' THETA <> 0 branch, so it is never read while it is unset.
        If THETA <> 0.0 Then
            THETArd = THETA * PI / 180
            Rotate_CoordinatesMult(Xv, Yv, 0.0, 0.0, THETArd)
        End If

        I = 0
        ' Screen point = origin + model coordinate × SCL, rounded by CInt; the four sX/sY points
        ' become the closed outline.
        sX(I) = CInt(Xo + Xv(I) * SCL) : sY(I) = CInt(Yo + Yv(I) * SCL)

        Rx = CInt(S.Bf * SCL)
        Ry = CInt(S.D * SCL)


        X1 = sX(I) : Y1 = sY(I)
        For I = 1 To 3
            sX(I) = CInt(Xo + Xv(I) * SCL) : sY(I) = CInt(Yo + Yv(I) * SCL)
            z.AddLine(X1, Y1, sX(I), sY(I))
            X1 = sX(I) : Y1 = sY(I)
        Next
        ' The closing segment back to vertex 0 makes the path a closed quadrilateral, so FillPath
        ' shades the full area.
        z.AddLine(X1, Y1, sX(0), sY(0))

        g.FillPath(sb, z)
        g.DrawPath(mypen, z)
        sb.Dispose()
        z.Dispose()
        '=======================================================

        If EnableOnlyTrench = True Then mypen.Dispose() : Exit Sub

        'Draw Intermediate rebars (For HEAVY beams only)
        If S.Sh > 0.0 And S.Rv.Ast > 0.0 And S.Sh > (3 * S.Rv.D) Then
            ' Pen width equals the bar diameter in pixels. A bar narrower than half a pixel rounds
            ' to 0 and is skipped.
            hrebar = CInt(S.Rv.D * SCL)
            If hrebar > 0 Then
                mypen.Color = System.Drawing.Color.DarkGray
                mypen.Width = hrebar
                fT = S.Sh
                ' fconv is reused here as the running Y position across the width. Example: Bf =
                ' 36, Sh = 12, Rv.D = 0.75 starts at 12.375, then goes to 0.375 and -11.625. The
                ' next value, -23.625, fails the > -18 test, so three lines are drawn.
                fconv = 0.5 * S.Bf - 0.5 * fT + S.Rv.D / 2
                ' Unrotated line ends sit at the top cover (-(D/2 - Ctop)) and the bottom cover
                ' (+(D/2 - Cbot)) along the depth axis. Both always use the first layer's covers.
                Y4 = CInt(Xo - (0.5 * S.D - S.Ctop(0)) * SCL)
                Y1 = CInt(Xo + (0.5 * S.D - S.Cbot(0)) * SCL)

                Do While fconv > -0.5 * S.Bf
                    X2 = CInt(Yo + fconv * SCL)

                    xc = -(0.5 * S.D - S.Ctop(0))
                    XX = fconv

                    X1 = CInt(Yo + fconv * SCL)

                    X3 = 0.5 * S.D - S.Cbot(0)
                    xctmp = fconv


                    ' When rotated, both ends are recomputed from the model coordinates. Y1 then
                    ' takes the top end and Y4 the bottom end, the reverse of the unrotated case,
                    ' but the drawn segment is the same.
                    If THETA <> 0.0 Then
                        Rotate_Coordinates(xc, XX, 0.0, 0.0, THETArd)
                        Y1 = CInt(Xo + xc * SCL)
                        X2 = CInt(Yo + XX * SCL)
                        Rotate_Coordinates(X3, xctmp, 0.0, 0.0, THETArd)
                        Y4 = CInt(Xo + X3 * SCL)
                        X1 = CInt(Yo + xctmp * SCL)

                    End If

                    g.DrawLine(mypen, Y1, X2, Y4, X1)


                    fconv = fconv - fT
                Loop
            End If
        End If
        mypen.Dispose()
        '=====================================================================


        'Draw TOP Rebars
        For S1 = 0 To S.NRtop.GetUpperBound(0)
            ' A layer is drawn only for a positive bar count below 200 and a positive width. The
            ' cap bounds the loop, because the spacing Bf/NRtop shrinks as the count grows.
            If S.NRtop(S1) > 0.0 And S.Bf > 0.0 And S.NRtop(S1) < 200 Then
                ' Bars sit at the centres of NRtop equal strips. Example: Bf = 12, NRtop = 4 gives
                ' fT = 3 and positions 4.5, 1.5, -1.5, -4.5; the next value, -7.5, ends the loop.
                fT = S.Bf / S.NRtop(S1)
                fconv = 0.5 * S.Bf - 0.5 * fT
                Y4 = CInt(Xo - (0.5 * S.D - S.Ctop(S1)) * SCL)
                Do While fconv > -0.5 * S.Bf


                    X2 = CInt(Yo + fconv * SCL)

                    xc = -(0.5 * S.D - S.Ctop(S1))
                    XX = fconv

                    If THETA <> 0.0 Then
                        Rotate_Coordinates(xc, XX, 0.0, 0.0, THETArd)
                        Y4 = CInt(Xo + xc * SCL)
                        X2 = CInt(Yo + XX * SCL)
                    End If
                    ' Draw_Rebar takes the depth-direction pixel as its first coordinate and the
                    ' width-direction pixel as its second, matching the outline's X = depth
                    ' layout.
                    Draw_Rebar(g, S.RTop(S1), Y4, X2, SCL, System.Drawing.Color.Black)

                    fconv = fconv - fT
                Loop
            End If
        Next

        'Draw bottom Rebars
        For S1 = 0 To S.RBot.GetUpperBound(0)
            If S.NRbot(S1) > 0.0 And S.Bf > 0.0 And S.NRbot(S1) < 200 Then
                fT = S.Bf / S.NRbot(S1)

                fconv = 0.5 * S.Bf - 0.5 * fT

                Y1 = CInt(Xo + (0.5 * S.D - S.Cbot(S1)) * SCL)

                Do While fconv > -0.5 * S.Bf

                    X2 = CInt(Yo + fconv * SCL)

                    X3 = 0.5 * S.D - S.Cbot(S1)
                    xctmp = fconv

                    If THETA <> 0.0 Then
                        Rotate_Coordinates(X3, xctmp, 0.0, 0.0, THETArd)
                        Y1 = CInt(Xo + X3 * SCL)
                        X2 = CInt(Yo + xctmp * SCL)
                    End If
                    Draw_Rebar(g, S.RBot(S1), Y1, X2, SCL, System.Drawing.Color.Black)

                    fconv = fconv - fT
                Loop
            End If
        Next S1


    End Sub
    ''' <summary>
    ''' Same outline and top/bottom bars as the other overload, with a caller-chosen outline colour
    ''' and optional dashed outline. It does not check EnableOnlyTrench, draws no intermediate bars
    ''' and has no 200-bar cap. Bars are always black.
    ''' </summary>
    Public Sub Draw_SlabSection(ByRef g As System.Drawing.Graphics, ByRef S As MOD_Slabs.Slab, ByRef THETA As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef SCL As Double, ByRef Fcolor As System.Drawing.Color, ByRef Lcolor As System.Drawing.Color, ByRef UseDashB As Boolean)
        Dim sX() As Integer
        Dim sY() As Integer
        ReDim sX(3)
        ReDim sY(3)
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim X2 As Integer
        Dim Y2 As Integer
        Dim X3 As Double
        Dim Y3 As Integer
        Dim X4 As Integer
        Dim Y4 As Integer

        Dim Rx As Integer
        Dim Ry As Integer

        Dim I As Integer, E As Integer, S1%
        Dim xc As Double, XX As Double, xctmp As Double
        Dim sb As New System.Drawing.SolidBrush(Fcolor)
        Dim mypen As New System.Drawing.Pen(Lcolor)
        If UseDashB = True Then mypen.DashStyle = Drawing2D.DashStyle.Dash
        Dim z As New System.Drawing.Drawing2D.GraphicsPath
        Dim fconv As Double
        Dim fT As Double
        fconv = 12.0
        If MODprojectInfo.GeneralInfo.UnitSystem >= 2 Then fconv = MODprojectInfo.GeneralInfo.ConvLD

        Dim THETArd As Double
        Dim SCLinches As Double
        SCLinches = SCL / fconv

        'Draw Concrete Shape
        Dim Xv(3) As Double
        Dim Yv(3) As Double

        Xv(0) = -0.5 * S.D : Yv(0) = -0.5 * S.Bf
        Xv(1) = 0.5 * S.D : Yv(1) = Yv(0)
        Xv(2) = Xv(1) : Yv(2) = 0.5 * S.Bf
        Xv(3) = Xv(0) : Yv(3) = Yv(2)

        If THETA <> 0.0 Then
            THETArd = THETA * PI / 180
            Rotate_CoordinatesMult(Xv, Yv, 0.0, 0.0, THETArd)
        End If

        I = 0
        sX(I) = CInt(Xo + Xv(I) * SCL) : sY(I) = CInt(Yo + Yv(I) * SCL)

        Rx = CInt(S.Bf * SCL)
        Ry = CInt(S.D * SCL)


        X1 = sX(I) : Y1 = sY(I)
        For I = 1 To 3
            sX(I) = CInt(Xo + Xv(I) * SCL) : sY(I) = CInt(Yo + Yv(I) * SCL)
            z.AddLine(X1, Y1, sX(I), sY(I))
            X1 = sX(I) : Y1 = sY(I)
        Next
        z.AddLine(X1, Y1, sX(0), sY(0))

        g.FillPath(sb, z)
        g.DrawPath(mypen, z)
        sb.Dispose()
        z.Dispose()
        ' The pen is disposed right after the outline because the bar drawing below uses
        ' Draw_Rebar's own brush.
        mypen.Dispose()
        '=======================================================


        'Draw TOP Rebars
        For S1 = 0 To S.NRtop.GetUpperBound(0)
            If S.NRtop(S1) > 0.0 And S.Bf > 0.0 Then
                fT = S.Bf / S.NRtop(S1)
                fconv = 0.5 * S.Bf - 0.5 * fT
                Y4 = CInt(Xo - (0.5 * S.D - S.Ctop(S1)) * SCL)
                Do While fconv > -0.5 * S.Bf


                    X2 = CInt(Yo + fconv * SCL)

                    xc = -(0.5 * S.D - S.Ctop(S1))
                    XX = fconv

                    If THETA <> 0.0 Then
                        Rotate_Coordinates(xc, XX, 0.0, 0.0, THETArd)
                        Y4 = CInt(Xo + xc * SCL)
                        X2 = CInt(Yo + XX * SCL)
                    End If
                    Draw_Rebar(g, S.RTop(S1), Y4, X2, SCL, System.Drawing.Color.Black)

                    fconv = fconv - fT
                Loop
            End If
        Next

        'Draw bottom Rebars
        For S1 = 0 To S.RBot.GetUpperBound(0)
            If S.NRbot(S1) > 0.0 And S.Bf > 0.0 Then
                fT = S.Bf / S.NRbot(S1)

                fconv = 0.5 * S.Bf - 0.5 * fT

                Y1 = CInt(Xo + (0.5 * S.D - S.Cbot(S1)) * SCL)

                Do While fconv > -0.5 * S.Bf

                    X2 = CInt(Yo + fconv * SCL)

                    X3 = 0.5 * S.D - S.Cbot(S1)
                    xctmp = fconv

                    If THETA <> 0.0 Then
                        Rotate_Coordinates(X3, xctmp, 0.0, 0.0, THETArd)
                        Y1 = CInt(Xo + X3 * SCL)
                        X2 = CInt(Yo + xctmp * SCL)
                    End If
                    Draw_Rebar(g, S.RBot(S1), Y1, X2, SCL, System.Drawing.Color.Black)

                    fconv = fconv - fT
                Loop
            End If
        Next S1


    End Sub
    ''' <summary>
    ''' Appends only the rotated, scaled section outline to the caller's path, using the same vertex
    ''' order as Draw_SlabSection. Nothing is drawn, and the caller keeps ownership of grp.
    ''' </summary>
    Public Sub GeneratePath_SlabSection(ByRef grp As System.Drawing.Drawing2D.GraphicsPath, ByRef S As MOD_Slabs.Slab, ByRef THETA As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef SCL As Double)
        Dim sX() As Integer
        Dim sY() As Integer
        ReDim sX(3)
        ReDim sY(3)
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim X2 As Integer
        Dim Y2 As Integer
        Dim X3 As Integer
        Dim Y3 As Integer
        Dim X4 As Integer
        Dim Y4 As Integer

        Dim Rx As Integer
        Dim Ry As Integer
        Dim I As Integer, E As Integer, S1, xc As Integer
        Dim fconv As Double
        Dim fT As Double
        fconv = 12.0
        If MODprojectInfo.GeneralInfo.UnitSystem >= 2 Then fconv = MODprojectInfo.GeneralInfo.ConvLD

        Dim THETArd As Double
        Dim SCLinches As Double
        SCLinches = SCL / fconv

        'Draw Concrete Shape
        Dim Xv(3) As Double
        Dim Yv(3) As Double

        Xv(0) = -0.5 * S.D : Yv(0) = -0.5 * S.Bf
        Xv(1) = 0.5 * S.D : Yv(1) = Yv(0)
        Xv(2) = Xv(1) : Yv(2) = 0.5 * S.Bf
        Xv(3) = Xv(0) : Yv(3) = Yv(2)

        If THETA <> 0.0 Then
            THETArd = THETA * PI / 180
            Rotate_CoordinatesMult(Xv, Yv, 0.0, 0.0, THETArd)
        End If

        I = 0
        sX(I) = CInt(Xo + Xv(I) * SCL) : sY(I) = CInt(Yo + Yv(I) * SCL)

        Rx = CInt(S.Bf * SCL)
        Ry = CInt(S.D * SCL)


        X1 = sX(I) : Y1 = sY(I)
        For I = 1 To 3
            sX(I) = CInt(Xo + Xv(I) * SCL) : sY(I) = CInt(Yo + Yv(I) * SCL)
            grp.AddLine(X1, Y1, sX(I), sY(I))
            X1 = sX(I) : Y1 = sY(I)
        Next
        grp.AddLine(X1, Y1, sX(0), sY(0))

    End Sub
    ''' <summary>
    ''' Draws a bar as a filled circle of radius R.D × SCL / 2 pixels, rounded, centred on (Xo, Yo).
    ''' Radii that round below one pixel draw nothing.
    ''' </summary>
    Public Sub Draw_Rebar(ByRef g As System.Drawing.Graphics, ByRef R As Rebar, ByRef Xo As Integer, ByRef Yo As Integer, ByRef SCL As Double, ByRef Fcolor As System.Drawing.Color)
        Dim rr As Double
        Dim I As Integer

        rr = R.D * SCL / 2.0
        I = CInt(rr)

        Dim sb As New System.Drawing.SolidBrush(Fcolor)
        If I >= 1 Then
            g.FillEllipse(sb, Xo - I, Yo - I, 2 * I, 2 * I)
        End If
        sb.Dispose()
    End Sub


    ''' <summary>
    ''' Places nR bars evenly on a circle of radius rR: X = rR·sin, Y = rR·cos, starting at (0, rR).
    ''' Example: nR = 4, rR = 5 gives about (0,5), (5,0), (0,-5), (-5,0). Both arrays are
    ''' reallocated to length nR.
    ''' </summary>
    Public Sub CONC_COL_DetRebarXY(ByRef XR() As Double, ByRef YR() As Double, ByVal nR As Integer, ByVal rR As Double)
        Dim I As Integer
        Dim anglerd As Double
        anglerd = 2 * PI / nR

        ReDim XR(nR - 1)
        ReDim YR(nR - 1)

        For I = 0 To nR - 1
            YR(I) = rR * Cos(anglerd * I) : XR(I) = rR * Sin(anglerd * I)
        Next I


    End Sub
    ''' <summary>
    ''' Area of a circular segment of diameter D whose half-angle at the centre is alpha (radians).
    ''' Example: alpha = π/2 gives πD²/8, a half circle.
    ''' </summary>
    Public Function CIRCOL_Aseg(ByRef alpha As Double, ByRef D As Double) As Double
        CIRCOL_Aseg = D * D * (alpha - Sin(alpha) * Cos(alpha)) / 4
    End Function
    ''' <summary>
    ''' First moment of the same segment about the circle's centre, (2/3)r³sin³alpha with r = D/2.
    ''' </summary>
    Public Function CIRCOL_Qo(ByRef alpha As Double, ByRef D As Double) As Double
        CIRCOL_Qo = (D ^ 3) * (Sin(alpha) ^ 3) / 12
    End Function
    ''' <summary>
    ''' At alpha = π this gives πD⁴/64, the full circle's second moment about a diameter.
    ''' </summary>
    Public Function CIRCOL_Io(ByRef alpha As Double, ByRef D As Double) As Double
        CIRCOL_Io = (D ^ 4) * (4 * alpha - Sin(4 * alpha)) / 256
    End Function
    ''' <summary>
    ''' Centroid distance of the segment from the centre, found as first moment over area. Example:
    ''' alpha = π/2 gives 2D/(3π).
    ''' </summary>
    Public Function CIRCOL_Xave(ByRef alpha As Double, ByRef D As Double) As Double
        Dim A As Double = CIRCOL_Aseg(alpha, D)
        CIRCOL_Xave = (D ^ 3) * (Sin(alpha) ^ 3) / (12 * A)
    End Function
    ''' <summary>
    ''' Builds the strain profile that puts ECU at the +D/2 fibre and -EY at the bar with the
    ''' smallest X. It sums the clamped bar forces and the 0.85·Fc segment force into Pb, and their
    ''' moments about the block boundary B into Mb. It returns Mb/(D/2). Pb and Mb are returned
    ''' ByRef.
    ''' </summary>
    Public Function CIRCOL_FindEB(ByRef XR() As Double, ByRef YR() As Double, ByRef AR() As Double, ByRef D As Double, ByRef Fy As Double, ByRef Fc As Double, ByRef Es As Double, ByRef nFY As Double, ByRef Pb As Double, ByRef Mb As Double) As Double

        Dim I As Integer, II As Integer
        Dim EY As Double
        EY = Fy / Es
        Dim ECU As Double
        ECU = 0.003
        Dim ETL As Double

        Dim ybar As Double, x As Double, Eb As Double
        Dim XminTL As Double : XminTL = XR(0)
        Dim XminIndex As Integer
        Dim N As Integer = XR.GetUpperBound(0)

        Dim fi(N) As Double
        Dim Cfs(N) As Double

        Dim FSUM As Double, MSUM As Double, a As Double, B As Double
        Dim Aseg As Double, Xc As Double, FcAseg As Double
        'Determine X min (Positive is tension and negative is compression 11-27-2007)
        For I = 0 To N
            If XR(I) < XminTL Then
                II = I
                XminTL = XR(I)
            End If
        Next I

        ' ETL is the strain gradient from the +D/2 fibre down to the extreme bar. Example: Fy =
        ' 60, Es = 29000 gives EY = 0.002069; with D = 20 and XminTL = -8, ETL = 0.005069/18 =
        ' 0.0002816.
        ETL = (ECU + EY) / (D / 2 + Abs(XminTL))

        ' Continuing the example, ybar = 10 - 0.003/0.0002816 ≈ -0.65. The strain is zero there,
        ' and it is ECU at +D/2.
        ybar = D / 2 - ECU / ETL  'This is the location of the neutral axis
        For I = 0 To N

            ' Bar strain is linear in X about ybar and clamped to ±EY, so no bar carries more than
            ' AR·Fy.
            Cfs(I) = (XR(I) - ybar) * ETL
            If Cfs(I) < 0 And Cfs(I) < -EY Then Cfs(I) = -EY
            If Cfs(I) > 0 And Cfs(I) > EY Then Cfs(I) = EY
            fi(I) = AR(I) * Cfs(I) * Es
        Next
        'Find Faverage = 0.85 * Fc
        a = 0.85
        ' The depth from the +D/2 edge to the neutral axis is scaled by 0.85 to give the block
        ' depth. B is where the block ends, measured from the centre (example: 10.65 × 0.85 =
        ' 9.05, so B ≈ 0.95). Acos needs B within ±D/2.
        x = -ybar + D / 2
        x = x * a
        B = D / 2 - x
        Aseg = CIRCOL_Aseg(Acos(B / (0.5 * D)), D)
        Xc = CIRCOL_Xave(Acos(B / (0.5 * D)), D)
        FcAseg = 0.85 * Aseg * Fc

        ''sum and determine Pb (TOTAL LOADS)
        For I = 0 To N
            FSUM = FSUM + fi(I)
        Next I
        FSUM = FSUM + FcAseg
        Pb = FSUM
        'sum and determine Mb
        For I = 0 To N
            ' Moments are taken about B, so the concrete lever arm is the segment centroid Xc
            ' minus B.
            MSUM = MSUM + fi(I) * (XR(I) - B)
        Next I
        MSUM = MSUM + FcAseg * (Xc - B)
        Mb = MSUM
        Eb = MSUM / (0.5 * D)

        CIRCOL_FindEB = Eb

    End Function
    ''' <summary>
    ''' Bars use the first top layer: NRtop(0) bars of RTop(0) on a circle whose diameter is S.D
    ''' minus twice Ctop(0). A load above the axial limit returns 0. Only P = 0 reaches CIRCOL_Mo;
    ''' any other P at or below the limit leaves the result at 0. Every path ends by multiplying by
    ''' 0.9.
    ''' </summary>
    Public Function CIRCOL_Mult(ByRef S As MOD_Slabs.Slab, ByVal MyU As Integer, ByVal P As Double, ByVal R_Spiral As Boolean, ByVal Fspy As Double, ByVal Asp As Double, ByRef EyREB As Double, ByRef MyI As MODprojectInfo.ProjectInformation) As Double
        '   *
        ' *  EXACT DESIGN CHART FOR CIRCULAR COLUMN  *
        '   *
        ' *  Column is defined by shape dimensions.  *
        '  *     N - TOTAL NUMBER OF BAR SIZE          *
        ' *     - TOTAL BAR NUMBER AND SIZE TABLE.    *
        '  *   REQUIRED MOMENTS AND AXIALS             *
        '  *     ES  - STEEL MODULUS OF ELASTICITY     *
        '  *     EC  - CONCRETE MODULUS OF ELASTICITY  *
        '   *

        Dim XR As Integer
        Dim n As Integer = CInt(S.NRtop(0))

        Dim nn As Double
        Dim D As Double
        Dim dg As Double
        Dim AR() As Double, XRR() As Double, YRR() As Double
        Dim I As Integer

        ' *   ALLOWABLE DESIGN AXIAL                *
        Dim ES As Double
        ES = 29000.0

        Dim CU2L As Double

        Dim Fconv As Double = 12.0
        Dim Ko As Double


        ES = EyREB
        Fconv = MyI.ConvLD
        ' D is the bar-centre circle diameter, and dg adds one bar diameter, giving the width out
        ' to the bars' outer faces.
        D = S.D - (2 * S.Ctop(0))
        Ko = D / 2 : dg = D + S.RTop(0).D

        ' A cover larger than half of S.D gives a negative radius. The jump skips all work, and
        ' the unset result (0) times 0.9 is returned.
        If Ko < 0.0 Then GoTo 777

        ' *
        '   *   DETERMINATION OF YR,XR COORDINATES    *
        '  *     R - RADIUS OF PLACEMENT OF THE        *
        ' *         TRANSVERSE REINFORCING            *
        ' *   IF R EXCEEDS D WILL GIVE WRONG RESULTS. *
        ' *
        XR = n - 1

        ReDim AR(XR)
        ReDim XRR(XR)
        ReDim YRR(XR)
        For I = 0 To XR
            AR(I) = S.RTop(0).Ast
        Next I
        CONC_COL_DetRebarXY(XRR, YRR, n, Ko)
        '
        ' *   SPIRAL LOAD COMPUTATION               *
        '
        Dim qua, mua, LP As Double
        If R_Spiral = True Then
            ' The axial limit is 0.75 of CIRCOL_Pn for spiral columns and 0.7 otherwise. CIRCOL_Pn
            ' is passed S.D as the gross diameter, dg as the core diameter and 1.5 as the spiral
            ' factor.
            LP = 0.75 * CIRCOL_Pn(AR, S.D, dg, 1.5, R_Spiral, S.Fy, S.Fc, Fspy, Asp, MyI)
        Else
            LP = 0.7 * CIRCOL_Pn(AR, S.D, dg, 1.5, R_Spiral, S.Fy, S.Fc, Fspy, Asp, MyI)
        End If
        If P > LP Then
            CIRCOL_Mult = 0.0
        Else
            nn = ES / S.E
            ' CIRCOL_FindEB is run for its balanced-point values; its return value and the Pb/Mb
            ' outputs are not read afterwards.
            CU2L = CIRCOL_FindEB(XRR, YRR, AR, D, S.Fy, S.Fc, ES, nn, qua, mua)

            If P = 0.0 Then
                CIRCOL_Mult = CIRCOL_Mo(XRR, YRR, AR, dg, S.Fy, S.Fc, ES, S.E, MyU, MyI)
            End If
        End If

777:
        Dim FH As Double
        FH = 0.9
        CIRCOL_Mult = CIRCOL_Mult * FH

    End Function
    ''' <summary>
    ''' Nominal axial capacity = kC·Fc·(concrete area) + Fy·(total bar area) + Ks·Fspy·Asp,
    ''' converted with ConvAE·ConvE. Example with factors of 1, no spiral, DG = 20, Fc = 4, Fy = 60
    ''' and bars totalling 6.32: 0.8·4·307.84 + 60·6.32 ≈ 1364.3.
    ''' </summary>
    Public Function CIRCOL_Pn(ByVal AR() As Double, ByVal DG As Double, ByVal DC As Double, ByVal Ks As Double, ByVal IsSpiral As Boolean, ByVal Fy As Double, ByVal Fc As Double, ByVal Fspy As Double, ByVal Asp As Double, ByRef MyI As MODprojectInfo.ProjectInformation) As Double

        Dim P0 As Double = 0.0, Akgr As Double
        Dim kC As Double
        kC = 0.8
        Dim I As Integer
        Dim Ars As Double : Ars = 0.0
        For I = 0 To AR.GetUpperBound(0)
            Ars += AR(I)
        Next I


        ' Spiral columns use the core area from DC with kC = 0.85. Tied columns use the gross area
        ' from DG with kC = 0.8. The bar area is subtracted in both cases.
        If IsSpiral = True Then
            P0 = Ks
            Akgr = PI * DC ^ 2 / 4
            Akgr -= Ars
            kC = 0.85
        Else
            Akgr = PI * DG ^ 2 / 4
            Akgr -= Ars
        End If
        Dim Conv As Double
        Conv = MyI.ConvAE * MyI.ConvE 'kip/inch ^2 to KSI
        ' The spiral term is added whether or not IsSpiral is set, so a tied column needs Asp = 0
        ' to exclude it.
        P0 = kC * Fc * Akgr + Fy * Ars + (Ks * Fspy * Asp)
        CIRCOL_Pn = P0 * Conv

End Function
    ''' <summary>
    ''' Scans the compression-side edge strain ET upward while the most negative-X bar stays at
    ''' -Fy/Es. For each step it finds the neutral axis, the clamped bar forces and a 0.85·Fc
    ''' segment block scaled by ET/0.003. At the first step where compression (T + CF2) reaches
    ''' tension (D), it returns the moment from the step before. The result is divided by ConvLD.
    ''' </summary>
    Public Function CIRCOL_Mo(ByRef XR() As Double, ByRef YR() As Double, ByRef AR() As Double, ByRef Dc As Double, ByRef Fy As Double, ByRef Fc As Double, ByVal Es As Double, ByRef Econc As Double, ByVal MyU As Integer, ByRef MyI As MODprojectInfo.ProjectInformation)

        Dim EY, cu As Double
        Dim N, Xymini, Xtlmini, I As Integer
        Dim AB As Double
        Dim XYmin, XTLmin As Double
        N = XR.GetUpperBound(0)
        ' XYmin, the smallest bar X, fixes the tension end of the strain line; the larger X side
        ' holds the concrete block.
        XYmin = XR(0) : XTLmin = XR(0)
        For I = 0 To N
            If XR(I) < XYmin Then XYmin = XR(I) : Xymini = I
            If XR(I) > XTLmin Then XTLmin = XR(I) : Xtlmini = I
        Next I
        ' EY is negative here: tension strains are negative and compression strains positive, the
        ' opposite of CIRCOL_FindEB's sign comment.
        EY = -Fy / Es
        cu = 0.003
        Dim ET As Double = 0.0
        Dim fs(N), a(N) As Double
        Dim CF2, C1, C2, B1, Q, Qa, Cscal, C11, D, T, MomentS, MomentPrev As Double

        C11 = Es / Econc
        AB = CONC_B1(Fc, MyU)
        ' The Double loop runs from 0.0001 to 0.003 in steps of 0.00005, about 59 passes.
        For ET = 0.0001 To cu Step 0.00005
            ' C1 is the strain gradient that gives EY at XYmin and ET at +Dc/2. D = ET/C1 is the
            ' distance from that edge to zero strain, and C2 is the neutral-axis X. Example: Dc =
            ' 20, XYmin = -8, EY = -0.002069, ET = 0.001 give C1 ≈ 0.0001705, D ≈ 5.87 and C2 ≈
            ' 4.13.
            C1 = (ET - EY) / (Dc / 2 - XYmin)
            D = ET / C1
            ' D is reset here to collect the total tension force, and CF2 collects the compression
            ' force in the bars.
            C2 = Dc / 2 - D : D = 0.0 : CF2 = 0.0 : T = 0.0
            For I = 0 To N
                a(I) = EY + C1 * (XR(I) - XYmin)
                If a(I) <= 0.0 Then
                    If Abs(a(I)) > Abs(EY) Then a(I) = EY
                    fs(I) = a(I) * Es * AR(I) * MyI.ConvAE * MyI.ConvE
                    D += Abs(fs(I))
                Else
                    If Abs(a(I)) > Abs(EY) Then a(I) = Abs(EY)
                    ' Compression bars use Econc·(Es/Econc - 1), which equals Es - Econc. This
                    ' subtracts the concrete that the bar area displaces from the block.
                    fs(I) = a(I) * Econc * AR(I) * (C11 - 1) * MyI.ConvAE * MyI.ConvE
                    CF2 += fs(I)
                End If
            Next I
            ' The block ends at AB times the neutral-axis depth from the edge, with AB taken from
            ' CONC_B1 for this Fc and unit system.
            B1 = Dc / 2 - AB * (Dc / 2 - C2)
            Q = Acos(B1 / (0.5 * Dc))
            Qa = CIRCOL_Aseg(Q, Dc)
            Cscal = CIRCOL_Xave(Q, Dc)
            ' The block force grows linearly with ET up to the full 0.85·Fc·area at ET = 0.003.
            T = 0.85 * Fc * Qa * ET / cu * MyI.ConvAE * MyI.ConvE

            For I = 0 To N
                ' Moments are summed about the neutral axis C2; MomentS starts each pass at 0
                ' because it is cleared at the end of the previous one.
                MomentS += fs(I) * (XR(I) - C2)
            Next I
            MomentS += (Cscal - C2) * T
            ' MomentPrev is 0 before the first pass, so equilibrium at the first step returns 0.
            ' If equilibrium is never reached, the last pass clears MomentS and the function also
            ' returns 0.
            If T + CF2 >= D Then MomentS = MomentPrev : Exit For
            MomentPrev = MomentS
            MomentS = 0.0
        Next ET
        MomentS /= MyI.ConvLD
        CIRCOL_Mo = MomentS

    End Function
    ''' <summary>
    ''' Works on a copy of the slab, so S is not modified. For MyU &gt;= 2 the copy, bar modulus and
    ''' load are converted to imperial units. CIRCOL_Mult is run with imperial project info, and the
    ''' result is converted back with MyConv.M.
    ''' </summary>
    Public Function CIRCOL_MultCONV(ByRef S As MOD_Slabs.Slab, ByVal Paxial As Double, ByVal MyU As Integer, ByVal IsSpiral As Boolean, Fspy As Double, Asp As Double, ByRef MCONC() As MOD_Materials.StructuralMaterial, ByRef MREB() As MOD_Materials.StructuralMaterial, ByRef MyI As MODprojectInfo.ProjectInformation) As Double
        Dim SC As Slab
        Dim Pn As Double = 0.85
        Dim MyImp As MODprojectInfo.ProjectInformation
        Dim Ee As Double = MREB(S.RebarMatIndex).E
        Dim fsp As Double = Fspy
        CopySlab(S, SC)
        Dim TEMP As Double = Paxial
        Dim MyConv As New ModMain.UnitConversion
        If MyU >= 2 Then
            'CONVERTING TO IMPERIAL
            MyConv = ModMain.DetermineUnitConvertor(ModMain.UnitConvert(MyU - 1), ModMain.UnitConvert(0))
            ModMain.ModifyUnits_Slab(SC, MyConv, False)
            Ee *= MyConv.E
            Paxial *= MyConv.F
            ' The spiral yield passed on becomes the converted bar Fy of the copy instead of the
            ' supplied Fspy.
            fsp = SC.Fy
        End If
        Dim MyDum As Double
        ResetProjectInfo(MyImp, 1)
        ' MyDum is never assigned, so it is 0: any positive converted axial load returns 0 without
        ' calling CIRCOL_Mult.
        If Paxial > MyDum Then
            CIRCOL_MultCONV = 0.0
        Else

            ' The axial load passed on is the unconverted value saved in TEMP, and MyU is forced
            ' to 1 to match MyImp.
            CIRCOL_MultCONV = CIRCOL_Mult(SC, 1, TEMP, IsSpiral, fsp, Asp, Ee, MyImp)
            If MyU >= 2 Then
                CIRCOL_MultCONV *= 1.0 / MyConv.M
            End If
        End If
    End Function
    ''' <summary>
    ''' Moment capacity of an unreinforced section is the smaller of the moments that would reach
    ''' the tension limit Ft and the compression limit Fc under axial stress P/A. Each limit is
    ''' floored at 0. Example with factors of 1: Sxx = 100, P/A = 0.4, Ft = 0.3, Fc = 2 give min(70,
    ''' 160) = 70.
    ''' </summary>
    Public Function PlainConcrete_Mcap(ByRef Sxx As Double, ByRef A As Double, ByRef P As Double, ByRef Ft As Double, ByRef Fc As Double, ByRef MyU As Integer, ByRef MyI As MODprojectInfo.ProjectInformation) As Double
        Dim M1, M2 As Double
        Dim TEMP As Double = 1.0
        Dim FcA As Double = 1.0
        TEMP = MyI.ConvAE * MyI.ConvE
        FcA = MyI.ConvLD

        ' For A <= 0 both moments stay 0, so the capacity is 0.
        If A > 0.0 Then
            M1 = Sxx * (TEMP * Ft + P / A)
            M2 = Sxx * (TEMP * Fc - P / A)
            M1 = Math.Max(M1, 0.0)
            M2 = Math.Max(M2, 0.0)
        End If
        PlainConcrete_Mcap = Math.Min(M1, M2)

        ' For MyU >= 1 the moment is divided by ConvLD to return it in the project's moment units.
        If MyU >= 1 Then
            PlainConcrete_Mcap *= 1.0 / FcA
        End If
    End Function

    ''' <summary>
    ''' Required concrete strength for given P and M. Net tension stresses are divided by FcTP/100,
    ''' the tension allowance as a percent of Fc, and compression stresses are used as they are. The
    ''' larger of the two extreme-fibre demands is converted and multiplied by FS.
    ''' </summary>
    Public Function PlainConcrete_McapMinFc(ByRef Sxx As Double, ByRef A As Double, ByRef P As Double, ByRef M As Double, ByRef FcTP As Double, ByRef MyU As Integer, ByRef FS As Double, ByRef MyI As MODprojectInfo.ProjectInformation) As Double
        Dim Fc, TEMP As Double
        Dim FcA As Double = 1.0

        FcA = MyI.ConvLD
        TEMP = MyI.ConvE / MyI.ConvEA
        Dim FTemp As Double = A

        Dim F1, F2 As Double
        ' With no load, the demand is 0/A, which is 0 for any non-zero area.
        If P = 0.0 And M = 0.0 Then
            F2 = P / FTemp
            Fc = F2
        Else
            ' F1 and F2 are the two extreme-fibre stresses, P/A ∓ |M·ConvLD/Sxx|. Example: P/A =
            ' 0.2 and a bending term of 0.5 give -0.3 and 0.7.
            F1 = -Math.Abs(M * FcA / Sxx) + P / A
            F2 = Math.Abs(M * FcA / Sxx) + P / A

            ' Continuing the example with FcTP = 10, the tension fibre needs 0.3/0.1 = 3. This
            ' beats 0.7 from F2, so Fc = 3 before conversion and FS.
            If F1 < 0.0 Then
                Fc = Math.Abs(F1 / (FcTP / 100.0))
            ElseIf F1 > 0.0 Then
                Fc = F1
            Else
                Fc = 0.0
            End If

            If F2 < 0.0 Then
                Fc = Math.Max(Math.Abs(F2 / (FcTP / 100.0)), Fc)
            ElseIf F2 > 0.0 Then
                Fc = Math.Max(F2, Fc)
            Else
                Fc = Math.Max(Fc, 0.0)
            End If
        End If

        Fc /= TEMP
        PlainConcrete_McapMinFc = Fc * FS
    End Function

    ''' <summary>
    ''' Follows CIRCOL_Mult, but adds the steel pipe as a ring of equal-area point bars at mid-wall.
    ''' The strain analysis then uses the pipe's inner diameter. The axial limit is also returned
    ''' through Pu, and the result is multiplied by 0.9.
    ''' </summary>
    Public Function Pipe_CIRCOL_Mult(ByRef S As MOD_Slabs.Slab, ByVal MyU As Integer, ByRef Tpipe As Double, ByRef OD As Double, ByVal P As Double, ByVal R_Spiral As Boolean, ByVal Fspy As Double, ByVal Asp As Double, ByRef Pu As Double, ByRef MyI As MODprojectInfo.ProjectInformation) As Double
        '   *
        ' *  EXACT DESIGN CHART FOR CIRCULAR COLUMN  *
        '   *
        ' *  Column is defined by shape dimensions.  *
        '  *     N - TOTAL NUMBER OF BAR SIZE          *
        ' *     - TOTAL BAR NUMBER AND SIZE TABLE.    *
        '  *   REQUIRED MOMENTS AND AXIALS             *
        '  *     ES  - STEEL MODULUS OF ELASTICITY     *
        '  *     EC  - CONCRETE MODULUS OF ELASTICITY  *
        '   *

        Dim XR As Integer
        Dim N As Integer = CInt(S.NRtop(0))

        Dim nn As Double
        Dim D As Double
        Dim dg As Double
        Dim AR(), XRR(), YRR() As Double
        Dim ARp(), XRp(), YRp() As Double
        Dim I As Integer
        Dim II_1 As Integer

        ' *   ALLOWABLE DESIGN AXIAL                *
        Dim ES As Double
        ES = 29000.0
        Dim CU2L As Double

        Dim Fconv, Ko As Double
        Fconv = 12.0
        '  CHECK FOR DEFAULT ES AS ELSEWISE IT IS NOT 29000 DUE TO CONVERSION
        If MyU >= 2 Then
            ' For metric systems the default steel modulus becomes 200.1×1000 scaled by the ratio
            ' of unit-table E factors, in place of 29000.
            ES = 200.1 * 1000.0 * ModMain.UnitConvert(1).E / ModMain.UnitConvert(MyU - 1).E
            Fconv = 100 * ModMain.UnitConvert(1).Dx / ModMain.UnitConvert(MyU - 1).Dx
        End If

        Dim PL_W, Pipe_FCAPA As Double
        Dim PL_A As Integer

        D = S.D - (2 * S.Ctop(0))
        Ko = D / 2 : dg = D + S.RTop(0).D

        If Ko < 0.0 Then GoTo 777

        ' *
        '   *   DETERMINATION OF YR,XR COORDINATES    *
        '  *     R - RADIUS OF PLACEMENT OF THE        *
        ' *         TRANSVERSE REINFORCING            *
        ' *   IF R EXCEEDS D WILL GIVE WRONG RESULTS. *
        ' *
        XR = N - 1
        ' With no bars (N = 0) XR is -1, and the rebar arrays are first created by the ReDim
        ' Preserve below. The pipe pieces then start at index 0.
        If XR >= 0 Then
            ReDim AR(XR)
            ReDim XRR(XR)
            ReDim YRR(XR)
            For I = 0 To XR
                AR(I) = S.RTop(0).Ast
            Next I
            CONC_COL_DetRebarXY(XRR, YRR, N, Ko)
        End If

        ' Steel area of the pipe ring, PI/4 times (OD^2 - ID^2). Example: OD = 12 and Tpipe = 0.5
        ' give 18.06, so PL_A = CInt(36.1) = 36. Each piece then has area 18.06 / 35 = 0.516, and
        ' PL_A drops to 35.
        Pipe_FCAPA = 0.7853981633974483 * (OD ^ 2.0 - (OD - 2.0 * Tpipe) ^ 2.0) 'REFER TO DESIGN GUIDE (COLUMN DESIGN EXAMPLES)
        PL_A = CInt(Pipe_FCAPA / Tpipe)
        PL_W = Pipe_FCAPA / (PL_A - 1)
        PL_A -= 1
        ReDim ARp(PL_A), XRp(PL_A), YRp(PL_A)
        For I = 0 To PL_A
            ARp(I) = PL_W
        Next I
        ' Pieces sit on the mid-thickness circle, radius (OD - Tpipe)/2. Only PL_A of them are
        ' placed and copied, and PL_A × PL_W equals the full ring area.
        CONC_COL_DetRebarXY(XRp, YRp, PL_A, (OD - Tpipe) / 2.0)

        '   *        COMPUTE STEEL COMPONENTS    *

        ReDim Preserve XRR(XR + PL_A + 1)
        ReDim Preserve YRR(XR + PL_A + 1)
        ReDim Preserve AR(XR + PL_A + 1)
        ' Pipe pieces are appended after the last bar, so both sets enter the force and moment
        ' sums together.
        For I = (XR + 1) To XR + PL_A
            II_1 = I - (XR + 1)
            XRR(I) = XRp(II_1)
            YRR(I) = YRp(II_1)
            AR(I) = ARp(II_1)
        Next I
        XR += PL_A + 1 'DETERMINE NEW NUMBER OF REBAR ARRAY

        ' The strain analysis in CIRCOL_FindEB uses the pipe's inner diameter, while CIRCOL_Pn and
        ' CIRCOL_Mo still use S.D and dg.
        D = OD - 2 * Tpipe

        Dim LP As Double
        Dim Qua, Mua As Double
        ' *
        '     *   DETERMINE THE MAXIMUM DESIGN LOAD     *
        If R_Spiral = True Then
            LP = 0.75 * CIRCOL_Pn(AR, S.D, dg, 1.5, R_Spiral, S.Fy, S.Fc, Fspy, Asp, MyI)
        Else
            LP = 0.7 * CIRCOL_Pn(AR, S.D, dg, 1.5, R_Spiral, S.Fy, S.Fc, Fspy, Asp, MyI)
        End If
        If P > LP Then
            Pipe_CIRCOL_Mult = 0
        Else
            nn = ES / S.E
            CU2L = CIRCOL_FindEB(XRR, YRR, AR, D, S.Fy, S.Fc, ES, nn, Qua, Mua)

            If P = 0.0 Then
                Pipe_CIRCOL_Mult = CIRCOL_Mo(XRR, YRR, AR, dg, S.Fy, S.Fc, ES, S.E, MyU, MyI)
            End If
        End If

777:
        ' Pu is written on every path; when the cover check jumps here, LP is still 0.
        Pu = LP
        Pipe_CIRCOL_Mult = Pipe_CIRCOL_Mult * 0.9

    End Function

    ''' <summary>
    ''' Sizes ConcreteCodes to four slots, creates only slot 0, and lets its SubSetDefaultCodes fill
    ''' the array. Any exception is caught and discarded, leaving the array in whatever state it had
    ''' reached.
    ''' </summary>
    Public Sub SetDefaultConcreteCodes()

        Try

            ReDim MOD_Concrete.ConcreteCodes(3)

            MOD_Concrete.ConcreteCodes(0) = New ConcreteCode
            MOD_Concrete.ConcreteCodes(0).SubSetDefaultCodes(MOD_Concrete.ConcreteCodes)


        Catch ex As Exception

        End Try

    End Sub

End Module
