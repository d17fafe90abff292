' Converts a retaining wall's stored values between unit systems, builds and shows per-stage
' stability and bearing result tables, draws the wall beside a coordinates and reinforcement
' table, and computes wall moment and shear capacities at each elevation for every stage.
' ModifyUnits_RetaingWall scales the RT_Wall in place: lengths by U.L and bar sizes by U.Dx, with
' optional rounding. RT_wall_GenerateResultTable fills two string tables that
' Rt_Wall_PassResultsToGrid then copies into two DataGridViews. RTwall_MomentCapacitiesAllStages
' factors each stage's loads, passes them to CaverConcrete once per elevation, and divides the
' returned capacities by the same factors before storing them on the wall.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Module MOD_RT_WALL
    ''' <summary>
    ''' Of this line's arrays, ModifyUnits_RetaingWall converts only xp and yp; the stress, force
    ''' and load arrays are not converted in this module.
    ''' </summary>
    Structure RT_Line
        Dim np As Integer
        Dim xp() As Double
        Dim yp() As Double
        Dim an() As Double 'Applied distributed stress
        Dim xDir() As Integer
        Dim yDir() As Integer

        Dim ci() As Double
        Dim cj() As Double
        Dim fri() As Double
        Dim frj() As Double


        Dim sy(,) As Double
        Dim sxi(,) As Double
        Dim sxj(,) As Double
        Dim st(,) As Double
        Dim sve(,) As Double
        Dim svt(,) As Double
        Dim up(,) As Double
        Dim EQx(,) As Double 'EQ Forces
        Dim EQy(,) As Double
        Dim QLx(,) As Double 'Live load forces
        Dim QLy(,) As Double
        Dim qx(,) As Double 'Load combination for bearing
        Dim qy(,) As Double

        Dim IsAtBot() As Boolean
        Dim IsKey() As Boolean


    End Structure
    Structure RT_ShrinkageRline
        'Shrinkage and Temp Reinf
        Dim X() As Double
        Dim Y() As Double
        Dim D() As Double
    End Structure




    ''' <summary>
    ''' Works in place on R, so each call multiplies again; call it once per unit change. Areas
    ''' scale with the square of the bar factor: with U.Dx = 25.4, an Ast of 0.31 becomes 0.31 *
    ''' 645.16 = 200.0. Each group has its own Try, so an unallocated array (GetUpperBound on
    ''' Nothing throws) skips only the rest of that group, and elements before the failing index
    ''' stay converted.
    ''' </summary>
    Public Sub ModifyUnits_RetaingWall(ByRef R As RT_Wall, ByVal U As UnitConversion, ByVal DoRound As Boolean)
        Dim i As Integer, j As Integer, st As Integer
        'Geometry
        R.B = R.B * U.L
        R.H = R.H * U.L
        R.Th = R.Th * U.L
        R.Tk = R.Tk * U.L
        R.Ts = R.Ts * U.L
        R.Tt = R.Tt * U.L




        R.Xh = R.Xh * U.L
        R.Xk = R.Xk * U.L
        R.Xs = R.Xs * U.L
        R.Xt = R.Xt * U.L
        R.Yk = R.Yk * U.L

        R.Ys = R.Ys * U.L
        Try
            ' The loop is bounded by R.x alone, so R.y must be at least as long as R.x.
            For i = 0 To R.x.GetUpperBound(0)
                R.x(i) = R.x(i) * U.L
                R.y(i) = R.y(i) * U.L
            Next
        Catch ex As Exception

        End Try

        Try
            ' The shrinkage values come before the REB loop, so they are still converted when
            ' R.REB is not allocated.
            R.REB_Shrink.Ast = R.REB_Shrink.Ast * U.Dx ^ 2
            R.REB_Shrink.D = R.REB_Shrink.D * U.Dx
            R.REB_ShrinkS = R.REB_ShrinkS * U.Dx
            ' REB_Ast, REB_C and REB_S are indexed by the bounds of REB, so they must be at least
            ' as long as REB.
            For i = 0 To R.REB.GetUpperBound(0)
                R.REB(i).Ast = R.REB(i).Ast * U.Dx ^ 2
                R.REB(i).D = R.REB(i).D * U.Dx

                'Estimations REBS
                R.REB_Ast(i) = R.REB_Ast(i) * U.Dx ^ 2
                R.REB_C(i) = R.REB_C(i) * U.Dx
                R.REB_S(i) = R.REB_S(i) * U.Dx
            Next
        Catch ex As Exception

        End Try


        'Force Lines
        Try
            For i = 0 To R.RL.GetUpperBound(0)
                ' The inner bound comes from xp only, so yp must have at least as many points.
                For j = 0 To R.RL(i).xp.GetUpperBound(0)
                    R.RL(i).xp(j) = R.RL(i).xp(j) * U.L
                    R.RL(i).yp(j) = R.RL(i).yp(j) * U.L
                    'IsAtBot This should be boolean with no size
                    'IsKey as well no conversion
                Next
            Next
        Catch ex As Exception

        End Try




        ' Rounding runs after conversion: lengths use U.rL digits, bar areas U.rA and bar sizes
        ' U.rDx. The shrinkage bar values are converted above but not rounded here.
        If DoRound = True Then

            'Geometry
            R.B = Math.Round(R.B, U.rL)
            R.H = Math.Round(R.H, U.rL)
            R.Th = Math.Round(R.Th, U.rL)
            R.Tk = Math.Round(R.Tk, U.rL)
            R.Ts = Math.Round(R.Ts, U.rL)
            R.Tt = Math.Round(R.Tt, U.rL)
            R.Xh = Math.Round(R.Xh, U.rL)
            R.Xk = Math.Round(R.Xk, U.rL)
            R.Xs = Math.Round(R.Xs, U.rL)
            R.Xt = Math.Round(R.Xt, U.rL)
            R.Yk = Math.Round(R.Yk, U.rL)
            R.Ys = Math.Round(R.Ys, U.rL)
            Try
                For i = 0 To R.x.GetUpperBound(0)
                    R.x(i) = Math.Round(R.x(i), U.rL)
                    R.y(i) = Math.Round(R.y(i), U.rL)
                Next
            Catch ex As Exception

            End Try

            Try
                For i = 0 To R.REB.GetUpperBound(0)
                    R.REB(i).Ast = Math.Round(R.REB(i).Ast, U.rA)
                    R.REB(i).D = Math.Round(R.REB(i).D, U.rDx)

                    'Estimations REBS
                    R.REB_Ast(i) = Math.Round(R.REB_Ast(i), U.rA)
                    R.REB_C(i) = Math.Round(R.REB_C(i), U.rDx)
                    R.REB_S(i) = Math.Round(R.REB_S(i), U.rDx)
                Next
            Catch ex As Exception

            End Try

            'Force Lines
            Try
                For i = 0 To R.RL.GetUpperBound(0)
                    For j = 0 To R.RL(i).xp.GetUpperBound(0)
                        R.RL(i).xp(j) = Math.Round(R.RL(i).xp(j), U.rL)
                        R.RL(i).yp(j) = Math.Round(R.RL(i).yp(j), U.rL)
                        'IsAtBot This should be boolean with no size
                        'IsKey as well no conversion
                    Next
                Next
            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' nst is the last stage index, not the stage count. Row 0 holds column names, row 1 holds
    ''' units, and rows 2 to nst+2 hold one stage each. For example, nst = 3 (four stages) gives S
    ''' sized (5, 11), which is six rows by twelve columns, and S_BC sized (5, 8). Column 0 of each
    ''' row is its label.
    ''' </summary>
    Public Sub RT_wall_GenerateResultTable(ByRef S(,) As String, ByRef S_BC(,) As String, ByRef MyI As ProjectInformation, ByRef DS As DesignSection, ByRef nst As Integer, ByRef R As RT_Wall)
        Dim i As Integer, st As Integer
        Dim uF, uM, us As String
        Dim Lst As Integer
        Lst = nst
        ReDim S(Lst + 2, 11)

        ReDim S_BC(Lst + 2, 8)
        S(0, 0) = " "
        S(0, 1) = "Nbase"
        S(0, 2) = "FXres"
        S(0, 3) = "FxDR"
        S(0, 4) = "MresTotal"
        S(0, 5) = "Mdr"
        S(0, 6) = "Mnet"
        S(0, 7) = "qmax"
        S(0, 8) = "FSrot"
        S(0, 9) = "FSpas"
        S(0, 10) = "Qu"
        S(0, 11) = "FSbear"

        S_BC(0, 0) = " "
        S_BC(0, 1) = "Nbase"
        S_BC(0, 2) = "MresTotal"
        S_BC(0, 3) = "Mdr"
        S_BC(0, 4) = "B"
        S_BC(0, 5) = "eXX"
        S_BC(0, 6) = "qMax"
        S_BC(0, 7) = "Qu"
        S_BC(0, 8) = "FSbear"

        i = 1
        ' Forces and moments are given per unit length of wall.
        uF = MyI.UnitF & "/" & MyI.UnitL
        uM = MyI.UnitM & "/" & MyI.UnitL

        S(i, 0) = "Units"
        S(i, 1) = uF
        S(i, 2) = uF
        S(i, 3) = uF
        S(i, 4) = uM
        S(i, 5) = uM
        S(i, 6) = uM
        S(i, 7) = MyI.UnitS
        ' The factor-of-safety columns have no units, so their unit cells hold a blank.
        S(i, 8) = " "
        S(i, 9) = " "
        S(i, 10) = MyI.UnitS
        S(i, 11) = " "

        S_BC(i, 0) = "Units"
        S_BC(i, 1) = uF
        S_BC(i, 2) = uM
        S_BC(i, 3) = uM
        S_BC(i, 4) = MyI.UnitL
        S_BC(i, 5) = MyI.UnitL
        S_BC(i, 6) = MyI.UnitS
        S_BC(i, 7) = MyI.UnitS
        S_BC(i, 8) = " "



        ' The stage index is the row minus 2: row 2 shows stage 0, and row 5 shows stage 3 when
        ' nst = 3.
        For i = 2 To Lst + 2
            st = i - 2
            S(i, 0) = st & ": " & DS.Stages(st).Name
            ' With Option Strict Off, the rounded Double is converted to text implicitly when it
            ' is stored in the String cell.
            S(i, 1) = Math.Round(R.MyResults.Nbase(st), 3)
            S(i, 2) = Math.Round(R.MyResults.FXres(st), 3)
            S(i, 3) = Math.Round(R.MyResults.FxDR(st), 3)
            S(i, 4) = Math.Round(R.MyResults.MresTotal(st), 3)
            S(i, 5) = Math.Round(R.MyResults.Mdr(st), 3)
            S(i, 6) = Math.Round(R.MyResults.Mnet(st), 3)
            S(i, 7) = Math.Round(R.MyResults.qMax(st), 3)
            S(i, 8) = Math.Round(R.MyResults.FSrot(st), 3)
            S(i, 9) = Math.Round(R.MyResults.FSpas(st), 3)
            S(i, 10) = Math.Round(R.MyResults.Qu(st), 3)
            S(i, 11) = Math.Round(R.MyResults.FSbear(st), 3)

            'S_bc
            S_BC(i, 0) = st & ": " & DS.Stages(st).Name
            S_BC(i, 1) = Math.Round(R.MyResults.Nbase_BC(st), 3)
            S_BC(i, 2) = Math.Round(R.MyResults.MresTotal_BC(st), 3)
            S_BC(i, 3) = Math.Round(R.MyResults.Mdr_BC(st), 3)
            S_BC(i, 4) = Math.Round(R.MyResults.B_BC(st), 3)
            S_BC(i, 5) = Math.Round(R.MyResults.eXX_BC(st), 3)
            S_BC(i, 6) = Math.Round(R.MyResults.qMax_BC(st), 3)
            S_BC(i, 7) = Math.Round(R.MyResults.Qu_BC(st), 3)
            S_BC(i, 8) = Math.Round(R.MyResults.FSbear_BC(st), 3)

        Next

    End Sub
    ''' <summary>
    ''' xx first holds the last stage index for table generation and is later reused as a column
    ''' index. If generation throws, S stays Nothing, the next GetUpperBound throws inside the
    ''' following Try, and the grid gets no columns or rows.
    ''' </summary>
    Public Sub Rt_Wall_PassResultsToGrid(ByRef D1 As DataGridView, ByRef D2 As DataGridView, ByRef MyI As ProjectInformation, ByRef DS As DesignSection, ByRef R As RT_Wall)
        Dim S(,) As String = Nothing
        Dim s_BC(,) As String = Nothing
        Dim xx As Integer = DS.Stages.GetUpperBound(0)
        D1.RowHeadersWidth = 220
        D2.RowHeadersWidth = 220

        Try
            RT_wall_GenerateResultTable(S, s_BC, MyI, DS, xx, R)
        Catch ex As Exception

        End Try

        Dim nRow As Integer
        Dim c As Integer
        Try
            nRow = S.GetUpperBound(0)
            c = S.GetUpperBound(1)
            ' Table column j goes to grid column j-1, because table column 0 becomes the row
            ' header instead of a cell.
            For j As Integer = 1 To c
                D1.Columns.Add("COL" & j, S(0, j))
                D1.Columns(j - 1).Width = 50
                D1.Columns(j - 1).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            ' A single buffer of c cells is refilled for each table row before the row is added.
            Dim x(c - 1) As String
            For i As Integer = 1 To nRow
                For j As Integer = 1 To c
                    xx = j - 1
                    x(xx) = S(i, j)
                Next
                D1.Rows.Add(x)
                ' Table row i becomes grid row i-1, so the units row is the first grid row and
                ' stages follow in order.
                D1.Rows(i - 1).HeaderCell.Value = S(i, 0)
            Next
        Catch ex As Exception

        End Try

        D1.RowHeadersWidth = 80
        D1.AllowUserToAddRows = False
        D1.AllowUserToDeleteRows = False
        D1.AllowUserToOrderColumns = False 'because it would lose order when passing to the chart

        'BC and eccentricity
        Try
            ' This mirrors the D1 fill for the bearing and eccentricity table. The columns are
            ' sized from s_BC, which has fewer columns than S.
            nRow = s_BC.GetUpperBound(0)
            c = s_BC.GetUpperBound(1)
            For j As Integer = 1 To c
                D2.Columns.Add("COL" & j, s_BC(0, j))
                D2.Columns(j - 1).Width = 50
                D2.Columns(j - 1).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            Dim x(c - 1) As String
            For i As Integer = 1 To nRow
                For j As Integer = 1 To c
                    xx = j - 1
                    x(xx) = s_BC(i, j)
                Next
                D2.Rows.Add(x)
                D2.Rows(i - 1).HeaderCell.Value = s_BC(i, 0)
            Next
        Catch ex As Exception

        End Try


        D2.RowHeadersWidth = 80
        D2.AllowUserToAddRows = False
        D2.AllowUserToDeleteRows = False
        D2.AllowUserToOrderColumns = False

    End Sub

    ''' <summary>
    ''' The left part of the page, 45% of Pwidth wide, holds the wall drawing. The table and the
    ''' shrinkage text start at xo, just right of that area.
    ''' </summary>
    Public Sub DrawRTwallData(ByRef g As System.Drawing.Graphics, ByRef Rtemp As RT_Wall, MyXo As Integer, MyYo As Integer, Pwidth As Double, ByRef Pheight As Double, MyFontTitle As Font, MyFontCells As Font)
        Dim i As Integer
        Dim InitialX As Double
        Dim InitialY As Double
        Dim ni As Integer
        Dim Ratio As Double, ScaleF As Double
        Dim NewHeigh As Integer, NewWidth As Integer
        Dim defunits As String
        Dim defunits2 As String
        Dim xo As Integer
        InitialX = MyXo + 60
        InitialY = MyYo + 20
        ' Default area label, used unless the unit system code is 2 or higher.
        defunits = "in2"
        defunits2 = "(ft)"


        NewHeigh = Pheight + MyYo
        NewWidth = Pwidth * 0.45
        xo = MyXo + (Pwidth * 0.45)

        Dim col_REB As String

        Dim GSW As MODgraphs.GraphSetting
        SetDefaultGlobal(GSW, GeneralInfo)

        Try
            'Find min and max of ZU
            ni = Rtemp.x.GetUpperBound(0)
            ' Needs at least one point in Rtemp.x and Rtemp.y; otherwise index 0 throws and the
            ' drawing is skipped by the Catch.
            GSW.Xmin = Rtemp.x(0)
            GSW.Xmax = Rtemp.x(0)
            GSW.Ymin = Rtemp.y(0)
            GSW.Ymax = Rtemp.y(0)
            'wals x ymin

            For i = 1 To ni
                GSW.Xmin = Math.Min(Rtemp.x(i), GSW.Xmin)
                GSW.Xmax = Math.Max(Rtemp.x(i), GSW.Xmax)
                GSW.Ymin = Math.Min(Rtemp.y(i), GSW.Ymin)
                GSW.Ymax = Math.Max(Rtemp.y(i), GSW.Ymax)
            Next
            ' Only the x range is widened, by one length unit on each side, giving the drawing a
            ' horizontal margin.
            GSW.Xmin = GSW.Xmin - 1
            GSW.Xmax = GSW.Xmax + 1

            SetDrawingScales(GSW, NewWidth, NewHeigh, InitialX, InitialY)
            ' One common scale, the smaller of the two, keeps the wall's proportions, so the wall
            ' fits the tighter direction.
            ScaleF = Math.Min(GSW.ScaleX, GSW.ScaleY)
            GSW.ScaleX = ScaleF
            GSW.ScaleY = ScaleF

            Draw_RetainingWall(g, GSW, InitialX, InitialY, Rtemp, Show_Reinforcement, GeneralInfo.UnitSystem, GeneralInfo, True, True)
            Draw_RT_WallPoints(g, Rtemp, GSW, InitialX, InitialY, 2)

        Catch ex As Exception


        End Try

        Try
        Catch ex As Exception

        End Try

        Dim S(,) As String
        Dim xdata As Integer
        Dim ydata As Integer
        Dim row As Integer
        Dim xro As Font
        Dim bsh As SolidBrush
        Dim Scp As SolidBrush
        Dim MyStr As String

        Dim tempwidth As Integer
        'Column 1
        'Nx, lx,Ly,Reb.Des, Reb.No., Reb.S, Reb.C, Reb.Ast

        xdata = 0
        ' S is indexed (column, row). ydata is the upper bound minus 1, so the last point gets no
        ' row. For example, nine points (0..8) give ydata = 7, rows A to H, and S sized (7, 9).
        ydata = Rtemp.x.GetUpperBound(0) - 1
        ReDim S(7, ydata + 2)

        S(0, 0) = "Pt."
        S(1, 0) = "x"
        S(2, 0) = "y"
        S(3, 0) = "Reb."
        S(4, 0) = "Reb."
        S(5, 0) = "Reb."
        S(6, 0) = "Reb."
        S(7, 0) = "Ast."

        S(0, 1) = "#"
        S(1, 1) = GeneralInfo.UnitL
        S(2, 1) = GeneralInfo.UnitL
        S(3, 1) = "Des."
        S(4, 1) = "No."
        S(5, 1) = "S(" & GeneralInfo.UnitD & ")"
        S(6, 1) = "C(" & GeneralInfo.UnitD & ")"

        col_REB = defunits
        If GeneralInfo.UnitSystem >= 2 Then
            col_REB = GeneralInfo.UnitA
        End If
        S(7, 1) = col_REB


        For i = 0 To ydata
            row = i + 2
            ' Points are labelled by letter from their index: 0 is A, 1 is B, and so on.
            S(0, row) = Chr(65 + i)
            S(1, row) = Math.Round(Rtemp.x(i), 3)
            S(2, row) = Math.Round(Rtemp.y(i), 3)

            S(3, row) = "N/A"
            S(4, row) = "N/A"
            S(5, row) = "N/A"
            S(6, row) = "N/A"
            S(7, row) = "N/A"

            ' Reinforcement is shown only for a point whose index is within REB and whose REB_Use
            ' flag is set; other points keep N/A.
            If i <= Rtemp.REB.GetUpperBound(0) Then
                If Rtemp.REB_Use(i) = True Then
                    S(3, row) = Rtemp.REB(i).Name
                    S(4, row) = Rtemp.REB_N(i)
                    S(5, row) = Math.Round(Rtemp.REB_S(i), 3)
                    S(6, row) = Math.Round(Rtemp.REB_C(i), 3)
                    S(7, row) = Math.Round(Rtemp.REB_Ast(i), 3)
                End If
            End If
        Next i


        DrawTableGR(g, True, 0, ydata, 1, xo, MyYo, S, True, "Retaining Wall Coordinates & Reinforcement", 10, Pwidth, MyFontTitle, MyFontCells, False)


        xro = New System.Drawing.Font("Arial", 8, System.Drawing.FontStyle.Regular)
        bsh = New System.Drawing.SolidBrush(Color.Black)

        MyStr = "Shrinkage Reinf: " & Rtemp.REB_Shrink.Name & ", D=" & Math.Round(Rtemp.REB_Shrink.D, 3) & " " & GeneralInfo.UnitD & " "
        MyStr = MyStr & ", Abar= " & Math.Round(Rtemp.REB_Shrink.Ast, 2) & " " & col_REB & " at space:" & Math.Round(Rtemp.REB_ShrinkS, 3) & " " & GeneralInfo.UnitD & ",  "
        MyStr = MyStr & "Est. Number of bars: " & Rtemp.nRshrink & ControlChars.CrLf
        MyStr = MyStr & " Provided Shrinkage Steel= " & Math.Round(Rtemp.REB_ShrinkAS, 3) & " " & col_REB & ", Min. Required AsMin= " & Math.Round(Rtemp.AsShrinkageMin, 2) & " " & col_REB
        ' The text sits below the table, offset by 25 for each of the ydata+1 point rows plus the
        ' two header rows.
        g.DrawString(MyStr, xro, bsh, xo, MyYo + 0 + (ydata + 3) * 25)
        ' The font and brush are created in this method, so it disposes them here.
        xro.Dispose()
        bsh.Dispose()
    End Sub

    
    ''' <summary>
    ''' Each stage's factor of safety defaults to 1. The stage's own wall factor replaces it when
    ''' UseWallFS is set, and the user soil code's factor replaces that when its flag is set. For
    ''' example, with M = 50 and FS = 1.5, 75 is sent to the analysis; a returned capacity of 120 is
    ''' stored as 80.
    ''' </summary>
    Public Sub RTwall_MomentCapacitiesAllStages(ByRef R As RT_Wall, ByRef DS As DesignSection, ByRef DSindex As Integer, ByRef Windex As Integer, ByRef MyC As ConcreteCode, ByRef MC() As StructuralMaterial, ByRef MREB() As StructuralMaterial)
        Dim nst As Integer = DS.Stages.GetUpperBound(0)
        Dim xih As Integer
        Dim MyLoad(nst) As BeamLoad
        Dim MyConcSteps(nst) As Concrete_Check
        Dim nameMyC As Concrete_Check

        Dim generateXDRFile As Boolean = False
        Dim DeleteCAVERfiles As Boolean = False

        Dim conuni As Integer = DS.ProjectInfo.UnitSystem
        Dim temppath As String
        MyLoad(0).Mx = 1 'Start loop from here
        nameMyC.Lx = 1
        nameMyC.Ly = 1
        MyConcSteps(0).Lx = 1 'Reb info from here

        Dim acr_long As Double = DS.Crack_AllowWidth_LongTerm
        Dim acr_short As Double = DS.Crack_AllowWidth_ShortTerm

        temppath = ParentDirectory
        temppath = temppath & "cavr\tempfiles\"
        If WriteTemporaryFilesInMyDocuments = True Then

            temppath = CaverTempFilesDirectory

        End If
        Dim mcav As New CaverConcrete
        ' The temporary file name joins the section and wall indices; DSindex 2 and Windex 1 give
        ' "2GW1".
        Dim fn As String = CStr(DSindex) & "GW" & CStr(Windex)


        'FS
        Dim FSs(nst) As Double
        Dim ucs_temp As General_SoilCode
        Reset_SoilCode(ucs_temp)
        Dim usc As Integer = Return_CurrentUserSoilCode(DS)
        Dim tempC As Integer

        Dim j As Integer
        Dim tempSlab As Slab
        SlabResetReinforcementLayers(tempSlab, 0, 0)
        For iSX = 0 To nst
            FSs(iSX) = 1
            If DS.Stages(iSX).UseWallFS = True Then FSs(iSX) = DS.Stages(iSX).FS_STR_Wall

            'Temp User Code
            Return_TempUserCode(j, DS, usc, ucs_temp)
            ' This check runs after the stage's own factor, so the user code's factor wins when
            ' both are set. Only element S(0) of the returned code is read.
            If ucs_temp.S(0).UseWallFS = True Then FSs(iSX) = ucs_temp.S(0).F_Wall
        Next

        ' Each elevation in the wall's EL list gets one section and one capacity run covering all
        ' stages.
        For xih = 0 To DS.MyWall(Windex).EL.GetUpperBound(0)
            'Get slab properties for analysis

            RT_Wall_GetSlabAtZ(R, DS.MyWall(Windex).EL(xih), tempSlab, DS.ProjectInfo.UnitSystem, DS.MyWall(Windex).Fc, DS.MyWall(Windex).FyRebar, DS.MyWall(Windex).Econc, DS.MyWall(Windex).Esteel)


            For tempC = 0 To nst


                ' Moment and shear are multiplied by the stage factor, but the axial load P is
                ' passed unfactored.
                MyLoad(tempC).Mx = DS.MyWall(Windex).M(xih, tempC) * FSs(tempC)
                MyLoad(tempC).Vx = DS.MyWall(Windex).VI(xih, tempC) * FSs(tempC)
                ' Of the two end shears, the one with the smaller magnitude is used. For example,
                ' VI = -12 and VJ = 8 give 8 * FS.
                If Math.Abs(DS.MyWall(Windex).VI(xih, tempC)) > Math.Abs(DS.MyWall(Windex).VJ(xih, tempC)) Then
                    MyLoad(tempC).Vx = DS.MyWall(Windex).VJ(xih, tempC) * FSs(tempC)

                End If
                MyLoad(tempC).P = DS.MyWall(Windex).P(xih, tempC)
            Next
            ' One call analyses all stages of this section and writes each stage's results into
            ' MyConcSteps at the same stage index.
            mcav.GenerateFiles_OneSlabGeneral(tempSlab, False, False, MyLoad, nameMyC, MyConcSteps, generateXDRFile, DeleteCAVERfiles, 1, acr_long, acr_short, MC, MREB, MyC, _
                                          DS.ProjectInfo, temppath, fn)
            For tempC = 0 To nst
                ' Dividing by the same stage factor puts the capacities back on the unfactored
                ' scale of the loads. The top moment capacity becomes the left value and the
                ' bottom becomes the right.
                DS.MyWall(Windex).MultL(xih, tempC) = MyConcSteps(tempC).McapXtop / FSs(tempC)
                DS.MyWall(Windex).MultR(xih, tempC) = MyConcSteps(tempC).McapXbot / FSs(tempC)
                DS.MyWall(Windex).VultL(xih, tempC) = MyConcSteps(tempC).VcapX / FSs(tempC)
                ' Both sides receive the same shear capacity VcapX.
                DS.MyWall(Windex).VultR(xih, tempC) = MyConcSteps(tempC).VcapX / FSs(tempC)


                ' The stress check result is copied as returned, without scaling by the factor.
                DS.MyWall(Windex).StressCheck(xih, tempC) = MyConcSteps(tempC).StressCheck
            Next


        Next


    End Sub
End Module
