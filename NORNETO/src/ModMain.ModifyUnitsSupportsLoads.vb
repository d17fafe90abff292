' Rescales the geometry, stiffness, strength and load fields of wall-design objects in place, and
' can then round them. Each value is multiplied by a factor from a UnitConversion and may be
' rounded to a digit count from the same object or to a fixed count. Every routine takes its
' target ByRef and works in two passes: it multiplies all fields first, then rounds only when
' DoRound is set, so rounding always acts on converted values. Per-stage arrays are walked from 0
' to the upper bound of DS.Stages. In the support, custom-surface and slope-point loops, any
' exception is caught and discarded.
Imports System.Math


Partial Module ModMain

    ''' <summary>
    ''' The four dimensions scale by U.D. A, Ixx and Sxx each use their section factor divided by
    ''' U.L, so with U.A = 4 and U.L = 2 an area of 10 becomes 20.
    ''' </summary>
    Public Sub ModifyUnits_SheetPile(ByRef S As SheetPile, ByVal U As UnitConversion, ByVal DoRound As Boolean)
        With S
            .b *= U.D
            .h *= U.D
            .Tf *= U.D
            .Tw *= U.D
            .A *= U.A / U.L
            .Ixx *= U.I / U.L
            .Sxx *= U.Sx / U.L
            .W *= U.W
            ' All four plate dimensions share the U.rD digit count.
            If DoRound Then
                .b = Math.Round(.b, U.rD)
                .h = Math.Round(.h, U.rD)
                .Tf = Math.Round(.Tf, U.rD)
                .Tw = Math.Round(.Tw, U.rD)
                .A = Math.Round(.A, U.rA)
                .Ixx = Math.Round(.Ixx, U.rI)
                .Sxx = Math.Round(.Sxx, U.rSx)
                .W = Math.Round(.W, U.rW)
            End If
        End With

    End Sub

    ''' <summary>
    ''' The section moduli use U.I / U.D rather than U.Sx, so they follow the same factors as the
    ''' converted inertia and depth. For example, U.I = 8 and U.D = 2 scale Sxx by 4. Cw scales by
    ''' U.D to the sixth power, so U.D = 10 multiplies it by 1,000,000.
    ''' </summary>
    Public Sub ModifyUnits_SteelStrut(ByRef S As Strut, ByVal U As UnitConversion, ByVal DoRound As Boolean)
        With S
            .bf *= U.D
            .D *= U.D
            .k *= U.D
            .rT *= U.D
            .rX *= U.D
            .rY *= U.D
            .T *= U.D
            .tf *= U.D
            .tP *= U.D
            .tw *= U.D
            .A *= U.A
            .Fy *= U.fc
            .Fall *= U.F
            .Fmax *= U.F
            .Ixx *= U.I
            .Iyy *= U.I
            .J *= U.I
            .Sxx *= U.I / U.D
            .Syy *= U.I / U.D
            .Zxx *= U.I / U.D
            .Zyy *= U.I / U.D
            .W *= U.W
            .E *= U.E
            .Cw *= U.D ^ 6
            If DoRound Then
                ' CInt gives Math.Round the Integer digit count that its Double overload requires.
                .bf = Math.Round(.bf, CInt(U.rD))
                .D = Math.Round(.D, CInt(U.rD))
                .k = Math.Round(.k, CInt(U.rD))
                .rT = Math.Round(.rT, CInt(U.rD))
                .rX = Math.Round(.rX, CInt(U.rD))
                .rY = Math.Round(.rY, CInt(U.rD))
                .T = Math.Round(.T, CInt(U.rD))
                .tf = Math.Round(.tf, CInt(U.rD))
                .tP = Math.Round(.tP, CInt(U.rD))
                .tw = Math.Round(.tw, CInt(U.rD))
                .A = Math.Round(.A, U.rA)
                ' Cw is always rounded to one decimal here, whatever the target units are.
                .Cw = Math.Round(.Cw, 1)
                .Fy = Math.Round(.Fy, U.rfc)
                .Fall = Math.Round(.Fall, U.rF)
                .Fmax = Math.Round(.Fmax, U.rF)
                .Ixx = Math.Round(.Ixx, U.rI)
                .Iyy = Math.Round(.Iyy, U.rI)
                .J = Math.Round(.J, U.rI)
                .Sxx = Math.Round(.Sxx, U.rSx)
                .Syy = Math.Round(.Syy, U.rSx)
                .Zxx = Math.Round(.Zxx, U.rSx)
                .Zyy = Math.Round(.Zyy, U.rSx)
                .W = Math.Round(.W, U.rW)
                .E = Math.Round(.E, U.rE)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Converts a beam section the same way as the strut routine, but without the Fall and Fmax
    ''' force fields.
    ''' </summary>
    Public Sub ModifyUnits_SteelBeam(ByRef S As SteelBeam, ByVal U As UnitConversion, ByVal DoRound As Boolean)
        With S
            .bf *= U.D
            .D *= U.D
            .k *= U.D
            .rT *= U.D
            .rX *= U.D
            .rY *= U.D
            .T *= U.D
            .tf *= U.D
            .tP *= U.D
            .tw *= U.D
            .A *= U.A
            .Fy *= U.fc
            .Ixx *= U.I
            .Iyy *= U.I
            .J *= U.I
            .Sxx *= U.I / U.D
            .Syy *= U.I / U.D
            .Zxx *= U.I / U.D
            .Zyy *= U.I / U.D
            .W *= U.W
            .E *= U.E
            .Cw *= U.D ^ 6
            If DoRound Then
                .bf = Math.Round(.bf, CInt(U.rD))
                .D = Math.Round(.D, CInt(U.rD))
                .k = Math.Round(.k, CInt(U.rD))
                .rT = Math.Round(.rT, CInt(U.rD))
                .rX = Math.Round(.rX, CInt(U.rD))
                .rY = Math.Round(.rY, CInt(U.rD))
                .T = Math.Round(.T, CInt(U.rD))
                .tf = Math.Round(.tf, CInt(U.rD))
                .tP = Math.Round(.tP, CInt(U.rD))
                .tw = Math.Round(.tw, CInt(U.rD))
                .A = Math.Round(.A, U.rA)
                ' The digit counts are derived from U.rI. With U.rI = 2, Cw keeps 4 decimals and J
                ' keeps 3, one more than Ixx and Iyy.
                .Cw = Math.Round(.Cw, U.rI * 2)
                .Fy = Math.Round(.Fy, U.rfc)
                .Ixx = Math.Round(.Ixx, U.rI)
                .Iyy = Math.Round(.Iyy, U.rI)
                .J = Math.Round(.J, U.rI + 1)
                .Sxx = Math.Round(.Sxx, U.rSx)
                .Syy = Math.Round(.Syy, U.rSx)
                .Zxx = Math.Round(.Zxx, U.rSx)
                .Zyy = Math.Round(.Zyy, U.rSx)
                .W = Math.Round(.W, U.rW)
                .E = Math.Round(.E, U.rE)
            End If
        End With

    End Sub

    ''' <summary>
    ''' The diameters scale by U.Dx, not U.D, and Ixx scales by U.Dx to the fourth power instead of
    ''' U.I. With U.Dx = 10, Ixx grows by a factor of 10,000.
    ''' </summary>
    Public Sub ModifyUnits_Tieback(ByRef S As Tieback, ByVal U As UnitConversion, ByVal DoRound As Boolean)
        With S
            .Dfix *= U.Dx
            .Dinternal *= U.Dx
            .Dstrand *= U.Dx
            .Afree *= U.A
            .Astrand *= U.A
            .Afix *= U.A
            .Ixx *= U.Dx ^ 4
            .Sxx *= U.Sx
            .Efix *= U.E
            .Efree *= U.E
            .Fc *= U.fc
            .Fy *= U.fc
            .Pressure *= U.PR
            .Clim1 *= U.S
            .Clim2 *= U.S
            .Fall *= U.F
            .FallGEO *= U.F
            .Fmax *= U.F
            .FmaxGEO *= U.F
            If DoRound Then
                ' The diameters were converted with U.Dx but are rounded with U.rD.
                .Dfix = Math.Round(.Dfix, U.rD)
                .Dinternal = Math.Round(.Dinternal, U.rD)
                .Dstrand = Math.Round(.Dstrand, U.rD)
                ' Afree keeps two more decimals than the other areas, and Ixx and Sxx keep three
                ' more than their base counts. Pressure is fixed at 2 decimals.
                .Afree = Math.Round(.Afree, U.rA + 2)
                .Astrand = Math.Round(.Astrand, U.rA)
                .Afix = Math.Round(.Afix, U.rA)
                .Ixx = Math.Round(.Ixx, U.rI + 3)
                .Sxx = Math.Round(.Sxx, U.rSx + 3)
                .Efix = Math.Round(.Efix, U.rE)
                .Efree = Math.Round(.Efree, U.rE)
                .Fc = Math.Round(.Fc, U.rfc)
                .Fy = Math.Round(.Fy, U.rfc)
                .Pressure = Math.Round(.Pressure, 2)
                .Clim1 = Math.Round(.Clim1, U.rS)
                .Clim2 = Math.Round(.Clim2, U.rS)
                .Fall = Math.Round(.Fall, U.rF)
                .FallGEO = Math.Round(.FallGEO, U.rF)
                .Fmax = Math.Round(.Fmax, U.rF)
                .FmaxGEO = Math.Round(.FmaxGEO, U.rF)
            End If
        End With

    End Sub

    ''' <summary>
    ''' The spring constants use compound factors: Kx and kT scale by U.F / (U.Dx * U.L), and kROT
    ''' by U.F / U.L. EI scales by U.E * U.I, and the wL entries use the pressure factor U.S.
    ''' </summary>
    Public Sub ModifyUnits_Supports(ByRef S As Support, ByVal U As UnitConversion, ByVal DoRound As Boolean, _
                                                                        ByRef DS As DesignSection)
        With S
            .Z *= U.L
            .X *= U.L
            .Lfix *= U.L
            .Lfree *= U.L
            .LuH *= U.L
            .LuV *= U.L
            .S *= U.L
            .Kx *= U.F / (U.Dx * U.L)
            .kROT *= U.F / U.L
            .kT *= U.F / (U.Dx * U.L)
            .EA *= U.F
            .EI *= U.E * U.I
            .FSP_MAX *= U.F
            .FSP_MIN *= U.F
            ' The loop expects every per-stage array to reach the upper bound of DS.Stages. If one
            ' is shorter or Nothing, the exception ends the loop and the remaining entries stay
            ' unconverted. Execution still continues to rounding.
            Try
                For i As Integer = 0 To DS.Stages.GetUpperBound(0)
                    .Prestress(i) *= U.F
                    .Pall(i) *= U.F
                    .PallGEO(i) *= U.F
                    .PallSTR(i) *= U.F
                    .Pult(i) *= U.F
                    .PultGEO(i) *= U.F
                    .PultSTR(i) *= U.F
                    .Fx(i) *= U.F
                    .wL(i) *= U.S
                Next
            Catch ex As Exception

            End Try

            ' Lengths round to U.rL, while the stiffness terms use fixed counts of 3, 5 and 8
            ' decimals.
            If DoRound Then
                .Z = Math.Round(.Z, U.rL)
                .X = Math.Round(.X, U.rL)
                .Lfix = Math.Round(.Lfix, U.rL)
                .Lfree = Math.Round(.Lfree, U.rL)
                .LuH = Math.Round(.LuH, U.rL)
                .LuV = Math.Round(.LuV, U.rL)
                .S = Math.Round(.S, U.rL)
                .Kx = Math.Round(.Kx, 3)
                .kROT = Math.Round(.kROT, 5)
                .kT = Math.Round(.kT, 8)
                .EA = Math.Round(.EA, U.rF)
                ' The digit count is the product of two counts, so U.rE = 2 and U.rI = 3 round EI
                ' to 6 decimals.
                .EI = Math.Round(.EI, U.rE * U.rI)
                .FSP_MAX = Math.Round(.FSP_MAX, U.rF)
                .FSP_MIN = Math.Round(.FSP_MIN, U.rF)
                ' This has the same catch-and-continue behaviour as the conversion loop, so a
                ' short array stops rounding for the entries after it.
                Try
                    For i As Integer = 0 To DS.Stages.GetUpperBound(0)
                        .Prestress(i) = Math.Round(.Prestress(i), U.rF)
                        .Pall(i) = Math.Round(.Pall(i), U.rF)
                        .PallSTR(i) = Math.Round(.PallSTR(i), U.rF)
                        .PallGEO(i) = Math.Round(.PallGEO(i), U.rF)
                        .Pult(i) = Math.Round(.Pult(i), U.rF)
                        .PultGEO(i) = Math.Round(.PultGEO(i), U.rF)
                        .PultSTR(i) = Math.Round(.PultSTR(i), U.rF)
                        .Fx(i) = Math.Round(.Fx(i), U.rF)
                        .wL(i) = Math.Round(.wL(i), 3)
                    Next
                Catch ex As Exception

                End Try


            End If
        End With

    End Sub

    ''' <summary>
    ''' qX, qZ and Z hold two entries per stage in their first dimension, and each loop iteration
    ''' converts both. Nothing catches errors here, so arrays shorter than the stage count raise to
    ''' the caller.
    ''' </summary>
    Public Sub ModifyUnits_Surcharges(ByRef S As Surcharge, ByVal U As UnitConversion, ByVal DoRound As Boolean, _
                                                                            ByRef DS As DesignSection)
        For i = 0 To DS.Stages.GetUpperBound(0)
            S.qX(0, i) *= U.S
            S.qX(1, i) *= U.S
            S.qZ(0, i) *= U.S
            S.qZ(1, i) *= U.S
            S.Z(0, i) *= U.L
            S.Z(1, i) *= U.L
        Next
        ' XkeepBack and the two X entries are single values, not per-stage values, and are
        ' converted once.
        S.XkeepBack *= U.L
        S.X(0) *= U.L
        S.X(1) *= U.L
        If DoRound Then
            For i = 0 To DS.Stages.GetUpperBound(0)
                S.qX(0, i) = Math.Round(S.qX(0, i), U.rS)
                S.qX(1, i) = Math.Round(S.qX(1, i), U.rS)
                S.qZ(0, i) = Math.Round(S.qZ(0, i), U.rS)
                S.qZ(1, i) = Math.Round(S.qZ(1, i), U.rS)
                S.Z(0, i) = Math.Round(S.Z(0, i), U.rL)
                S.Z(1, i) = Math.Round(S.Z(1, i), U.rL)
            Next
            S.XkeepBack = Math.Round(S.XkeepBack, U.rL)
            S.X(0) = Math.Round(S.X(0), U.rL)
            S.X(1) = Math.Round(S.X(1), U.rL)
        End If
    End Sub

    ''' <summary>
    ''' Px and Pz scale as force per length, U.F / U.L. Their per-stage depths Z scale by U.L.
    ''' </summary>
    Public Sub ModifyUnits_LineLoads(ByRef L As LineLoad, ByVal U As UnitConversion, ByVal DoRound As Boolean, _
                                                                            ByRef DS As DesignSection)
        For i = 0 To DS.Stages.GetUpperBound(0)
            L.Px(i) *= U.F / U.L
            L.Pz(i) *= U.F / U.L
            L.Z(i) *= U.L
        Next
        L.X *= U.L
        If DoRound Then
            For i = 0 To DS.Stages.GetUpperBound(0)
                ' Px and Pz are fixed at 3 decimals, while Z keeps one more decimal than U.rL.
                L.Px(i) = Math.Round(L.Px(i), 3)
                L.Pz(i) = Math.Round(L.Pz(i), 3)
                L.Z(i) = Math.Round(L.Z(i), U.rL + 1)
            Next
            L.X = Math.Round(L.X, U.rL)
        End If
    End Sub

    ''' <summary>
    ''' The two per-stage depths scale by U.L, and the single value g uses its own U.g factor and
    ''' U.rg digit count.
    ''' </summary>
    Public Sub ModifyUnits_GroundWater(ByRef GW As GroundWater, ByVal U As UnitConversion, ByVal DoRound As Boolean, _
                                                                        ByRef DS As DesignSection)
        For i = 0 To DS.Stages.GetUpperBound(0)
            GW.Z(i) *= U.L
            GW.Zexc(i) *= U.L
        Next
        GW.g *= U.g

        If DoRound Then
            For i = 0 To DS.Stages.GetUpperBound(0)
                GW.Z(i) = Math.Round(GW.Z(i), U.rL)
                GW.Zexc(i) = Math.Round(GW.Zexc(i), U.rL)
            Next
            GW.g = Math.Round(GW.g, U.rg)
        End If

        ' Each custom surface element converts itself through its own ModifyUnits with the same U
        ' and DoRound. A failing element is swallowed and stops the rest.
        Try
            If GW.CustomSurface IsNot Nothing Then
                For i = 0 To GW.CustomSurface.GetUpperBound(0)
                    GW.CustomSurface(i).ModifyUnits(U, DoRound)
                Next
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' The layer elevations are indexed from 1 to Nlayers, so index 0 is never touched. With
    ''' Nlayers = 0 only X, Y and Z change.
    ''' </summary>
    Public Sub ModifyUnits_Layers(ByRef L As Boring, ByVal U As UnitConversion, ByVal DoRound As Boolean)
        Dim N As Integer = L.Nlayers
        L.X *= U.L
        L.Y *= U.L
        L.Z *= U.L
        For i = 1 To N
            L.EL(i) *= U.L
        Next
        If DoRound Then
            For i = 1 To N
                ' Elevations and coordinates are fixed at 3 decimals rather than U.rL.
                L.EL(i) = Math.Round(L.EL(i), 3)
            Next
            L.X = Math.Round(L.X, 3)
            L.Y = Math.Round(L.Y, 3)
            L.Z = Math.Round(L.Z, 3)
        End If
    End Sub

    ''' <summary>
    ''' Every grid point in both dimensions is converted. The heads and coordinates use U.L, u uses
    ''' U.S, and kx and ky use U.Dx.
    ''' </summary>
    Public Sub ModifyUnits_FlowNet(ByRef G(,) As GroundWaterPoint, ByVal U As UnitConversion, ByVal DoRound As Boolean)
        Dim Nx As Integer = G.GetUpperBound(0)
        Dim Ny As Integer = G.GetUpperBound(1)
        For ix = 0 To Nx
            For iy = 0 To Ny
                G(ix, iy).H *= U.L
                G(ix, iy).Ho *= U.L
                G(ix, iy).Hp *= U.L
                G(ix, iy).u *= U.S
                G(ix, iy).kx *= U.Dx
                G(ix, iy).ky *= U.Dx
                G(ix, iy).X *= U.L
                G(ix, iy).Y *= U.L
            Next
        Next
        ' X and Y are converted but not rounded. kx and ky keep 9 decimals.
        If DoRound Then
            For ix = 0 To Nx
                For iy = 0 To Ny
                    G(ix, iy).H = Math.Round(G(ix, iy).H, U.rL)
                    G(ix, iy).Ho = Math.Round(G(ix, iy).Ho, U.rL)
                    G(ix, iy).Hp = Math.Round(G(ix, iy).Hp, U.rL)
                    G(ix, iy).u = Math.Round(G(ix, iy).u, U.rS)
                    G(ix, iy).kx = Math.Round(G(ix, iy).kx, 9)
                    G(ix, iy).ky = Math.Round(G(ix, iy).ky, 9)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Both bounds are inclusive: k runs over stages 0 to nST and i over points 0 to W.Nd. The
    ''' spring arrays SpLI, SpLJ, SpRI and SpRJ hold one element per point, each with its own
    ''' per-stage arrays. Displacements use U.Dx, heights use U.L, moments U.M, shears U.F and
    ''' pressures U.S.
    ''' </summary>
    Public Sub ModifyUnits_WallResults(ByRef W As Wall, ByVal nST As Integer, ByVal U As UnitConversion, ByVal DoRound As Boolean)
        Dim i As Integer
        For k As Integer = 0 To nST
            For i = 0 To W.Nd
                W.dx(i, k) *= U.Dx
                W.HTL(i, k) *= U.L
                W.HTR(i, k) *= U.L
                W.M(i, k) *= U.M
                W.MultL(i, k) *= U.M
                W.MultR(i, k) *= U.M
                W.QpresI(i, k) *= U.S
                W.QpresJ(i, k) *= U.S
                W.SpLI(i).Sa(k) *= U.S
                W.SpLI(i).So(k) *= U.S
                W.SpLI(i).Sp(k) *= U.S
                W.SpLI(i).Sv(k) *= U.S
                W.SpLI(i).R(k) *= U.S
                W.SpLJ(i).Sa(k) *= U.S
                W.SpLJ(i).So(k) *= U.S
                W.SpLJ(i).Sp(k) *= U.S
                W.SpLJ(i).Sv(k) *= U.S
                W.SpLJ(i).R(k) *= U.S
                W.SpRI(i).Sa(k) *= U.S
                W.SpRI(i).So(k) *= U.S
                W.SpRI(i).Sp(k) *= U.S
                W.SpRI(i).Sv(k) *= U.S
                W.SpRI(i).R(k) *= U.S
                W.SpRJ(i).Sa(k) *= U.S
                W.SpRJ(i).So(k) *= U.S
                W.SpRJ(i).Sp(k) *= U.S
                W.SpRJ(i).Sv(k) *= U.S
                W.SpRJ(i).R(k) *= U.S
                W.SvL(i, k) *= U.S
                W.SvR(i, k) *= U.S
                W.SvTL(i, k) *= U.S
                W.SvTR(i, k) *= U.S
                W.TpresI(i, k) *= U.S
                W.TpresJ(i, k) *= U.S
                W.EQI(i, k) *= U.S
                W.EQJ(i, k) *= U.S
                W.VI(i, k) *= U.F
                W.VJ(i, k) *= U.F
                W.VultL(i, k) *= U.F
                W.VultR(i, k) *= U.F
                W.WpresL(i, k) *= U.S
                W.WpresR(i, k) *= U.S
            Next
        Next
    End Sub

    ''' <summary>
    ''' Each stage's SLP grid is passed point by point to MOD_SlopeStabl.ModifyUnits_SlopePoint.
    ''' </summary>
    Public Sub ModifyUnits_StageSlopePoint(ByRef ST() As Stage, ByVal U As UnitConversion, ByVal DoRound As Boolean)
        Dim NS0 As Integer = ST.GetUpperBound(0)
        Dim NS1 As Integer
        Dim NS2 As Integer
        Dim i, j, k As Integer
        For i = 0 To NS0
            ' Each stage has its own Try, so a stage whose SLP is Nothing or fails mid-grid is
            ' skipped and the next stage is still processed.
            Try
                NS1 = ST(i).SLP.GetUpperBound(0)
                NS2 = ST(i).SLP.GetUpperBound(1)
                For j = 0 To NS1
                    For k = 0 To NS2
                        MOD_SlopeStabl.ModifyUnits_SlopePoint(ST(i).SLP(j, k), U, DoRound)
                    Next
                Next
            Catch ex As Exception

            End Try

        Next
    End Sub

End Module
