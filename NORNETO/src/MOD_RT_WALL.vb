' Builds a retaining wall's cross-section as a closed polygon from its dimensions, splits each
' edge into evenly spaced calculation points, and sizes the per-point and per-case result arrays.
' Set_Default_RTwall fills in default dimensions and calls Set_RT_WallPath. That routine writes
' the x/y vertices, calls Set_RT_Wall_Lines to build one RT_Line per edge (sorted by
' Sort_RT_Wall_Points), and then lays out shrinkage reinforcement along each edge.
' Redim_RT_Wall_Param reads each line's np, so the lines must exist first; Refine_RT_Wall_EL reads
' sxi bounds, which Redim_RT_Line sets. Set_RT_Wall_Angles turns vertex slopes into per-depth face
' angles on the Wall, and Copy_RT_Wall copies dimensions, vertices and rebar settings but not
' lines or results.
Partial Module MOD_RT_WALL

    ''' <summary>
    ''' Resets R to a default section and rebuilds its outline, so x, y, RL and REB_ShrX are
    ''' replaced rather than kept. UseStem, UseHeel and UseToe are not set here, so the shape
    ''' depends on their current values.
    ''' </summary>
    Public Sub Set_Default_RTwall(ByRef R As RT_Wall, ByRef W As Wall, ByRef MyI As MODprojectInfo.ProjectInformation)


        Dim n As Integer
        ' Total height and base width. The other offsets below are measured from the base's left
        ' corner (x(0), y(0)) or from W.Top.
        R.H = 75
        R.B = 75
        R.UseBackSlope = True
        R.UseFrontSlope = True

        R.Xs = 35
        R.Ys = 15
        R.Ts = 5

        R.UseKey = True
        R.Xk = 19
        R.Yk = 9
        R.Tk = 9

        R.Xh = 15
        R.Th = 15

        R.Tt = 15
        R.Xt = 5

        ' Shrinkage bars default to #3 at spacing 6, using the shared Rebars table.
        R.REB_Shrink = RebarFrom(Rebars, "#3")
        R.REB_ShrinkS = 6
        R.REB_ShrinkAS = 0


        ' Must run last, because the path reads every dimension set above.
        Call Set_RT_WallPath(R, W, MyI)
    End Sub

    ''' <summary>
    ''' Sizes every per-case result array to indices 0..n. Plain ReDim discards earlier values, so
    ''' this must run before results are written, not between cases.
    ''' </summary>
    Sub Redim_RT_Wall_Param(ByRef R As RT_Wall, ByRef n As Integer)
        Dim i As Integer, n1 As Integer
        ' R.RL must already exist (built by Set_RT_Wall_Lines); otherwise GetUpperBound throws.
        n1 = R.RL.GetUpperBound(0)
        For i = 0 To n1
            Call Redim_RT_Line(R.RL(i), n)
        Next
        ReDim R.Vheel(n), R.Vtoe(n), R.Mheel(n), R.Mtoe(n)
        ReDim R.FXdr(n), R.FXres(n)
        ReDim R.FXres_SUP(n), R.FXres_Key(n), R.FXres_Piles(n)
        ReDim R.Mdr(n), R.Mres(n)
        ReDim R.Nres(n)
        ReDim R.tBase(n)
        ReDim R.BaseShear(n), R.McapHeel(n), R.MCapToe(n), R.VcapHeel(n), R.VcapToe(n)
        ReDim R.Qmax(n)
        ReDim R.Nc(n), R.Nq(n), R.Ng(n)
        ReDim R.Fcs(n), R.Fqs(n), R.Fgs(n)
        ReDim R.Fcd(n), R.Fqd(n), R.Fgd(n)
        ReDim R.Fci(n), R.Fqi(n), R.Fgi(n)

        ReDim R.Qmax_FU(n), R.Mres_FU(n)
        ReDim R.Nrbase(n), R.Nrbase_FU(n), R.QbaseMax(n)
        ReDim R.Wsoil(n)
        ReDim R.MyResults.Wwall(n), R.MyResults.Nres_Soil(n), R.MyResults.Nres_SUP(n)
        ReDim R.MyResults.Nres_water(n), R.MyResults.Fuplift_water(n), R.MyResults.Nres_Loads(n)
        ReDim R.MyResults.Ndr_Loads(n), R.MyResults.FZdown_LL(n), R.MyResults.FZup_LL(n), R.MyResults.FZdown_LP(n), R.MyResults.FZup_LP(n)
        ReDim R.MyResults.FY_EQwall(n), R.MyResults.FY_EQsoil(n), R.MyResults.FZdown_FL(n), R.MyResults.FZup_FL(n), R.MyResults.FY_SoilXY(n), R.MyResults.FZdfr_Edge(n)
        ReDim R.MyResults.Nbase(n), R.MyResults.FXres_SoilX(n), R.MyResults.FXres_Sup(n), R.MyResults.FXres_LP(n), R.MyResults.FXres_LL(n), R.MyResults.FXresKey(n), R.MyResults.FXres(n)
        ReDim R.MyResults.FXdr_SoilX(n), R.MyResults.FDR_Edge(n), R.MyResults.FXdr_Water(n), R.MyResults.FXres_Water(n), R.MyResults.FXdr_EQwall(n), R.MyResults.FXdr_EQbackface(n), R.MyResults.FxDR_FL(n), R.MyResults.FxDR_LP(n), R.MyResults.FxDR_LL(n), R.MyResults.FXdr_SUP(n), R.MyResults.FxDR(n)
        ReDim R.MyResults.MresW(n), R.MyResults.Mres_SoilY(n), R.MyResults.Mres_SoilXY(n), R.MyResults.Mres_LoadsX(n), R.MyResults.Mres_LoadsY(n), R.MyResults.Mres_FL(n), R.MyResults.Mres_LL(n), R.MyResults.Mres_LP(n), R.MyResults.MRes_Zfriction(n), R.MyResults.MresTotal(n)
        ReDim R.MyResults.Mdr_SoilX(n), R.MyResults.Mdrive_WaterX(n), R.MyResults.Mdrive_WaterY(n), R.MyResults.Mres_WaterX(n), R.MyResults.Mres_WaterY(n), R.MyResults.M_EQsoil(n), R.MyResults.M_EQwall(n), R.MyResults.M_EQbackface(n), R.MyResults.Mdr_FL(n), R.MyResults.Mdr_LL(n), R.MyResults.Mdr_LP(n), R.MyResults.Mdrive_LoadsX(n), R.MyResults.Mdrive_LoadsY(n), R.MyResults.MDR_Edge(n), R.MyResults.Mdr(n), R.MyResults.Mnet(n)
        ReDim R.MyResults.qMax(n), R.MyResults.FSrot(n), R.MyResults.FSpas(n), R.MyResults.Nbase_BC(n), R.MyResults.MresTotal_BC(n), R.MyResults.Mdr_BC(n), R.MyResults.B_BC(n), R.MyResults.eXX_BC(n), R.MyResults.qMax_BC(n), R.MyResults.Qu_BC(n), R.MyResults.FSbear_BC(n), R.MyResults.Qu(n), R.MyResults.FSbear(n)

    End Sub
    ''' <summary>
    ''' Result arrays are (point, case). The first dimension uses np, which Set_RT_Wall_Lines sets,
    ''' so np+1 rows cover both endpoints of the edge.
    ''' </summary>
    Public Sub Redim_RT_Line(ByRef R As RT_Line, ByRef n As Integer)
        Dim i0 As Integer, i1 As Integer, n0 As Integer
        n0 = R.np
        ReDim R.sy(n0, n), R.sxi(n0, n), R.sxj(n0, n), R.sve(n0, n), R.svt(n0, n), R.st(n0, n), R.up(n0, n)
        ReDim R.EQx(n0, n), R.EQy(n0, n), R.QLx(n0, n), R.QLy(n0, n), R.qx(n0, n), R.qy(n0, n)
        ' Per-point values with no case dimension.
        ReDim R.cj(n0), R.ci(n0)
        ReDim R.fri(n0), R.frj(n0)
    End Sub

    ''' <summary>
    ''' Copies RT1's scalar settings, vertex path and rebar arrays into RT2. RL, REB_ShrX and the
    ''' result arrays are not assigned here, so RT2 needs its path rebuilt before analysis.
    ''' </summary>
    Public Sub Copy_RT_Wall(ByRef RT1 As RT_Wall, ByRef RT2 As RT_Wall)
        Dim i As Integer, n As Integer

        RT2.B = RT1.B
        RT2.H = RT1.H
        RT2.IboTR = RT1.IboTR
        RT2.iKey1 = RT1.iKey1
        RT2.iKey2 = RT1.iKey2
        RT2.iTopL = RT1.iTopL
        RT2.iTopR = RT1.iTopR
        RT2.Th = RT1.Th
        RT2.Tk = RT1.Tk
        RT2.Ts = RT1.Ts
        RT2.Tt = RT1.Tt
        RT2.UseBackSlope = RT1.UseBackSlope
        RT2.UseFrontSlope = RT1.UseFrontSlope
        RT2.UseKey = RT1.UseKey
        RT2.Xh = RT1.Xh
        RT2.Xk = RT1.Xk
        RT2.Xs = RT1.Xs
        RT2.Xt = RT1.Xt
        RT2.Yk = RT1.Yk
        RT2.Ys = RT1.Ys
        RT2.REB_Shrink = RT1.REB_Shrink
        RT2.REB_ShrinkS = RT1.REB_ShrinkS
        RT2.REB_ShrinkAS = RT1.REB_ShrinkAS
        RT2.Type = RT1.Type

        ' New arrays are allocated for RT2, so later resizing of RT1.x does not resize RT2.x. If
        ' RT1.x is Nothing, GetUpperBound throws and RT2 keeps its previous vertices.
        Try
            n = RT1.x.GetUpperBound(0)
            ReDim RT2.x(n), RT2.y(n)
            For i = 0 To n
                RT2.x(i) = RT1.x(i)
                RT2.y(i) = RT1.y(i)
            Next
        Catch ex As Exception

        End Try

        ' All six rebar arrays are sized from REB's bound, so RT1's companion arrays must be at
        ' least that long or the copy stops partway at the exception.
        Try
            n = RT1.REB.GetUpperBound(0)
            ReDim RT2.REB(n), RT2.REB_C(n), RT2.REB_N(n), RT2.REB_S(n), RT2.REB_Use(n), RT2.REB_Ast(n)
            For i = 0 To n
                RT2.REB(i) = RT1.REB(i)
                RT2.REB_C(i) = RT1.REB_C(i)
                RT2.REB_N(i) = RT1.REB_N(i)
                RT2.REB_S(i) = RT1.REB_S(i)
                RT2.REB_Use(i) = RT1.REB_Use(i)
                RT2.REB_Ast(i) = RT1.REB_Ast(i)
            Next
        Catch ex As Exception

        End Try

        RT2.UseStem = RT1.UseStem
        RT2.UseToe = RT1.UseToe
        RT2.DrainBackFace = RT1.DrainBackFace
        RT2.UseHeel = RT1.UseHeel
        RT2.UseDriveAtBackEdge = RT1.UseDriveAtBackEdge
        RT2.ConcSteelIndex = RT1.ConcSteelIndex
        RT2.ConcMatIndex = RT1.ConcMatIndex

    End Sub
    ''' <summary>
    ''' Writes the polygon counter-clockwise from the heel's bottom-left corner, with the last
    ''' vertex equal to the first. Example with all options on and the defaults: 15 vertices (n=14).
    ''' Heel top (x0, y0+15) and (x0+15, y0+15), back slope to (W.X, Top-15), stem top W.X..W.X+5,
    ''' front slope down to (x0+70, y0+15), toe edge at x0+75, then the key from x0+28 back to x0+19
    ''' at depth 9, and close.
    ''' </summary>
    Public Sub Set_RT_WallPath(ByRef R As RT_Wall, ByRef W As Wall, ByRef MyI As MODprojectInfo.ProjectInformation)
        Dim i As Integer, j As Integer, n As Integer
        ' Eight vertices form the basic outline. The back slope adds one only when there is a
        ' stem, the front slope adds one, and the key adds four.
        n = 8
        If R.UseBackSlope And R.UseStem Then n = n + 1
        If R.UseFrontSlope Then n = n + 1
        If R.UseKey Then n = 4 + n
        ReDim R.x(n), R.y(n)
        i = 0
        ' x(0) is placed Xs left of W.X, so W.X is the back face of the stem top whenever the back
        ' slope meets it at x0+Xs.
        R.x(i) = W.X - R.Xs
        R.y(i) = W.Top - R.H
        i = 1   '1
        R.x(i) = R.x(i - 1)
        R.y(i) = R.y(i - 1) + R.Th
        i = i + 1
        ' With no back slope, the heel top runs straight to x0+Xs and the back face then rises
        ' vertically to W.Top (branch 6).
        If R.UseBackSlope = False Then '2
            R.x(i) = R.x(i - 1) + R.Xs
            R.y(i) = R.y(i - 1)
            i = i + 1
        Else    '3  'Backslope
            If R.UseStem = True Then     'Stem

                If R.UseHeel Then
                    R.x(i) = R.x(i - 1) + R.Xh
                    R.y(i) = R.y(i - 1)
                    i = i + 1
                Else
                    ' Without a heel, the heel-end vertex is skipped, so one slot is dropped to
                    ' keep the closing vertex on the last index.
                    n = R.x.GetUpperBound(0)
                    ReDim Preserve R.x(n - 1), R.y(n - 1)
                End If

                R.x(i) = R.x(0) + R.Xs
                R.y(i) = W.Top - R.Ys
                i = i + 1
            Else    'no Stem
                ' Without a stem, the back slope's vertex was not counted in n, so a heel vertex
                ' grows the arrays by one here. The branch below trims one again after writing the
                ' top point.
                If R.UseHeel Then
                    R.x(i) = R.x(i - 1) + R.Xh
                    R.y(i) = R.y(i - 1)
                    i = i + 1
                    n = n + 1
                    ReDim Preserve R.x(n), R.y(n)
                End If
            End If
        End If
        ' Without a stem, the back slope climbs directly to W.Top at x0+Xs, instead of going first
        ' to Top-Ys and then vertically up.
        If Not R.UseStem And R.UseBackSlope Then    '4 - 5 No Stem and Backslope
            If R.UseHeel Then   '4
                R.x(i) = R.x(0) + R.Xs
                R.y(i) = W.Top
                i = i + 1
                ReDim Preserve R.x(n - 1), R.y(n - 1)
            Else    '5

                R.x(i) = R.x(i - 1) + R.Xs
                R.y(i) = W.Top
                i = i + 1
                ReDim Preserve R.x(n - 1), R.y(n - 1)
            End If
        Else    '6
            ' Vertical back face up to W.Top from the previous vertex.
            R.x(i) = R.x(i - 1)
            R.y(i) = W.Top
            i = i + 1
        End If
        ' Stem top of width Ts; this is the second vertex at W.Top.
        R.x(i) = R.x(i - 1) + R.Ts   '7
        R.y(i) = W.Top
        i = i + 1

        ' With no front slope, the front face drops vertically to the toe top, Top-H+Tt.
        If R.UseFrontSlope = False Then '8
            R.x(i) = R.x(i - 1)
            R.y(i) = W.Top - R.H + R.Tt
            i = i + 1
        Else    '9  'Frontslope
            ' With a stem, the front face drops vertically to Top-Ys and then slopes to x0+B-Xt at
            ' toe-top level. Without a toe, the slope runs straight to the toe's outer corner and
            ' one slot is dropped.
            If R.UseStem = True Then 'Stem

                R.x(i) = R.x(i - 1)
                R.y(i) = W.Top - R.Ys
                i = i + 1
                If R.UseToe Then    '10
                    R.x(i) = R.x(0) + R.B - R.Xt
                    R.y(i) = W.Top - R.H + R.Tt
                    i = i + 1
                Else    '11
                    n = R.x.GetUpperBound(0)
                    ReDim Preserve R.x(n - 1), R.y(n - 1)
                End If
            Else    'no Stem
                If R.UseToe Then    '12
                    R.x(i) = R.x(0) + R.B - R.Xt
                    R.y(i) = W.Top - R.H + R.Tt
                    i = i + 1
                Else    '13
                    n = R.x.GetUpperBound(0)
                    ReDim Preserve R.x(n - 1), R.y(n - 1)
                End If
                ' With no stem, one more slot is dropped for the stem-bottom vertex that is not
                ' written in this branch.
                n = R.x.GetUpperBound(0)
                ReDim Preserve R.x(n - 1), R.y(n - 1)
            End If
        End If
        ' Toe's outer edge, vertical from toe top down to the base line y(0).
        R.x(i) = R.x(0) + R.B   '14
        R.y(i) = R.y(0) + R.Tt
        i = i + 1
        R.x(i) = R.x(i - 1) '15
        R.y(i) = R.y(0)
        i = i + 1
        ' Shear key hangs Yk below the base, between x0+Xk and x0+Xk+Tk. Its vertices run right to
        ' left so the outline stays in one direction.
        If R.UseKey Then
            R.x(i) = R.x(0) + R.Xk + R.Tk  '16
            R.y(i) = R.y(0)
            i = i + 1
            R.x(i) = R.x(i - 1) '17
            R.y(i) = R.y(0) - R.Yk
            i = i + 1
            R.x(i) = R.x(0) + R.Xk  '18
            R.y(i) = R.y(0) - R.Yk
            i = i + 1
            R.x(i) = R.x(i - 1)     '19
            R.y(i) = R.y(0)
            i = i + 1
        End If
        ' Closing vertex equal to vertex 0. Set_RT_Wall_Lines relies on it for the edge count nx.
        R.x(i) = R.x(0) '20
        R.y(i) = R.y(0)

        Call Set_RT_Wall_Lines(R, W)  'CALCOLA DEI PUNTI DI CALCOLO SULLE RETTE

        Dim u As Integer
        ' Unit system passed on to the reinforcement layout.
        Dim iOk As Integer = MODprojectInfo.GeneralInfo.UnitSystem

        Try
            ' One shrinkage layout per rebar entry. Entry i goes along polygon edge i, from vertex
            ' i to i+1, with cover REB_C(i). If REB is Nothing, GetUpperBound throws and all
            ' layout is skipped.
            ReDim Preserve R.REB_ShrX(R.REB.GetUpperBound(0))
            n = R.REB_ShrX.GetUpperBound(0)
            For i = 0 To n
                j = i + 1
                SetNormalLine_Reinforcement(R.REB(i), R.REB_Shrink, R.REB_ShrinkS, R.REB_ShrX(i).X, R.REB_ShrX(i).Y, R.x(i), R.x(j), R.y(i), R.y(j), R.REB_C(i), -R.REB_C(i), -R.REB_C(i), iOk, MyI)
            Next

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Writes face angles into the Wall's per-depth arrays. BL comes from the rising edges before
    ''' the first vertex at W.Top, and BR comes from the falling edges after the next vertex down to
    ''' elevation W.Top-W.L.
    ''' </summary>
    Public Sub Set_RT_Wall_Angles(ByRef R As RT_Wall, ByRef W As Wall)
        Dim i As Integer, n As Integer, iTop As Integer, iTopL As Integer
        Dim i1 As Integer, i2 As Integer
        Dim a As Double, Dx As Double, Dy As Double
        Dim x1 As Double, x2 As Double, y1 As Double, y2 As Double

        n = R.x.GetUpperBound(0)
        iTop = 0
        ' iTop is the first vertex at W.Top, which is the back corner of the stem top. iTopL is
        ' the front corner, the vertex after it.
        For i = 0 To n
            If R.y(i) = W.Top Then iTop = i : Exit For
        Next
        iTopL = iTop + 1

        ' If no vertex lies exactly at W.Top-W.L, i2 stays 0 and no BR angles are set.
        For i = iTopL To R.x.GetUpperBound(0)
            If R.y(i) = W.Top - W.L Then i2 = i : Exit For
        Next

        y1 = R.y(iTop) : i = iTop : y2 = R.y(i - 1)
        ' Only rising edges can match the test y1 ≤ EL ≤ y2. Example: the default back slope from
        ' (x0+15, y0+15) to (x0+35, Top-15) has Dy=45/20=2.25, giving about 1.152 rad.
        For i = 0 To iTop - 1
            y1 = R.y(i) : y2 = R.y(i + 1)
            If y1 <> y2 Then
                a = Math.Asin(1)
                Try
                    ' A vertical edge divides by zero in Double arithmetic, giving infinity; its
                    ' arctangent is π/2, the same as the fallback.
                    Dy = (y2 - y1) / (R.x(i + 1) - R.x(i))
                    a = Math.Atan(Dy)
                Catch ex As Exception
                    a = Math.Asin(1)
                End Try

                ' A depth on the shared end of two sloped edges takes the later edge's angle.
                For i1 = 0 To W.Nd
                    If W.EL(i1) <= y2 And W.EL(i1) >= y1 Then
                        W.BL(i1) = a
                    End If
                Next

            End If
        Next

        y1 = R.y(iTopL) : i = iTopL : y2 = R.y(i + 1)
        For i = iTopL To i2 - 1
            y1 = R.y(i) : y2 = R.y(i + 1)
            If y1 <> y2 Then
                a = Math.Asin(1)
                Try
                    ' The sign is flipped so a falling front face gives a positive angle. Example:
                    ' the default front slope has dx=30 and dy=-45, giving Dy=1.5 and about 0.983
                    ' rad.
                    Dy = -(y2 - y1) / (R.x(i + 1) - R.x(i))
                    a = Math.Atan(Dy)
                Catch ex As Exception
                    a = Math.Asin(1)
                End Try

                For i1 = 0 To W.Nd
                    If W.EL(i1) <= y1 And W.EL(i1) >= y2 Then
                        W.BR(i1) = a
                    End If
                Next

            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds one RT_Line per polygon edge, with np+1 equally spaced points carrying the edge
    ''' angle, direction signs and base/key flags, then sorts their order.
    ''' </summary>
    Public Sub Set_RT_Wall_Lines(ByRef R As RT_Wall, ByRef W As Wall)
        Dim i As Integer, i0 As Integer, j As Integer, n As Integer, nx As Integer
        Dim x As Double, y As Double, Dx As Double, Dy As Double, a As Double, L As Double, DL As Double, Lc As Double, dS As Double
        Dim xp As Double, yp As Double
        Dim IsKey As Boolean, IsAtBot As Boolean
        Dim Sinn As Integer, Cosn As Integer


        n = 5
        nx = R.x.GetUpperBound(0)
        ' nx is the closing vertex's index, so there are exactly nx edges, 0..nx-1.
        ReDim R.RL(nx - 1)



        L = W.L
        ' Target spacing is the wall height split into W.Nd steps. Example: W.L=100 and Nd=50 give
        ' DL=2.
        DL = L / W.Nd
        For i = 0 To nx - 1
            i0 = i + 1
            If i = nx - 1 Then i0 = 0
            Lc = System.Math.Sqrt((R.x(i0) - R.x(i)) ^ 2 + (R.y(i0) - R.y(i)) ^ 2)
            ' CInt rounds halves to even. With DL=2, a 45-long edge gives 22.5, which becomes 22
            ' segments; a 5-long stem top gives 2, raised to the minimum of 5.
            n = CInt(Lc / DL)
            n = Math.Max(5, n)

            Dx = (R.x(i0) - R.x(i)) / n
            Dy = (R.y(i0) - R.y(i)) / n
            R.RL(i).np = n
            ReDim R.RL(i).xp(n), R.RL(i).yp(n), R.RL(i).xDir(n), R.RL(i).yDir(n), R.RL(i).an(n), R.RL(i).xDir(n), R.RL(i).yDir(n)
            ReDim R.RL(i).IsAtBot(n), R.RL(i).IsKey(n)


            ' Every point on the edge shares this angle. Direction signs are taken from its sine
            ' and negative cosine.
            a = FindAnglefromX(R.x(i0), R.y(i0), R.x(i), R.y(i))

            Select Case System.Math.Sin(a)
                Case Is < 0
                    Sinn = -1
                Case 0
                    Sinn = 0
                Case Is > 0
                    Sinn = 1
            End Select
            Select Case -System.Math.Cos(a)
                Case Is < 0
                    Cosn = -1
                Case 0
                    Cosn = 0
                Case Is > 0
                    Cosn = 1
            End Select
            ' A vertical edge forces yDir to 0, because the cosine computed for such an edge need
            ' not be exactly zero.
            If R.x(i0) = R.x(i) Then Cosn = 0

            IsKey = False : IsAtBot = False
            ' Edges lying entirely at or below base level y(0) are base edges. Sloped or vertical
            ' ones among them are the key's sides, so the key bottom counts as base but not key.
            If R.y(i) <= R.y(0) And R.y(i0) <= R.y(0) And Lc > 0 Then
                IsAtBot = True
                If R.y(i) = R.y(i0) Then
                Else
                    IsKey = True
                End If
            End If
            If i = nx - 1 Then i = i
            ' j runs from 0 to n inclusive, so both endpoints are stored and adjacent edges share
            ' a corner point.
            For j = 0 To n
                R.RL(i).xp(j) = R.x(i) + Dx * j
                R.RL(i).yp(j) = R.y(i) + Dy * j
                R.RL(i).an(j) = a
                R.RL(i).xDir(j) = Sinn
                R.RL(i).yDir(j) = Cosn
                R.RL(i).IsKey(j) = IsKey
                R.RL(i).IsAtBot(j) = IsAtBot
            Next

        Next

        ' Sorting reverses only xp and yp. That is consistent because every other per-point array
        ' holds the same value along the whole edge.
        Call Sort_RT_Wall_Points(R)
        i = i

    End Sub

    ''' <summary>
    ''' Puts points in a standard order: horizontal edges run left to right, sloped edges top to
    ''' bottom, and vertical edges keep their original order.
    ''' </summary>
    Public Sub Sort_RT_Wall_Points(ByRef R As RT_Wall)
        Dim i As Integer, j As Integer, n As Integer, nD As Integer
        Dim xD() As Double, yD() As Double
        n = R.RL.GetUpperBound(0)
        For j = 0 To n
            nD = R.RL(j).xp.GetUpperBound(0)
            ' Reversal goes through copies because xp and yp are overwritten in place.
            If R.RL(j).yp(0) = R.RL(j).yp(nD) And R.RL(j).xp(0) <> R.RL(j).xp(nD) Then
                If R.RL(j).xp(0) > R.RL(j).xp(nD) Then
                    ReDim xD(nD), yD(nD)
                    For i = 0 To nD
                        xD(i) = R.RL(j).xp(i)
                        yD(i) = R.RL(j).yp(i)
                    Next
                    For i = 0 To nD
                        R.RL(j).xp(i) = xD(nD - i)
                        R.RL(j).yp(i) = yD(nD - i)
                    Next
                End If
            ElseIf (R.RL(j).yp(0) <> R.RL(j).yp(nD)) And (R.RL(j).xp(0) <> R.RL(j).xp(nD)) Then
                If (R.RL(j).yp(0) < R.RL(j).yp(nD)) Then
                    ReDim xD(nD), yD(nD)
                    For i = 0 To nD
                        xD(i) = R.RL(j).xp(i)
                        yD(i) = R.RL(j).yp(i)
                    Next
                    For i = 0 To nD
                        R.RL(j).xp(i) = xD(nD - i)
                        R.RL(j).yp(i) = yD(nD - i)
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Moves one point's elevation onto each boring layer boundary EL(k+1) that falls between two
    ''' neighbouring points, choosing whichever point is nearer. Only yp changes, so a snapped point
    ''' on a sloped edge moves vertically off its line.
    ''' </summary>
    Public Sub Refine_RT_Wall_EL(ByRef R As RT_Wall, ByRef W As Wall, ByRef MyB As Boring)

        Dim i As Integer, j As Integer, n As Integer, im As Integer, k As Integer
        Dim L0 As Double, L1 As Double, ELmin As Double
        n = R.RL.GetUpperBound(0)
        For j = 0 To n
            ' Reads sxi's first bound (np), so Redim_RT_Line must have run; the last pair checked
            ' is np-1 to np.
            im = R.RL(j).sxi.GetUpperBound(0)
            For i = 0 To im - 1
                ' With one layer or none there is no boundary to snap to.
                If MyB.Nlayers <= 1 Then
                ElseIf k >= MyB.Nlayers Then

                Else
                    ' Descending pair: the boundary must lie in the range (yp(i+1), yp(i)].
                    ' Example: 10 and 8 with a boundary at 8.5 give L0=1.5 and L1=0.5, so yp(i+1)
                    ' becomes 8.5.
                    If R.RL(j).yp(i) > R.RL(j).yp(i + 1) Then
                        If MyB.EL(k + 1) <= R.RL(j).yp(i) And MyB.EL(k + 1) > R.RL(j).yp(i + 1) Then
                            L0 = Math.Abs(R.RL(j).yp(i) - MyB.EL(k + 1))
                            L1 = Math.Abs(MyB.EL(k + 1) - R.RL(j).yp(i + 1))
                            ' On a tie, the upper point is moved.
                            If L0 <= L1 Then
                                R.RL(j).yp(i) = MyB.EL(k + 1)
                            End If
                            If L0 > L1 Then
                                R.RL(j).yp(i + 1) = MyB.EL(k + 1)
                            End If
                            ' k is never reset between edges, so each boundary is snapped at most
                            ' once across the whole outline, in the order the edges are visited.
                            k = k + 1
                            If k > MyB.Nlayers Then k = MyB.Nlayers
                        End If
                    ElseIf R.RL(j).yp(i) < R.RL(j).yp(i + 1) Then
                        If MyB.EL(k + 1) >= R.RL(j).yp(i) And MyB.EL(k + 1) < R.RL(j).yp(i + 1) Then
                            L0 = Math.Abs(R.RL(j).yp(i + 1) - MyB.EL(k + 1))
                            L1 = Math.Abs(MyB.EL(k + 1) - R.RL(j).yp(i))
                            If L0 <= L1 Then
                                R.RL(j).yp(i + 1) = MyB.EL(k + 1)
                            End If
                            If L0 > L1 Then
                                R.RL(j).yp(i) = MyB.EL(k + 1)
                            End If
                            k = k + 1
                            If k > MyB.Nlayers Then k = MyB.Nlayers
                        End If
                    End If
                End If
            Next
        Next

    End Sub

End Module
