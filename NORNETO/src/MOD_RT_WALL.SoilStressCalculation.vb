' Fills, stage by stage, the per-node arrays on each RL line of an RT_Wall: pore pressure up,
' vertical stresses svt and sve, base stress sy, lateral stresses sxi/sxj read from the Wall's
' spring results, surcharge qy, and side-specific cohesion and friction. Calculate_RT_WallStress
' sets the order of these steps. Pore pressure is computed first, because the vertical-stress and
' sy steps subtract up from total stress. Lateral and surcharge loads follow, then the factor and
' capacity routines. Other helpers here lay out rebar points along a sloped face, resize the REB
' arrays together, and snap stage surface end points onto the wall outline. The stage index n /
' MyN selects the column in each two-dimensional per-node array.
Option Strict Off
Option Explicit On

Imports NORNETO.ModMain

Partial Module MOD_RT_WALL
    ''' <summary>
    ''' Resizes the six parallel REB arrays to upper bound n together so they stay index-aligned.
    ''' When growing, each new slot copies the entry at the old last index; for example, going from
    ''' 2 to 4 fills slots 3 and 4 with slot 2's values. Shrinking just truncates. An exception such
    ''' as REB being Nothing ends the call at GetUpperBound, before any array is touched, and is
    ''' swallowed.
    ''' </summary>
    Public Sub RT_Wall_RedimREB(ByRef R As RT_Wall, ByRef n As Integer)
        Try
            Dim oldN As Integer
            Dim ii As Integer
            oldN = R.REB.GetUpperBound(0)
            ReDim Preserve R.REB(n)
            ReDim Preserve R.REB_C(n)
            ReDim Preserve R.REB_S(n)
            ReDim Preserve R.REB_Use(n)
            ReDim Preserve R.REB_N(n)
            ReDim Preserve R.REB_Ast(n)
            If oldN < n Then
                For ii = oldN + 1 To n
                    R.REB(ii) = R.REB(oldN)
                    R.REB_C(ii) = R.REB_C(oldN)
                    R.REB_S(ii) = R.REB_S(oldN)
                    R.REB_Use(ii) = R.REB_Use(oldN)
                    R.REB_N(ii) = R.REB_N(oldN)
                    R.REB_Ast(ii) = R.REB_Ast(oldN)
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds evenly spaced bar points XP/YP along the line from (X1,Y1) to (X2,Y2), offset inside
    ''' by cover. The points are laid out horizontally first and then rotated onto the line. Lengths
    ''' given in bar units (cover, extensions, diameters, spacing SRBN) are divided by FC to reach
    ''' coordinate units.
    ''' </summary>
    Public Sub SetNormalLine_Reinforcement(ByRef RB As Rebar, ByRef RBN As Rebar, ByRef SRBN As Double, ByRef XP() As Double, ByRef YP() As Double, ByRef X1 As Double, ByRef X2 As Double, ByRef Y1 As Double, ByRef Y2 As Double, ByVal Coff As Double, ByVal Ext1 As Double, ByVal Ext2 As Double, ByRef MyU As Integer, ByRef MyI As ProjectInformation)
        Dim ap As New Pen(Color.Black)
        Dim ii As Integer
        Dim FC As Double
        Select Case MyU
            Case 1
                FC = 12
            Case Is >= 2
                FC = MyI.ConvLD
        End Select
        ' Coff, Ext1 and Ext2 are ByVal, so these divisions change only local copies. Bar
        ' diameters are divided by FC where they are used below.
        Coff = Coff * (1 / FC)

        Ext1 = Ext1 * (1 / FC)
        Ext2 = Ext2 * (1 / FC)


        Dim DistCR As Double
        DistCR = Math.Sqrt((Y2 - Y1) ^ 2 + (X2 - X1) ^ 2)

        Dim THT As Double
        Dim XRB(1) As Double
        Dim YRB(1) As Double
        Dim StrLen As Double

        '#################################################################
        'THIS IS DONE FOR SLOPING WALLS. FIRST DRAW HORIZONTAL REBARS AND THEN DIRECT THEM BY ROTATION
        XRB(0) = X1 - Ext1 + RBN.D / FC
        ' The bar row sits below the first point by the cover plus half of RB's and half of RBN's
        ' diameter, which is the centre-to-centre offset of an RBN bar touching an RB bar.
        YRB(0) = Y1 - Coff - RB.D / (2 * FC) - RBN.D / (2 * FC)

        ' X1 + DistCR is where the second point lands once the line is laid flat. The end is
        ' extended by Ext2 and pulled in by one RBN diameter, mirroring the start.
        XRB(1) = X1 + DistCR + Ext2 - RBN.D / FC
        YRB(1) = Y1 - Coff - RB.D / (2 * FC) - RBN.D / (2 * FC)

        THT = FindAnglefromX(X2, Y2, X1, Y1)

        '#################################################################

        Dim NumLines, cstep As Double
        Dim I As Integer

        NumLines = Math.Abs(XRB(1) - XRB(0)) * FC / SRBN
        NumLines = Math.Round(NumLines, 0)
        I = NumLines
        I = Math.Max(I, 1)

        cstep = Math.Abs(XRB(1) - XRB(0)) / I
        ' Adding one interval guarantees the actual spacing never exceeds SRBN, since rounding
        ' down can leave it slightly too wide.
        If cstep > SRBN / FC Then
            I = I + 1
            cstep = Math.Abs(XRB(1) - XRB(0)) / I
        End If

        ReDim Preserve XP(I)
        ReDim Preserve YP(I)
        For ii = 0 To I
            XP(ii) = XRB(0) + cstep * ii
            YP(ii) = YRB(0)
        Next

        ' Rotation is about the first point (X1,Y1) by the angle found for the line. It is skipped
        ' when the angle is zero, because the flat layout already lies on the line.
        If THT <> 0 Then
            Rotate_CoordinatesMult(XP, YP, X1, Y1, THT)
        End If
        ap.Dispose()

    End Sub
    ''' <summary>
    ''' Moves the end points of each stage's left and right ground surfaces onto the RT_Wall
    ''' outline. It then deletes interior surface points that would make x fold back past those end
    ''' points.
    ''' </summary>
    Public Sub Recheck_StagePoints_RT_Wall(ByRef MyST() As Stage,
                                ByRef R As RT_Wall, ByRef MyW As Wall)
        Dim NST, ii, NumP, NumP1, NumP2 As Integer

        NST = MyST.GetUpperBound(0)

        Dim wallmaxX, wallminX, wallmaxY, wallminY As Double

        ' The bounding box of the outline decides whether a surface elevation is above, below or
        ' within the wall's height. R.y is indexed with R.x's bounds, so the two arrays must be
        ' the same length.
        wallmaxX = R.x(0)
        wallminX = R.x(0)
        wallmaxY = R.y(0)
        wallminY = R.y(0)

        For ii = 0 To R.x.GetUpperBound(0)
            wallmaxX = Math.Max(wallmaxX, R.x(ii))
            wallminX = Math.Min(wallminX, R.x(ii))

            wallmaxY = Math.Max(wallmaxY, R.y(ii))
            wallminY = Math.Min(wallminY, R.y(ii))
        Next

        Dim Yst, Xright As Double
        Dim XA, XB As Double
        'THIS SECTION IS FOR LEFT SURFACE POINTS
        For ii = 0 To NST

            ' The last SurfaceL point is the one that meets the wall. Above or below the outline
            ' it goes to MyW.X; within the outline it goes to the left limit XA at its elevation,
            ' or to MyW.X if no limit is found.
            NumP1 = MyST(ii).SurfaceL.GetUpperBound(0)
            For jj As Integer = 0 To NST
                Yst = MyST(ii).SurfaceL(NumP1).Y
                If Yst >= wallmaxY Then
                    MyST(ii).SurfaceL(NumP1).X = MyW.X
                Else
                    If Yst < wallminY Then
                        MyST(ii).SurfaceL(NumP1).X = MyW.X
                    Else
                        Dim xr As Boolean = Find_RT_Xlimits_AtEL(R, Yst, XA, XB)
                        If xr = True Then
                            MyST(ii).SurfaceL(NumP1).X = XA
                        Else
                            MyST(ii).SurfaceL(NumP1).X = MyW.X
                        End If
                    End If
                End If


            Next
        Next



        'THIS SECTION IS FOR RIGHT SURFACE POINTS AND WALL LEFT SURFACE POINTS
        For ii = 0 To NST
            ' The first SurfaceR point is the one that meets the wall from the right.
            NumP1 = 0
            For jj As Integer = 0 To NST
                NumP2 = MyST(ii).SurfaceL.GetUpperBound(0)

                Yst = MyST(ii).SurfaceR(NumP1).Y

                'If it is above the wall maximum elev
                If Yst > wallmaxY Then
                    ' Above the wall, the right surface starts a tiny step right of the left
                    ' surface's end, so the two never share an x.
                    Xright = MyST(ii).SurfaceL(NumP2).X + 0.0001
                Else
                    'Now it is in the middle
                    'If it is lower than the minimum elev of wall, the set it to the main surface X
                    If Yst < wallminY Then
                        ' Below the wall's lowest point, the start snaps to the outline's largest
                        ' x.
                        Xright = wallmaxX
                    Else
                        Find_RT_Xlimits_AtEL(R, MyST(ii).SurfaceR(NumP1).Y, XA, XB)

                        'This is to remember about the influence of vertical line
                        If XA = wallminX Then
                            If Yst = R.y(1) Then XA = R.x(2)

                        End If
                        ' Within the wall's height, the right surface starts at the right limit XB
                        ' that Find_RT_Xlimits_AtEL returns for that elevation.
                        Xright = XB
                    End If

                End If

                MyST(ii).SurfaceR(NumP1).X = Xright
            Next
        Next


        '*****************************************************
        'CHECK IF SHAERE POINTS HAVE INCREASING X. RECTIFY THEM
        '*****************************************************
        For ii = 0 To NST
' After an erase the scan restarts for the same stage and re-reads the upper bound. The stage is
' done only when a full pass finds no interior point at or beyond the last point's x.
Repeat:
            NumP2 = MyST(ii).SurfaceL.GetUpperBound(0)

            For jj As Integer = 1 To NumP2 - 1
                If MyST(ii).SurfaceL(jj).X >= MyST(ii).SurfaceL(NumP2).X Then Erase_SurfacePoint(MyST(ii), jj, True) : GoTo Repeat

            Next
        Next

        For ii = 0 To NST
Repeat2:
            NumP2 = MyST(ii).SurfaceR.GetUpperBound(0)

            For jj As Integer = 1 To NumP2 - 1
                ' For the right surface, interior points at or left of the first point are
                ' removed. The erase call passes False here and True in the left pass.
                If MyST(ii).SurfaceR(jj).X <= MyST(ii).SurfaceR(0).X Then Erase_SurfacePoint(MyST(ii), jj, False) : GoTo Repeat2

            Next
        Next


    End Sub
    ''' <summary>
    ''' Sets cohesion and friction at both sides (i and j) of each RL node from the soil found at
    ''' that point, with cohesion divided by ConvS. Nodes lying exactly on a boring layer elevation
    ''' take soil sampled 0.01 above or below instead.
    ''' </summary>
    Public Sub Place_RT_Wal_SoilP(ByRef MyN As Integer, ByVal MyB As Boring, ByRef ST As Stage, ByVal MyW As Wall, ByRef R As RT_Wall, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByVal MyU As Integer, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean)
        Dim jj, ii, LastP As Integer
        Dim C As Soil
        Dim NumBor As Integer
        Dim HVB As Integer
        NumBor = R.RL.GetUpperBound(0)


        Dim ConvS As Double
        ConvS = 1000
        ' The cohesion divisor is 1000 for MyU below 2; otherwise it is GeneralInfo.ConvC.
        If MyU >= 2 Then ConvS = GeneralInfo.ConvC

        For jj = 0 To NumBor
            LastP = R.RL(jj).xp.GetUpperBound(0)
            For ii = 0 To LastP


                If UseCustomLineMode = True Then
                    ' In custom line mode, an equivalent boring is built at the node's x before
                    ' the soil is looked up.
                    DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, R.RL(jj).xp(ii), DS, MyB, MySoils)
                End If

                C = SoilAt_XYZ(MyN, R.RL(jj).xp(ii), R.RL(jj).yp(ii), ST, MyB, MyW, MySoils, tempUserCode, False, DS, False, False, False)
                HVB = Is_At_LayerChange(MyB, R.RL(jj).yp(ii))

                ' A line whose first and last points share an elevation gets the same soil on both
                ' sides. If the line sits on a layer boundary (HVB > 1), it takes the soil just
                ' below it.
                If R.RL(jj).yp(0) = R.RL(jj).yp(LastP) Then
                    R.RL(jj).ci(ii) = C.c / ConvS
                    R.RL(jj).cj(ii) = C.c / ConvS
                    R.RL(jj).fri(ii) = C.FR
                    R.RL(jj).frj(ii) = C.FR


                    If HVB > 1 Then
                        C = SoilAt_XYZ(MyN, R.RL(jj).xp(ii), R.RL(jj).yp(ii) - 0.01, ST, MyB, MyW, MySoils, tempUserCode, False, DS, False, False, False)
                        R.RL(jj).ci(ii) = C.c / ConvS
                        R.RL(jj).cj(ii) = C.c / ConvS
                        R.RL(jj).fri(ii) = C.FR
                        R.RL(jj).frj(ii) = C.FR
                    End If
                Else
                    ' HVB = 1 (a match with EL(1)) is treated like no layer change, so these values
                    ' take the soil at the point.
                    If HVB <= 1 Then
                        R.RL(jj).ci(ii) = C.c / ConvS
                        R.RL(jj).cj(ii) = C.c / ConvS

                        R.RL(jj).fri(ii) = C.FR
                        R.RL(jj).frj(ii) = C.FR
                    End If

                    ' On a sloped or vertical line that crosses a layer elevation, the i side
                    ' takes the soil 0.01 above and the j side the soil 0.01 below. The two sides
                    ' of the node can therefore carry different layers.
                    If HVB > 1 Then
                        C = SoilAt_XYZ(MyN, R.RL(jj).xp(ii), R.RL(jj).yp(ii) + 0.01, ST, MyB, MyW, MySoils, tempUserCode, False, DS, False, False, False)
                        R.RL(jj).ci(ii) = C.c / ConvS
                        R.RL(jj).fri(ii) = C.FR
                        C = SoilAt_XYZ(MyN, R.RL(jj).xp(ii), R.RL(jj).yp(ii) - 0.01, ST, MyB, MyW, MySoils, tempUserCode, False, DS, False, False, False)
                        R.RL(jj).cj(ii) = C.c / ConvS
                        R.RL(jj).frj(ii) = C.FR
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Returns the index ii (1..NL) of the boring layer elevation EL(ii) that exactly equals Z, or
    ''' -1. The match uses exact floating equality, and if several elevations match, the last one
    ''' wins.
    ''' </summary>
    Public Function Is_At_LayerChange(ByRef B As Boring, ByRef Z As Double) As Integer

        Dim ii, jj As Integer
        Dim NL As Integer

        Is_At_LayerChange = -1

        NL = B.Layers.GetUpperBound(0)
        ' With NL of 1 or less, no check is made and the result stays -1. EL(0) is never compared.
        If NL > 1 Then
            For ii = 1 To NL
                If Z = B.EL(ii) Then Is_At_LayerChange = ii
            Next
        End If

    End Function
    ''' <summary>
    ''' Runs one stage n of the stress build-up in a fixed order. up must exist before svt/sve and
    ''' sy are computed, and the wall spring results must exist before sx is read. Loads from the
    ''' shared Footings and Buildings collections are added after surcharges and line loads. Factors
    ''' and heel/toe capacity come last.
    ''' </summary>
    Public Sub Calculate_RT_WallStress(ByRef R As RT_Wall, ByRef W As Wall, ByRef n As Integer, ByRef ST As Stage, ByRef DR_Side As Integer, ByRef MyB As Boring, ByRef GWT As GroundWater, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef DS As DesignSection, ByRef Windex As Integer, ByRef TempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef CC As ConcreteCode, ByRef UseCustomLineMode As Boolean, ByRef DSindex As Integer)

        Calc_RT_Wpres(n, R, W, ST, GWT, MyU, DS.ProjectInfo, DS)
        Calc_SV_RT_Wal(n, R, W, W.X, W.Top, ST, GWT, MyB, MyU, MySoils, DS)
        Calc_RT_sy(n, R, W, ST, MyB, GWT, MyU, MySoils, DS)
        Calc_RT_sx_FromWall(R, W, n, DR_Side)
        If R.UseKey = True Then
            ' Shear-key stresses are added only when the wall has a key.
            Calculate_ShearKeyStresses(n, R, ST, MySoils, GWT, W, TempUserCode, DR_Side, MyB, DS, MyU, UseCustomLineMode)
        End If



        Calc_RT_Wall_Sur(n, R, W, W.X, W.Y, ST, GWT, MyB, MyU, MySoils, DS, TempUserCode)
        Calc_RT_Wall_QyLineLoads(n, R, ST, W, DS.LineLoads, TempUserCode)
        Calc_RT_WallFootingsSur(n, R, Footings, W, W.X, W.Y, ST, GWT, MyB, MyU, MySoils, DS, TempUserCode)
        Calc_RT_Wall_BuildingsSur(n, Buildings, R, W, W.X, W.Y, ST, GWT, MyB, MyU, MySoils, DS, TempUserCode)

        Calc_RT_Wall_Factors(n, R, W, W.X, W.Top, ST, GWT, MyB, MyU, MySoils, DS, DR_Side, Windex, TempUserCode, SoilCase1, UseStandardFactorB, StandardFactor, CC, UseCustomLineMode)
        n = n
        Dim WallFS As Double = 1
        ' The structural factor passed to the capacity step is 1 unless the stage turns on its own
        ' wall factor.
        If ST.UseWallFS = True Then WallFS = ST.FS_STR_Wall

        Calc_RT_Wall_HeelToeCap(n, R, W, WallFS, DR_Side, MyU, ST.UseWallAxial, CC, DS, DSindex)
        n = n
    End Sub
    ''' <summary>
    ''' Copies lateral pressure from the Wall's left or right spring results onto every RL node that
    ''' is not at the bottom and whose xDir is nonzero. Lines lying flat at W.Top get zero sx and
    ''' sy. Shear-direction nodes get zero sx.
    ''' </summary>
    Public Sub Calc_RT_sx_FromWall(ByRef R As RT_Wall, ByRef W As Wall, ByRef n As Integer, ByVal DR_Side As Integer)
        Dim ii, jj, NumP As Integer
        Dim Xint, Yint As Double
        Dim NumR As Integer
        Dim LeftX, rightX, xt As Double
        Dim yt, sxA, sxB As Double
        Dim AbovePoints As Boolean


        NumR = R.RL.GetUpperBound(0)

        For jj = 0 To NumR
            NumP = R.RL(jj).np

            LeftX = R.RL(jj).xp(0)
            yt = R.RL(jj).yp(0)
            rightX = R.RL(jj).xp(NumP)
            Yint = R.RL(jj).yp(NumP)
            For ii = 0 To NumP

                If R.RL(jj).IsAtBot(ii) = False Then


                    If yt = W.Top And Yint = W.Top Then

                        R.RL(jj).sxi(ii, n) = 0
                        R.RL(jj).sxj(ii, n) = 0
                        R.RL(jj).sy(ii, n) = 0
                    Else

                        If R.RL(jj).xDir(ii) = 0 Then
                            'shear
                            R.RL(jj).sxi(ii, n) = 0
                            R.RL(jj).sxj(ii, n) = 0
                        Else
                            'normal pressure
                            xt = R.RL(jj).xp(ii)

                            Dim yval As Double = R.RL(jj).yp(ii)

                            ' sxA and sxB receive the outline's left and right x limits at the
                            ' node's elevation, not stresses.
                            Dim IsValid As Boolean = Find_RT_Xlimits_AtEL(R, yval, sxA, sxB)

                            If IsValid = True Then

                                ' A node at R.x(2) always takes left-side pressure.
                                If xt = R.x(2) Then

                                    R.RL(jj).sxi(ii, n) = Set_RT_pressX_FromWall(True, R.RL(jj).yp(ii), W, n, True)
                                    R.RL(jj).sxj(ii, n) = Set_RT_pressX_FromWall(True, R.RL(jj).yp(ii), W, n, False)

                                Else

                                    ' Rounding to 3 decimals lets a node on the outline's left
                                    ' limit count as left despite tiny floating differences.
                                    If Math.Round(xt, 3) <= Math.Round(sxA, 3) And R.RL(jj).xDir(ii) <> 0 Then
                                        R.RL(jj).sxi(ii, n) = Set_RT_pressX_FromWall(True, R.RL(jj).yp(ii), W, n, True)
                                        R.RL(jj).sxj(ii, n) = Set_RT_pressX_FromWall(True, R.RL(jj).yp(ii), W, n, False)
                                    Else

                                        If xt <= W.X And R.RL(jj).xDir(ii) <> 0 Then
                                            R.RL(jj).sxi(ii, n) = Set_RT_pressX_FromWall(True, R.RL(jj).yp(ii), W, n, True)
                                            R.RL(jj).sxj(ii, n) = Set_RT_pressX_FromWall(True, R.RL(jj).yp(ii), W, n, False)
                                        Else
                                            If xt >= W.X And R.RL(jj).xDir(ii) <> 0 Then
                                                R.RL(jj).sxi(ii, n) = Set_RT_pressX_FromWall(False, R.RL(jj).yp(ii), W, n, True)
                                                R.RL(jj).sxj(ii, n) = Set_RT_pressX_FromWall(False, R.RL(jj).yp(ii), W, n, False)
                                            End If
                                            ii = ii
                                        End If

                                    End If
                                End If


                            Else

                                ' With no outline limits at this elevation, the side is chosen
                                ' only by comparing the node's x with the wall line W.X.
                                If xt <= W.X And R.RL(jj).xDir(ii) <> 0 Then
                                    R.RL(jj).sxi(ii, n) = Set_RT_pressX_FromWall(True, R.RL(jj).yp(ii), W, n, True)
                                    R.RL(jj).sxj(ii, n) = Set_RT_pressX_FromWall(True, R.RL(jj).yp(ii), W, n, False)
                                Else
                                    If xt >= W.X And R.RL(jj).xDir(ii) <> 0 Then
                                        R.RL(jj).sxi(ii, n) = Set_RT_pressX_FromWall(False, R.RL(jj).yp(ii), W, n, True)
                                        R.RL(jj).sxj(ii, n) = Set_RT_pressX_FromWall(False, R.RL(jj).yp(ii), W, n, False)
                                    End If
                                    ii = ii
                                End If
                            End If

                        End If


                    End If
                Else
                    'at bot
                End If

            Next

            ' At each line's ends, only one side keeps its value: the outward side is zeroed. xt
            ' still holds the x of the last node that took normal pressure, so that node decides
            ' which ends are zeroed. Line index 2 is zeroed like a line left of the wall.
            If xt <= W.X Then
                R.RL(jj).sxj(0, n) = 0
                R.RL(jj).sxi(NumP, n) = 0
            Else

                If jj = 2 Then
                    R.RL(jj).sxj(0, n) = 0
                    R.RL(jj).sxi(NumP, n) = 0
                Else
                    R.RL(jj).sxi(0, n) = 0
                    R.RL(jj).sxj(NumP, n) = 0
                End If


            End If


        Next

    End Sub

    ''' <summary>
    ''' Returns the spring value for stage nST at elevation yt on the left (SpL) or right (SpR) side
    ''' of the wall. It returns 0 when yt lies in no segment or when an exception occurs before a
    ''' value is set.
    ''' </summary>
    Public Function Set_RT_pressX_FromWall(ByRef IsLeft As Boolean, ByRef yt As Double, ByRef W As Wall, ByVal nST As Integer, ByVal FindInode As Boolean) As Double
        Dim jj As Integer
        Dim aval As Double

        Try
            For jj = 0 To W.Nd - 1
                ' Wall node elevations run downward, so segment jj spans EL(jj) at the top to
                ' EL(jj+1) at the bottom. The first segment that contains yt is used.
                If yt <= W.EL(jj) And yt >= W.EL(jj + 1) Then

                    If IsLeft = True Then

                        aval = Find_VALinBetweenX(yt, W.EL(jj), W.SpLJ(jj).R(nST), W.EL(jj + 1), W.SpLI(jj + 1).R(nST))

                        If yt = W.EL(jj) Then

                            If FindInode = True Then
                                aval = W.SpLI(jj).R(nST)
                            Else
                                aval = W.SpLJ(jj).R(nST)
                            End If
                        End If
                        ' This check comes second, so when yt equals the bottom elevation it
                        ' overrides the interpolated value.
                        If yt = W.EL(jj + 1) Then

                            If FindInode = True Then
                                aval = W.SpLI(jj + 1).R(nST)
                            Else
                                aval = W.SpLJ(jj + 1).R(nST)
                            End If
                        End If

                    Else
                        aval = Find_VALinBetweenX(yt, W.EL(jj), W.SpRJ(jj).R(nST), W.EL(jj + 1), W.SpRI(jj + 1).R(nST))

                        If yt = W.EL(jj) Then

                            If FindInode = True Then
                                aval = W.SpRI(jj).R(nST)
                            Else
                                aval = W.SpRJ(jj).R(nST)
                            End If
                        End If
                        If yt = W.EL(jj + 1) Then

                            If FindInode = True Then
                                aval = W.SpRI(jj + 1).R(nST)
                            Else
                                aval = W.SpRJ(jj + 1).R(nST)
                            End If
                        End If

                    End If
                    Exit For
                End If
            Next
        Catch ex As Exception
            jj = jj

        End Try

        Return aval

    End Function


    ''' <summary>
    ''' Sets the base stress sy on RL nodes that face downward (yDir &lt; 0) as effective vertical
    ''' stress minus the node's pore pressure up. Nodes at or above ground surface, upward or
    ''' sideways-facing nodes, and lines lying flat at or above W.Top get 0.
    ''' </summary>
    Public Sub Calc_RT_sy(ByRef MyN As Integer, ByRef R As RT_Wall, ByRef W As Wall, ByRef ST As Stage, ByRef MyB As Boring, ByRef GWT As GroundWater, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef DS As DesignSection)

        Dim ii, jj, NumP As Integer
        Dim sy, UW As Double
        Dim NumR As Integer

        NumR = R.RL.GetUpperBound(0)

        Dim yi, yj As Double

        For jj = 0 To NumR
            NumP = R.RL(jj).np



            For ii = 0 To NumP
                ' This condition holds only for lines that start at or below W.Top and reach below
                ' it. Lines lying along the top, or starting above it, get zero.
                If R.RL(jj).yp(0) <= W.Top And Math.Min(R.RL(jj).yp(NumP), R.RL(jj).yp(0)) < W.Top Then
                    If R.RL(jj).IsAtBot(ii) = False Then
                        If R.RL(jj).yDir(ii) < 0 Then
                            Dim wzv As Double = Water_EL(MyN, GWT, R.RL(jj).xp(ii), W.X)
                            UW = R.RL(jj).up(ii, MyN)
                            sy = SVE(MyN, R.RL(jj).xp(ii), R.RL(jj).yp(ii), wzv, 0, ST, MyB, W, True, MyU, MySoils, DS, R, DS.UseCustomLineMode, MOD_SoilCodes.SoilCodes(0), False)
                            R.RL(jj).sy(ii, MyN) = sy - UW

                            ' A node at or above the ground surface at its x carries no soil above
                            ' it, so its sy is cleared.
                            yi = Y_Surface(MyN, R.RL(jj).xp(ii), ST, W, R)
                            If R.RL(jj).yp(ii) >= yi Then
                                R.RL(jj).sy(ii, MyN) = 0
                            End If
                        Else
                            R.RL(jj).sy(ii, MyN) = 0
                        End If
                    End If
                Else
                    R.RL(jj).sy(ii, MyN) = 0
                End If
            Next

        Next


    End Sub
    ''' <summary>
    ''' Fills pore pressure up for stage MyN on every RL node. Only groundwater mode 1 computes
    ''' values; modes 2 and 3 leave up as it was. Calc_SV_RT_Wal and Calc_RT_sy then subtract these
    ''' values.
    ''' </summary>
    Public Sub Calc_RT_Wpres(ByRef MyN As Integer, ByRef R As RT_Wall, ByRef W As Wall, ByRef ST As Stage, ByRef GWT As GroundWater, ByRef MyU As Integer, ByRef MyI As ProjectInformation, ByRef DS As DesignSection)
        Dim ii, jj, NumP As Integer
        Dim PresAtLayer() As Double
        Dim u As Double
        Dim Zw As Double
        Dim NumR As Integer


        NumR = R.RL.GetUpperBound(0)

        Select Case GWT.Mode(MyN)
            Case 1 'hydrostatic
                For jj = 0 To NumR
                    NumP = R.RL(jj).yp.GetUpperBound(0)

                    For ii = 0 To NumP
                        ' A line lying flat at the wall top gets zero pore pressure.
                        If R.RL(jj).yp(0) = W.Top And R.RL(jj).yp(NumP) = R.RL(jj).yp(0) Then
                            R.RL(jj).up(ii, MyN) = 0
                        Else
                            R.RL(jj).up(ii, MyN) = Water_UatXYZ(MyN, GWT, W, ST, ST, R.RL(jj).xp(ii), R.RL(jj).yp(ii), 0, MyU, MyI, DS)
                        End If

                    Next
                Next

            Case 2


            Case 3

        End Select


    End Sub
    ''' <summary>
    ''' Fills total vertical stress svt and effective stress sve = svt - up on RL nodes, using the
    ''' groundwater level on the node's side of the wall.
    ''' </summary>
    Public Sub Calc_SV_RT_Wal(ByRef MyN As Integer, ByRef R As RT_Wall, ByRef MyW As Wall, ByRef Xwall As Double, ByRef Ywall As Double, ByRef ST As Stage, ByRef GWT As GroundWater, ByRef MyB As Boring, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef DS As DesignSection)
        Dim NumR As Integer
        Dim ii, jj, NumP As Integer
        Dim u As Double
        Dim Zw As Double

        NumR = R.RL.GetUpperBound(0)

        For jj = 0 To NumR

            NumP = R.RL(jj).xp.GetUpperBound(0)

            For ii = 0 To NumP
                ' Scanning a line stops at its first bottom node, so nodes after it are left
                ' unchanged.
                If R.RL(jj).IsAtBot(ii) = True Then Exit For
                If R.RL(jj).xp(0) = Xwall And R.RL(jj).xp(NumP) > Xwall And R.RL(jj).yp(0) = Ywall Then
                    R.RL(jj).svt(ii, MyN) = 0
                    R.RL(jj).sve(ii, MyN) = 0
                End If
                If R.RL(jj).IsAtBot(ii) = False Then
                    ' Nodes at or left of Xwall use GWT.Z. Nodes to the right use GWT.Zexc, unless
                    ' a custom water surface is set, which then gives the level at the node's x.
                    If R.RL(jj).xp(ii) <= Xwall Then
                        Zw = GWT.Z(MyN)
                    Else
                        Zw = GWT.Zexc(MyN)
                    End If

                    If GWT.UseCustomSurface(MyN) = True Then Zw = GWT.CustomSurface(MyN).Y_Surface(R.RL(jj).xp(ii))


                    u = SVE(MyN, R.RL(jj).xp(ii), R.RL(jj).yp(ii), Zw, 0, ST, MyB, MyW, True, MyU, MySoils, DS, True, DS.UseCustomLineMode, MOD_SoilCodes.SoilCodes(0), False)
                    R.RL(jj).svt(ii, MyN) = u
                    R.RL(jj).sve(ii, MyN) = R.RL(jj).svt(ii, MyN) - R.RL(jj).up(ii, MyN)
                End If
            Next
        Next

        ii = ii

    End Sub

    ''' <summary>
    ''' Adds strip surcharge pressure qy to the nodes of every sloped or horizontal RL line that is
    ''' neither a bottom nor a key line; vertical lines, where first and last x match, are skipped.
    ''' Each segment's start and end values come back from Qy_StripLoad through qy and Valqy2, and
    ''' Valqy1 is not used. If no surcharge is active for the stage, qy keeps whatever it held
    ''' before.
    ''' </summary>
    Public Sub Calc_RT_Wall_Sur(ByRef MyN As Integer, ByRef R As RT_Wall, ByRef MyW As Wall, ByRef Xwall As Double, ByRef Ywall As Double, ByRef ST As Stage, ByRef GWT As GroundWater, ByRef MyB As Boring, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef DS As DesignSection, ByRef tempUserCode As General_SoilCode)

        Dim ii, jj, NumP, NumL As Integer
        Try
            Dim BehindWall As Boolean

            Dim GAMA_Load As Double
            ' Surcharge pressures are scaled by the load factor from the first entry of the soil
            ' code.
            GAMA_Load = tempUserCode.S(0).F_LV
            Dim FirstSur As Boolean = True
            NumL = DS.Surcharges.GetUpperBound(0)
            For jj = 0 To NumL
                If DS.Surcharges(jj).IsActive(MyN) Then
                    Dim NumGi As Integer
                    NumGi = R.RL.GetUpperBound(0)
                    Try
                        For ii = 0 To NumGi

                            ' Bottom and key lines are recognised by the flag on their first node
                            ' only.
                            If R.RL(ii).IsAtBot(0) = False And R.RL(ii).IsKey(0) = False Then

                                NumP = R.RL(ii).xp.GetUpperBound(0)

                                If R.RL(ii).xp(0) <> R.RL(ii).xp(NumP) Then

                                    For jjk As Integer = 0 To NumP - 1

                                        Dim Valqy1, Valqy2, qy, xj, xi, yj, yi, SurEL1, SurEL2 As Double

                                        qy = 0
                                        Valqy2 = 0
                                        xi = R.RL(ii).xp(jjk)
                                        yi = R.RL(ii).yp(jjk)
                                        xj = R.RL(ii).xp(jjk + 1)
                                        yj = R.RL(ii).yp(jjk + 1)

                                        SurEL1 = ModMain.Y_Surface(MyN, xi, ST, MyW)
                                        SurEL2 = ModMain.Y_Surface(MyN, xj, ST, MyW)

                                        Valqy1 = Qy_StripLoad(MyN, DS.Surcharges(jj), xi, yi, xj, yj, SurEL1, SurEL2, ST, MyW, qy, Valqy2, GAMA_Load)

                                        ' Negative contributions are clamped to zero before being
                                        ' stored or added.
                                        qy = Math.Max(qy, 0)
                                        Valqy2 = Math.Max(Valqy2, 0)

                                        ' Interior nodes take the following segment's start qy
                                        ' and only the last node takes Valqy2. Later active
                                        ' surcharges add to the values set by the first one.
                                        If FirstSur = True Then
                                            R.RL(ii).qy(jjk, MyN) = qy
                                            R.RL(ii).qy(jjk + 1, MyN) = Valqy2
                                        Else
                                            R.RL(ii).qy(jjk, MyN) += qy
                                            If jjk = NumP - 1 Then R.RL(ii).qy(jjk + 1, MyN) += Valqy2
                                        End If

                                    Next

                                End If
                            End If

                        Next

                    Catch ex As Exception

                    End Try
                    ' This flag is cleared after the first active surcharge even if its inner loop
                    ' failed. Later surcharges then add to whatever that pass stored.
                    FirstSur = False

                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

End Module
