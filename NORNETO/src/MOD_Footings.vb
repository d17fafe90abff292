' Holds the per-stage footing record and the work done with it: default creation, section, plan
' and print drawing, the lateral and vertical soil stresses a footing load induces,
' bearing-capacity factors, slice loads and moments for slope analysis, text save and load, unit
' conversion and stage bookkeeping. Every per-stage array in a Footing is indexed by stage number
' and must share one upper bound, which Default_Footing, Footing_RedimStages, the stage
' add/insert/erase routines and Footings_RecheckStages keep in step. Wall pressure flows from
' Calculate_FootingStressesOnWall through a load factor into Calculate_Footing_Sx_Wall, which
' samples Footing_Sx at wall nodes; Footing_Sx picks a point-load routine, the cell grid of
' IntegrateFootingLoad or the closed-form rectangle of qX_Footing_Rect_AtXYZ, and results are
' added into the wall's QpresI and QpresJ. Vertical stress follows the parallel path
' Calculate_SZ_Footings_AtPoint, Footing_Sz, IntegrateFootingLoad_SZ.
Imports System.Math
Imports System.Drawing.Drawing2D

Module MOD_Footings
    ''' <summary>
    ''' Scalar fields (position, sizes, mesh settings, shape flags, rotation) apply to all stages,
    ''' while z, IsActive, TreatAsPointLoad, AverageLoad and the five load arrays are indexed by
    ''' stage number and must all have the same upper bound, because every stage routine below
    ''' resizes and copies them together.
    ''' </summary>
    Public Structure Footing
        'Blocks definition
        Dim Name As String
        Dim x As Double 'location of center
        ''' <summary>
        ''' Per-stage elevation of the footing base; the section drawings place the slab between z
        ''' and z + T and the column from z + T up to z + T + L, and every stress routine treats
        ''' points above z as unloaded.
        ''' </summary>
        Dim z() As Double
        Dim y As Double
        ''' <summary>
        ''' T is added to z for the slab top and also multiplies the plan area in
        ''' CALC_FootingWeight; L is the column height added above the slab in the drawings.
        ''' </summary>
        Dim T As Double 'thickness dimensions, colum length
        ''' <summary>
        ''' The plan outline is a Bx by By rectangle centred on (x, y); plan drawings, the
        ''' vertical-stress inside test and the cell grid rotate it by THETA, while the overlap-area
        ''' and closed-form routines use it unrotated.
        ''' </summary>
        Dim L As Double, Bx As Double, By As Double
        'Discretization parameters
        Dim Dx As Double, Dy As Double, nMin As Double, Dyw As Double
        'shape of the footing
        Dim IsRectangular As Boolean
        Dim IsCircular As Boolean
        'flags
        Dim IsActive() As Boolean
        ''' <summary>
        ''' When True, AdjustFootingLevel and CopyStageForFooting pin z to the ground elevation at
        ''' x, and the stress routines skip the above-ground and below-ground comparisons.
        ''' </summary>
        Dim IsSurface As Boolean
        ''' <summary>
        ''' Per stage: when True the whole load P acts at the single point (x, y, z) instead of
        ''' being spread over the plan area.
        ''' </summary>
        Dim TreatAsPointLoad() As Boolean
        ''' <summary>
        ''' Per stage: when True, Calculate_Footing_Sx_Wall averages the wall pressure over a band
        ''' of sample points along the wall instead of evaluating it at the wall's own Y.
        ''' </summary>
        Dim AverageLoad() As Boolean
        'Loads
        Dim P() As Double, Vx() As Double, Vy() As Double, Mx() As Double, My() As Double

        ''' <summary>
        ''' Plan rotation in degrees; every user converts it with PI / 180 before calling the
        ''' rotation helpers or the trigonometric functions.
        ''' </summary>
        Dim THETA As Double
        ''' <summary>
        ''' Within this module WallIndex is only written and read by the text serialization, and
        ''' only for format version 6.01 or later.
        ''' </summary>
        Dim WallIndex As Integer
        'temporary variables
        Dim DetectPath As MOD_NewDrawingFunctions.DetectionPath
    End Structure
    ''' <summary>
    ''' Creates a new footing at X: the stage arrays are sized to the larger of the stage count and
    ''' nST_MAX, loads are zeroed, z follows the ground surface, the footing is active from stage n1
    ''' on, and dimensions are set for the unit system nU. For nU below 1 the dimensions and mesh
    ''' settings stay zero.
    ''' </summary>
    Public Sub Default_Footing(ByVal X As Double, ByVal Z As Double, ByRef F As Footing, ByRef nF As Integer, ByVal n1 As Integer, ByRef ST() As stage, ByVal nU As Integer, ByRef MyW As Wall, ByVal nST_MAX As Integer)
        Dim i As Integer, n As Integer, J As Integer
        n = ST.GetUpperBound(0)
        ' Arrays reach J so that stages beyond the current stage list already exist; for example
        ' with stages 0..3 and nST_MAX = 5 the arrays run 0..5.
        J = Math.Max(n, nST_MAX)
        ReDim F.IsActive(J)
        ReDim F.z(J)
        ReDim F.Mx(J)
        ReDim F.My(J)
        ReDim F.P(J)
        ReDim F.Vx(J)
        ReDim F.Vy(J)
        ReDim F.TreatAsPointLoad(J)
        ReDim F.AverageLoad(J)

        F.Name = "New Footing " & nF
        F.x = X

        ' Only stages that have a stage record get a computed surface elevation; ST(i) must exist
        ' for each i up to n.
        For i = 0 To n
            F.Mx(i) = 0
            F.My(i) = 0
            F.P(i) = 0
            F.Vx(i) = 0
            F.Vy(i) = 0
            F.IsActive(i) = False
            F.TreatAsPointLoad(i) = False
            F.AverageLoad(i) = False
            F.z(i) = Y_Surface(i, F.x, ST(i), MyW)
        Next i
        ' Extra stages past the last real one inherit its elevation, so in the 0..3 / 0..5 example
        ' z(4) and z(5) equal z(3).
        If J > n Then
            For i = n To J
                F.z(i) = F.z(n)
            Next i
        End If
        ' Stages before n1 stay inactive; if n1 exceeds J no stage is activated.
        For i = n1 To J
            F.IsActive(i) = True
        Next i
        If nU = 1 Then 'english units
            F.T = 2
            F.L = 10
            F.Bx = 5
            F.By = 5
            F.Dx = 1
            F.Dy = 1
            F.Dyw = 2
            F.nMin = 5
        ElseIf nU >= 2 Then
            ' Metric defaults, matching the second unit system whose labels elsewhere in the
            ' module are m and kN.
            F.T = 0.5
            F.L = 3
            F.Bx = 2
            F.By = 2
            F.Dx = 0.25
            F.Dy = 0.25
            F.Dyw = 0.5
            F.nMin = 5
        End If
    End Sub
    ''' <summary>
    ''' Draws every footing in a section view, but an active footing is skipped when its plan extent
    ''' across the section, enlarged by 1.5, lies entirely on one side of the first wall's Y;
    ''' inactive footings bypass the test and are always drawn, as dashed outlines.
    ''' </summary>
    Public Sub Draw_Footings(ByRef g As Graphics, ByRef FF() As Footing, ByRef MyN As Integer, ByRef MyG As GraphSetting, ByVal Xo As Double, ByVal Yo As Double, ByRef MyI As ProjectInformation, ByRef DS As DesignSection)
        'Do some checking
        Dim i As Integer
        For i = 0 To FF.GetUpperBound(0)
            If FF(i).IsActive(MyN) Then
                Dim Y1 As Double, Y2 As Double
                ' Half the plan extent of the rotated outline along y is By/2·cos(b) +
                ' Bx/2·sin(b); for THETA = 0, By = 2 and y = 5 this gives Y1 = 3.5 and Y2 = 6.5.
                Dim b As Double = FF(i).THETA * PI / 180.0
                Y1 = FF(i).y - 1.5 * (FF(i).By * 0.5 * Cos(b) + FF(i).Bx * 0.5 * Sin(b))
                Y2 = FF(i).y + 1.5 * (FF(i).By * 0.5 * Cos(b) + FF(i).Bx * 0.5 * Sin(b))

                ' With those numbers and the wall at Y = 0 both ends lie above the wall line, so
                ' the footing is not drawn; only a footing whose enlarged extent straddles the
                ' wall Y reaches Draw_Footing.
                If Y1 < DS.MyWall(0).Y And Y2 < DS.MyWall(0).Y Then
                    Continue For
                ElseIf Y1 > DS.MyWall(0).Y And Y2 > DS.MyWall(0).Y Then
                    Continue For
                End If
            End If

            Call Draw_Footing(g, FF(i), MyG, MyN, Xo, Yo, MyI)
        Next i
    End Sub
    ''' <summary>
    ''' Renders one footing in section, and only when MyG.ReverseY is set; otherwise nothing is
    ''' drawn and only the pens and brushes are disposed. Active footings get a light-gray fill,
    ''' solid black outline and red labels; inactive ones a dashed gray outline with light-gray
    ''' text.
    ''' </summary>
    Public Sub Draw_Footing(ByRef g As Graphics, ByRef F As Footing, ByRef MyG As GraphSetting, ByVal MyN As Integer, ByVal Xo As Double, ByVal Yo As Double, ByRef MyI As ProjectInformation)
        'Pens and font
        Dim MyPen As New Pen(Color.Black)
        MyPen.Width = 1.0#

        Dim d As Integer, Y1 As Integer, X1 As Integer, Y2 As Integer, X2 As Integer, XL As Integer, Y3 As Integer
        Dim SL As Integer 'side length
        Dim MyFont As New Font("Arial", 8, FontStyle.Regular)
        Dim MyBrush As New Drawing.SolidBrush(Color.Black)
        Dim MyBrush2 As New Drawing.SolidBrush(Color.Black)
        Dim i As Integer
        Dim RX1 As Integer, RY1 As Integer, RX2 As Integer, RY2 As Integer 'used for regioning
        Dim SCL_X As Double, SCL_Y As Double
        'First Asign Scale

        SCL_X = MyG.ScaleX
        SCL_Y = MyG.ScaleY

        If MyG.ReverseY Then
            ' Screen y is Yo + (Ymax − elevation)·scale, so higher elevations appear nearer the
            ' top; with Ymax = 20, z = 10, T = 1 and scale 10, Y2 = Yo + 90 for the slab top and
            ' Y1 = Yo + 100 for its base.
            Y2 = CInt(Yo + (MyG.Ymax - (F.z(MyN) + F.T)) * SCL_Y)
            X1 = CInt(Xo + (F.x - F.Bx / 2.0# - MyG.Xmin) * SCL_X)
            Y1 = CInt(Yo + (MyG.Ymax - F.z(MyN)) * SCL_Y)
            X2 = CInt(Xo + (F.x + F.Bx / 2.0# - MyG.Xmin) * SCL_X)
            Dim d1 As Integer = CInt(F.Bx * SCL_X)

            d1 = Max(d1, 5)
            d = Max(d, 5)
            Dim pColumn As Integer
            Dim lColumn As String 'load string
            ' SFF is the outline's projected width along x for the rotation THETA; the column is
            ' drawn at least 4 px wide or 20 % of that width in pixels, e.g. Bx = 2, THETA = 0 and
            ' scale 50 give 20 px.
            Dim SFF As Double = Abs(F.Bx * Cos(F.THETA * PI / 180.0) + F.By * Sin(F.THETA * PI / 180.0))
            pColumn = 4
            pColumn = CInt(Max(pColumn, 0.2 * SFF * SCL_X))
            Y3 = CInt(Yo + (MyG.Ymax - (F.z(MyN) + F.T + F.L)) * SCL_Y)
            ' XL is shifted by half the column width so the column is centred on the footing's x.
            XL = CInt(Xo + (F.x - MyG.Xmin) * SCL_X - pColumn / 2.0#)
            Dim YL As Integer = CInt(F.L * SCL_Y)

            MyBrush.Color = Color.LightGray
            MyPen.DashStyle = DashStyle.Dash
            MyPen.Color = Color.Gray
            MyBrush2.Color = Color.LightGray


            ' Three edges plus CloseFigure form the slab rectangle between X1..X2 and Y2..Y1.
            Dim NewPath As New Drawing2D.GraphicsPath
            NewPath.AddLine(X1, Y2, X2, Y2)
            NewPath.AddLine(X2, Y2, X2, Y1)
            NewPath.AddLine(X2, Y1, X1, Y1)
            NewPath.CloseFigure()

            ' Colour choice happens after the path is built so the same outline serves both the
            ' filled active case and the dashed inactive case.
            If F.IsActive(MyN) Then
                g.FillPath(MyBrush, NewPath)
                g.FillRectangle(MyBrush, XL, Y3, pColumn, YL)
                MyPen.DashStyle = DashStyle.Solid
                MyPen.Color = Color.Black
                MyBrush2.Color = Color.Red
            End If
            g.DrawPath(MyPen, NewPath)
            g.DrawRectangle(MyPen, XL, Y3, pColumn, YL)

            ' XL is reset to the unshifted column centre so the labels below can be centred on it
            ' using the measured text width.
            XL = CType(Xo + (F.x - MyG.Xmin) * SCL_X, Integer)
            Dim s As String
            Dim S1 As SizeF
            ' The name is drawn 22 px above the column top; any drawing error is swallowed so one
            ' label failure does not stop the rest of the drawing.
            Try
                s = F.Name & " (3D)"
                S1 = g.MeasureString(s, MyFont)
                g.DrawString(s, MyFont, MyBrush2, CType(XL - 0.5 * S1.Width, Single), CType(Y3 - 22, Single))
            Catch ex As Exception

            End Try

            Try
                ' The stage load is converted to text implicitly and suffixed with
                ' GeneralInfo.UnitF, then drawn 12 px above the column top, just below the name.
                s = F.P(MyN)
                s &= GeneralInfo.UnitF
                S1 = g.MeasureString(s, MyFont)
                g.DrawString(s, MyFont, MyBrush2, CType(XL - 0.5 * S1.Width, Single), CType(Y3 - 12, Single))
            Catch ex As Exception

            End Try


            NewPath.Dispose()
        End If
        ' The pen, font and brushes are created on every call, so they are disposed on every path,
        ' including the one where ReverseY is off.
        MyPen.Dispose()
        MyFont.Dispose()
        MyBrush.Dispose()
        MyBrush2.Dispose()
    End Sub
    ''' <summary>
    ''' Same section rendering as Draw_Footing, but the caller supplies the scales, the column is
    ''' always 4 px wide, and the name and load labels are each drawn only when their flag is set.
    ''' </summary>
    Public Sub Draw_FootingGR(ByRef g As Graphics, ByRef SCLx As Double, ByRef SCLy As Double, ByRef F As Footing, ByRef MyG As GraphSetting, ByVal MyN As Integer, ByVal Xo As Double, ByVal Yo As Double, ByRef MyI As ProjectInformation, ByRef DRAW_NAME As Boolean, ByRef DRAW_LOAD As Boolean)
        'Pens and font
        Dim MyPen As New Pen(Color.Black)
        MyPen.Width = 1.0#

        Dim d As Integer, Y1 As Integer, X1 As Integer, Y2 As Integer, X2 As Integer, XL As Integer, Y3 As Integer
        Dim SL As Integer 'side length
        Dim MyFont As New Font("Arial", 8, FontStyle.Regular)
        Dim MyBrush As New Drawing.SolidBrush(Color.Black)
        Dim MyBrush2 As New Drawing.SolidBrush(Color.Black)
        Dim i As Integer
        Dim RX1 As Integer, RY1 As Integer, RX2 As Integer, RY2 As Integer 'used for regioning

        If MyG.ReverseY Then
            Y2 = CInt(Yo + (MyG.Ymax - (F.z(MyN) + F.T)) * SCLy)
            X1 = CInt(Xo + (F.x - F.Bx / 2.0# - MyG.Xmin) * SCLx)
            Y1 = CInt(Yo + (MyG.Ymax - F.z(MyN)) * SCLy)
            X2 = CInt(Xo + (F.x + F.Bx / 2.0# - MyG.Xmin) * SCLx)
            Dim d1 As Integer = CInt(F.Bx * SCLx)

            d1 = Max(d1, 5)
            d = Max(d, 5)
            Dim pColumn As Integer = 4
            Y3 = CInt(Yo + (MyG.Ymax - (F.z(MyN) + F.T + F.L)) * SCLy)
            XL = CInt(Xo + (F.x - MyG.Xmin) * SCLx - pColumn / 2.0#)
            Dim YL As Integer = CInt(F.L * SCLy)

            MyBrush.Color = Color.LightGray
            MyPen.DashStyle = DashStyle.Dash
            MyPen.Color = Color.Gray
            MyBrush2.Color = Color.LightGray


            Dim NewPath As New Drawing2D.GraphicsPath
            NewPath.AddLine(X1, Y2, X2, Y2)
            NewPath.AddLine(X2, Y2, X2, Y1)
            NewPath.AddLine(X2, Y1, X1, Y1)
            NewPath.CloseFigure()

            If F.IsActive(MyN) Then
                g.FillPath(MyBrush, NewPath)
                g.FillRectangle(MyBrush, XL, Y3, pColumn, YL)
                MyPen.DashStyle = DashStyle.Solid
                MyPen.Color = Color.Black
                MyBrush2.Color = Color.Red
            End If
            g.DrawPath(MyPen, NewPath)
            g.DrawRectangle(MyPen, XL, Y3, pColumn, YL)

            If DRAW_NAME Then


                Try
                    Dim s As String = F.Name & " (3D)"
                    ' Centring is approximated at 2 px per character instead of measuring, so a
                    ' 10-character label starts 20 px left of the column.
                    g.DrawString(s, MyFont, MyBrush2, CType(XL - s.Length * 2, Single), CType(Y3 - 22, Single))
                Catch ex As Exception

                End Try

            End If

            If DRAW_LOAD Then
                Try
                    ' The load is rounded to two decimals and suffixed " k" for unit system 1 or "
                    ' kN" for 2; any other unit system leaves the number bare.
                    Dim s As String = Math.Round(F.P(MyN), 2)
                    If MyI.UnitSystem = 1 Then
                        s &= " k"
                    ElseIf MyI.UnitSystem = 2 Then
                        s &= " kN"
                    End If
                    g.DrawString(s, MyFont, MyBrush2, CType(XL - s.Length * 2, Single), CType(Y3 - 12, Single))
                Catch ex As Exception

                End Try
            End If

            NewPath.Dispose()
        End If
        MyPen.Dispose()
        MyFont.Dispose()
        MyBrush.Dispose()
        MyBrush2.Dispose()
    End Sub
    ''' <summary>
    ''' For one stage, applies every active footing's lateral pressure to the wall MyW: each footing
    ''' gets a load factor from LoadFactor_Footing, which also fills EchoString, both are logged,
    ''' and the factored pressure is added into the wall by Calculate_Footing_Sx_Wall with
    ''' IgnoreSigns False. Nothing is added when MyW.WallType is 7.
    ''' </summary>
    Public Sub Calculate_FootingStressesOnWall(ByRef FT() As MOD_Footings.Footing, ByRef MyW As ModMain.Wall, ByRef ST As ModMain.stage, ByRef MyN As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef SoilCase1 As Integer, ByRef EchoString As String, ByRef DR_Side As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double)
        Dim i As Integer, J As Integer
        Dim Tolerance As Double = 0.25
        J = FT.GetUpperBound(0)
        If MyW.WallType = 7 Then Exit Sub

        Dim LF As Double
        For i = 0 To J
            If FT(i).IsActive(MyN) = False Then Continue For
            LF = 1.0
            ' EchoString is passed by reference and written to the log right after, so the message
            ' shown is whatever LoadFactor_Footing left in it for this footing.
            LF = MOD_LoadCombinations.LoadFactor_Footing(MyN, FT(i), i, DS, ST, tempUserCode, SoilCase1, EchoString, DR_Side, UseStandardFactorB, StandardFactor)
            MyScratch.WriteMSG("            " & EchoString)
            MyScratch.WriteMSG("            Load Factor: LF= " & LF)
            ' Because Calculate_Footing_Sx_Wall adds into QpresI and QpresJ, the pressures of all
            ' footings accumulate; the caller must clear those arrays beforehand if a fresh total
            ' is wanted.
            Calculate_Footing_Sx_Wall(FT(i), MyN, ST, MyW, False, DS, LF)
        Next
    End Sub
    Public Sub Calculate_Footing_Sx_Wall(ByRef F As Footing, ByVal MyN As Integer, ByRef ST As stage, ByRef MyW As Wall, ByRef IgnoreSigns As Boolean, ByRef DS As DesignSection, ByVal MyLF As Double)
        Dim qx1(MyW.Nd) As Double, qx2(MyW.Nd) As Double, S_Sign As Double
        Dim i As Integer, J As Integer, N As Integer, Tolerance As Double = 0.25
        Dim qx As Double, qj As Double
        Dim xx() As Double, yy() As Double, QQ() As Double, n1 As Integer, MySX As Double
        Dim Q1 As Double, Q2 As Double
        Dim ddX As Double, ddY As Double, THETArad As Double
        Dim temp As String
        'get wall angle
        THETArad = DS.AngleFromY * PI / 180.0#

        Dim WarningMindlin As Boolean
        ' Point mode: each node is evaluated once at the wall's own (X, Y) at elevation EL(i).
        If Not F.AverageLoad(MyN) Then
            If F.x <= MyW.X Then
                S_Sign = 1.0
            Else
                S_Sign = -1.0
            End If
            For i = 0 To MyW.Nd
                qx = 0.0#
                If F.z(MyN) > MyW.EL(i) Then
                    i = i
                End If
                ' Any exception from the stress chain counts as zero pressure at that node rather
                ' than aborting the whole wall.
                Try
                    Footing_Sx(F, MyN, ST, MyW.X, MyW.Y, MyW.EL(i), qx, S_Sign, MyW, MyW.nPoissonI(i), THETArad, MyLF, WarningMindlin)
                Catch ex As Exception
                    qx = 0.0#
                End Try

                ' Unless signs are ignored, only the component in the S_Sign direction is kept:
                ' with S_Sign = −1 a value of +3 becomes 0 and −2 stays −2.
                If Not IgnoreSigns Then
                    If S_Sign = 1 Then qx = Math.Max(qx, 0.0#)
                    If S_Sign = -1 Then qx = Math.Min(qx, 0.0#)
                End If
                ' An uplift load (negative P) is never allowed to push positively on the wall.
                If F.P(MyN) < 0 And qx > 0 Then qx = 0
                If Not MyW.nPoissonI(i) = MyW.nPoissonJ(i) Then
                    qj = 0.0#
                    Try
                        Footing_Sx(F, MyN, ST, MyW.X, MyW.Y, MyW.EL(i), qj, S_Sign, MyW, MyW.nPoissonJ(i), THETArad, MyLF, WarningMindlin)
                    Catch ex As Exception
                        qj = 0.0#
                    End Try

                    If Not IgnoreSigns Then
                        If S_Sign = 1 Then qj = Math.Max(qj, 0.0#)
                        If S_Sign = -1 Then qj = Math.Min(qj, 0.0#)
                    End If
                    If F.P(MyN) < 0 And qj > 0 Then qj = 0
                Else
                    qj = qx
                End If
                qx1(i) = qx
                qx2(i) = qj
            Next i
            qx1(0) = 0.0#
            qx2(MyW.Nd) = 0.0#
        End If

        ' Average mode: the band width is the largest spacing among MyW.S and the S of supports
        ' active in this stage, and the pressure is the mean of samples spread across it.
        If F.AverageLoad(MyN) Then
            If F.x <= MyW.X Then
                S_Sign = 1.0
            Else
                S_Sign = -1.0
            End If
            'Find maximum spacing of supports to find long spacing term
            MySX = MyW.S
            ' If DS.Supports is Nothing or fails, the exception is swallowed and the band stays
            ' MyW.S.
            Try
                N = DS.Supports.GetUpperBound(0)
                For i = 0 To N
                    If DS.Supports(i).IsActive(MyN) Then MySX = Math.Max(MySX, DS.Supports(i).S)
                Next
            Catch ex As Exception

            End Try


            MyScratch.WriteMSG("            Maximum Support Spacing: S= " & MySX)
            ' Sample count is MySX / Dyw + 1 rounded, but never below nMin; for MySX = 6 and Dyw =
            ' 0.5 this gives N = 13, i.e. 14 samples.
            N = CType(MySX / F.Dyw + 1, Integer)
            N = CInt(Math.Max(N, F.nMin))

            ReDim xx(N)
            ReDim yy(N)
            Dim dy1 As Double
            ' Spacing MySX / N puts the N + 1 samples from Y − MySX/2 to Y + MySX/2 inclusive;
            ' with the numbers above the step is about 0.4615.
            dy1 = MySX / N
            For i = 0 To N
                xx(i) = MyW.Y - MySX / 2.0# + dy1 * i
            Next
            For i = 0 To MyW.Nd
                Q1 = 0.0#
                Q2 = 0.0#
                For J = 0 To N
                    ' The samples are passed as the Y coordinate while X stays at the wall; unlike
                    ' point mode there is no Try here, so an exception propagates to the caller.
                    Footing_Sx(F, MyN, ST, MyW.X, xx(J), MyW.EL(i), yy(J), S_Sign, MyW, MyW.nPoissonI(i), THETArad, MyLF, WarningMindlin)
                    ' Without IgnoreSigns the S_Sign-direction component is kept; with IgnoreSigns
                    ' the opposite direction is kept instead, each sample clipped before it is
                    ' summed.
                    If Not IgnoreSigns Then
                        If S_Sign = 1 Then yy(J) = Math.Max(yy(J), 0.0#)
                        If S_Sign = -1 Then yy(J) = Math.Min(yy(J), 0.0#)
                    End If
                    If IgnoreSigns Then
                        If S_Sign = 1 Then yy(J) = Math.Min(yy(J), 0.0#)
                        If S_Sign = -1 Then yy(J) = Math.Max(yy(J), 0.0#)
                    End If
                    Q1 += yy(J)
                Next J
                ' Dividing by N + 1 gives the plain mean of the samples, e.g. 14 samples summing
                ' to 7 give 0.5.
                qx1(i) = Q1 / (N + 1)
                qx2(i) = qx1(i)
                ' When the Poisson ratio changes at the node, the J-side average is taken
                ' separately and used for the J end.
                If Not MyW.nPoissonI(i) = MyW.nPoissonJ(i) Then
                    qx2(i) = 0.0#
                    Q2 = 0.0#
                    For J = 0 To N
                        Footing_Sx(F, MyN, ST, MyW.X, xx(J), MyW.EL(i), yy(J), S_Sign, MyW, MyW.nPoissonJ(i), THETArad, MyLF, WarningMindlin)
                        If Not IgnoreSigns Then
                            If S_Sign = 1 Then yy(J) = Math.Max(yy(J), 0.0#)
                            If S_Sign = -1 Then yy(J) = Math.Min(yy(J), 0.0#)
                        End If
                        If IgnoreSigns Then
                            If S_Sign = 1 Then yy(J) = Math.Min(yy(J), 0.0#)
                            If S_Sign = -1 Then yy(J) = Math.Max(yy(J), 0.0#)
                        End If
                        Q2 += yy(J)
                    Next J
                    qx2(i) = Q2 / (N + 1)
                End If
            Next
            ' In average mode both end values of the last node are zeroed, while the first node
            ' keeps its values.
            qx1(MyW.Nd) = 0.0#
            qx2(MyW.Nd) = 0.0#
        End If

        ' A pressure end survives only if the support on the side facing the footing is active in
        ' this stage: SpL for footings on the left (S_Sign = 1), SpR for those on the right.
        For i = 0 To MyW.Nd
            'check if any load Exists
            If S_Sign = 1 Then 'Right Side
                If MyW.SpLI(i).IsActive(MyN) = False Then qx1(i) = 0.0#
                If MyW.SpLJ(i).IsActive(MyN) = False Then qx2(i) = 0.0#
            End If
            If S_Sign = -1 Then 'Left side
                If MyW.SpRI(i).IsActive(MyN) = False Then qx1(i) = 0.0#
                If MyW.SpRJ(i).IsActive(MyN) = False Then qx2(i) = 0.0#
            End If
            ' NaN values, which the point-load routines can produce when a sample coincides with
            ' the load, are detected through their text form and replaced by zero before
            ' accumulation.
            temp = qx1(i).ToString
            If temp = "NaN" Then qx1(i) = 0.0#
            temp = qx2(i).ToString
            If temp = "NaN" Then qx2(i) = 0.0#
            ' The column index MyN must exist in QpresI and QpresJ; values are added, not
            ' assigned, so several footings sum at the same node.
            MyW.QpresI(i, MyN) += qx1(i)
            MyW.QpresJ(i, MyN) += qx2(i)
        Next

        ' The flag is set inside IntegrateFootingLoad whenever a below-ground cell result was
        ' capped, and the message is logged once per footing per call.
        If WarningMindlin Then
            temp = "Warning: Footing " & F.Name & ", is below surface and Mindlin equation is used." & vbNewLine
            temp &= "  load on wall is integrated by diving footing in smaller point loads. However, some of these loads" & vbNewLine
            temp &= "  appear to be very close to the wall and Mindlins equation appears to produce unreasonable results." & vbNewLine
            temp &= "  for this reason, DeepXcav has used an upper limit to the additional surcharge that is not initially included in the equation." & vbNewLine
            temp &= "  Please closely review the results for any theoretical inconsistencies."
            MyScratch.WriteMSG(temp)
        End If
    End Sub
    ''' <summary>
    ''' Returns in qX the lateral stress from one footing at point (X, Y, Z), signed by xDIR and
    ''' scaled by the load factor times ST.mElasticLoads. Points above the footing base give zero;
    ''' otherwise a point load, the closed-form rectangle or the cell integration is chosen, and for
    ''' buried loads the ground level at the footing decides between the surface and the buried
    ''' point-load routines.
    ''' </summary>
    Public Sub Footing_Sx(ByRef F As Footing, ByVal MyN As Integer, ByRef ST As stage, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByRef qX As Double, ByVal xDIR As Integer, ByRef MyW As Wall, ByRef v As Double, ByRef THETArad As Double, ByVal MyLF As Double, ByRef tempWarningMindlin As Boolean)
        Dim tempX As Double = 0.0#
        Dim Y_Surf As Double
        ' MyLF is passed ByVal, so folding in mElasticLoads changes only the local copy.
        MyLF = MyLF * ST.mElasticLoads

        ' Stress is only produced at or below the footing base elevation for this stage.
        If Z > F.z(MyN) Then
            tempX = 0
        Else
            ' Point-load mode puts the full P at (x, y, z) and returns at once through Finalize.
            If F.TreatAsPointLoad(MyN) Then
                If F.IsSurface Then
                    tempX = Point_Load_Boussinesq_Sx_3D(F.P(MyN), F.x, F.y, F.z(MyN), X, Y, Z, v, THETArad)
                    GoTo Finalize
                Else
                    ' Ground level is taken at the footing's x: a base above it gives zero, a base
                    ' exactly at it uses the surface routine, and a base below it uses the buried
                    ' routine with that ground level.
                    Y_Surf = Y_Surface(MyN, F.x, ST, MyW)
                    If F.z(MyN) > Y_Surf Then tempX = 0 : GoTo Finalize
                    If F.z(MyN) = Y_Surf Then tempX = Point_Load_Boussinesq_Sx_3D(F.P(MyN), F.x, F.y, F.z(MyN), X, Y, Z, v, THETArad) : GoTo Finalize
                    If F.z(MyN) < Y_Surf Then tempX = Point_Load_Mindlin_Sx_3D(F.P(MyN), Y_Surf, F.x, F.y, F.z(MyN), X, Y, Z, v, THETArad) : GoTo Finalize
                End If
            End If
            ' For the closed-form branch below, surface and buried footings call the same
            ' rectangle formula; the buried case only adds the check that the footing is not above
            ' ground.
            If Not F.TreatAsPointLoad(MyN) Then
                ' When F.THETA, turned into radians, equals THETArad the footing is integrated cell
                ' by cell. Any other value uses the closed-form rectangle solution, which works on
                ' the unrotated outline.
                If F.THETA * PI / 180.0# - THETArad <> 0 Then
                    If F.IsSurface Then
                        Try
                            tempX = qX_Footing_Rect_AtXYZ(F, MyN, X, Y, Z)
                        Catch ex As Exception
                            tempX = 0
                        End Try
                    Else
                        Y_Surf = Y_Surface(MyN, F.x, ST, MyW)
                        If F.z(MyN) > Y_Surf Then
                            tempX = 0
                        Else
                            Try
                                tempX = qX_Footing_Rect_AtXYZ(F, MyN, X, Y, Z)
                            Catch ex As Exception
                                tempX = 0
                            End Try
                        End If
                    End If
                Else
                    ' The cell grid honours both the footing rotation and the wall angle, and it
                    ' can set the capping warning flag.
                    tempX = IntegrateFootingLoad(F, MyN, ST, MyW, X, Y, Z, v, THETArad, tempWarningMindlin)
                End If
            End If
        End If
Finalize:
        ' Negative results are clipped to zero before signing, so the sign of qX comes only from
        ' xDIR and MyLF: tempX = 2, xDIR = −1 and MyLF = 1.2 give −2.4, while tempX = −0.4 gives
        ' 0.
        tempX = Math.Max(tempX, 0)
        qX = tempX * xDIR * MyLF
    End Sub
    ''' <summary>
    ''' Returns in qZ the vertical stress from one footing at (X, Y, Z), multiplied by the soil-code
    ''' factor F_LP when the stage uses a soil code. At the base level it is the contact pressure
    ''' inside the outline; below it a point-load or integrated solution; the result never exceeds P
    ''' / (Bx·By).
    ''' </summary>
    Public Sub Footing_Sz(ByRef F As Footing, ByRef MyN As Integer, ByRef ST As stage, ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByRef qZ As Double, ByRef MyW As Wall, ByRef v As Double, ByRef THETArad As Double)
        Dim tempZ As Double = 0.0#
        Dim Y_Surf As Double
        Dim LZ As Double = 1.0#
        ' LZ stays 1 unless the stage selects a soil code, in which case the code's F_LP for the
        ' chosen case scales the result.
        If ST.SoilCode_Use Then LZ = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_LP

        ' Under the unrotated x-span of the footing, points above the base carry no footing
        ' stress; Y is not tested here.
        If X <= F.x + F.Bx / 2 And X >= F.x - F.Bx / 2 Then
            If Z > F.z(MyN) Then tempZ = 0.0# : GoTo Finalize
        End If

        ' Base level is matched after rounding both to two decimals, so a base at 3.004 and a
        ' point at 2.996 both round to 3.00 and count as on the base.
        If Round(F.z(MyN), 2) = Round(Z, 2) Then
            ' Corners are listed anticlockwise from (x − Bx/2, y − By/2) and rotated about the
            ' centre by THETA so the inside test follows the rotated outline.
            Dim PaX(3) As Double, PaY(3) As Double
            PaX(0) = F.x - F.Bx / 2.0#
            PaY(0) = F.y - F.By / 2.0#
            PaX(1) = PaX(0) + F.Bx
            PaY(1) = PaY(0)
            PaX(2) = PaX(1)
            PaY(2) = F.y + F.By / 2.0#
            PaX(3) = PaX(0)
            PaY(3) = PaY(2)
            If Not F.THETA = 0 Then Rotate_CoordinatesMult(PaX, PaY, F.x, F.y, F.THETA * PI / 180.0#)
            Dim YY() As Double, R2 As Boolean
            Dim TD As Double
            ' Inter_ClosedPath_MultiYatX returns in YY the y values where the outline crosses the
            ' vertical line at X; its last argument is True whenever Y is non-zero.
            R2 = Inter_ClosedPath_MultiYatX(PaX, PaY, YY, X, (Not (Y = 0)))
            If R2 = True Then
                ' A point inside gets the full contact pressure P / (Bx·By), e.g. P = 100 on a 2
                ' by 2 footing gives 25.
                If Y <= Math.Max(YY(0), YY(YY.GetUpperBound(0))) And Y >= Math.Min(YY(0), YY(YY.GetUpperBound(0))) Then
                    tempZ = F.P(MyN) / (F.Bx * F.By)
                Else
                    tempZ = 0
                End If
            Else
                tempZ = 0
            End If
        Else
            ' Below the base the same point-load dispatch as Footing_Sx applies, and distributed
            ' loads always use the cell grid, whatever the rotation.
            If Z > F.z(MyN) Then tempZ = 0.0# : GoTo Finalize
            If F.TreatAsPointLoad(MyN) Then
                If F.IsSurface Then
                    tempZ = Point_Load_Boussinesq_Sz_3D(F.P(MyN), F.x, F.y, F.z(MyN), X, Y, Z, v, THETArad)
                    GoTo Finalize
                Else
                    Y_Surf = Y_Surface(MyN, F.x, ST, MyW)
                    If F.z(MyN) > Y_Surf Then tempZ = 0 : GoTo Finalize
                    If F.z(MyN) = Y_Surf Then tempZ = Point_Load_Boussinesq_Sz_3D(F.P(MyN), F.x, F.y, F.z(MyN), X, Y, Z, v, THETArad) : GoTo Finalize
                    If F.z(MyN) < Y_Surf Then tempZ = Point_Load_Mindlin_Sz_3D(F.P(MyN), Y_Surf, F.x, F.y, F.z(MyN), X, Y, Z, v, THETArad) : GoTo Finalize
                End If
            End If
            If Not F.TreatAsPointLoad(MyN) Then
                tempZ = IntegrateFootingLoad_SZ(F, MyN, ST, MyW, X, Y, Z, v, THETArad)
            End If
        End If
Finalize:
        ' The cap keeps any solution from exceeding the contact pressure; with P = 100 on 2 by 2
        ' no result can exceed 25.
        tempZ = Math.Min(tempZ, F.P(MyN) / (F.Bx * F.By))
        qZ = tempZ * LZ
    End Sub
    ''' <summary>
    ''' Lateral stress at (xC, yC, zC) from a vertical point load Py at (xL, yL, zL) using the
    ''' surface point-load solution, resolved into the wall direction. Points above the load return
    ''' 0, and any exception also leaves 0 as the result.
    ''' </summary>
    Public Function Point_Load_Boussinesq_Sx_3D(ByRef Py As Double, ByRef xL As Double, ByRef yL As Double, ByRef zL As Double, ByRef xC As Double, ByRef yC As Double, ByRef zC As Double, ByVal v As Double, ByRef THETArad As Double) As Double
        Try
            Dim a As Double, b As Double, h As Double, r As Double, RI As Double, S_zz As Double, S_xz As Double
            Dim AV As Double, Ah As Double, THET2 As Double, pY_x As Double, pY_y As Double

            ' Only absolute horizontal offsets are used, so a point mirrored about the load gives
            ' the same value.
            a = Math.Abs((xC - xL))
            b = Math.Abs((yL - yC)) '>> Take absolute values because of the function symetry
            ' h is depth below the load: a load at 10 and a point at 7 give h = 3; negative h
            ' means the point is above the load.
            h = (zL - zC) '>> Stop if the location of the point is above the application point of the load

            If h < 0 Then
                Point_Load_Boussinesq_Sx_3D = 0
                Exit Function
            End If
            'get the normat values
            r = Sqrt(a ^ 2 + b ^ 2)
            ' RI is the straight-line distance from load to point; when it is zero the expressions
            ' below divide by zero and give infinity or NaN rather than an exception.
            RI = Sqrt(r ^ 2 + h ^ 2)

            ' S_zz and S_xz are the two stress terms the solution gives for depth h and horizontal
            ' distance r with Poisson ratio v; both scale linearly with Py.
            S_zz = -Py * (((-3 * r ^ 2 * h) / (RI ^ 5)) + ((1 - 2 * v) / (RI * (RI + h)))) / (2 * PI)
            S_xz = -Py * (1 - 2 * v) * (h / (RI ^ 3) - 1 / (RI * (RI + h))) / (2 * PI)

            ' THET2 is the bearing of the point from the load measured from the x axis, minus the
            ' wall angle; with a = 0 the division gives infinity and Atan returns π/2, while a = b
            ' = 0 gives NaN, which callers later turn into zero.
            THET2 = Atan(b / a) - THETArad
            'get normal and shear stresses
            Ah = -THET2 + PI / 2
            ' Cos(Ah) equals Sin(THET2), so the result is S_zz·cos(THET2) + S_xz·sin(THET2).
            pY_x = S_zz * Cos(THET2) + S_xz * Cos(Ah)

            Point_Load_Boussinesq_Sx_3D = pY_x

        Catch
        End Try
    End Function
    ''' <summary>
    ''' Vertical stress below a surface point load, 3·Py·h³ / (2π·RI⁵); v and THETArad do not enter
    ''' the result. Points above the load return 0.
    ''' </summary>
    Public Function Point_Load_Boussinesq_Sz_3D(ByRef Py As Double, ByRef xL As Double, ByRef yL As Double, ByRef zL As Double, ByRef xC As Double, ByRef yC As Double, ByRef zC As Double, ByRef v As Double, ByRef THETArad As Double) As Double
        Try
            Dim a As Double, b As Double, h As Double, r As Double, RI As Double, S_zz As Double
            Dim pY_z As Double

            a = Math.Abs((xC - xL))
            b = Math.Abs((yL - yC)) '>> Take absolute values because of the function symetry
            h = (zL - zC) '>> Stop if the location of the point is above the application point of the load

            If h < 0 Then
                Point_Load_Boussinesq_Sz_3D = 0
                Exit Function
            End If
            'get the normat values
            r = Sqrt(a ^ 2 + b ^ 2)
            RI = Sqrt(r ^ 2 + h ^ 2)

            ' Example: Py = 10 directly above the point at depth h = 2 gives 3·10·8 / (2π·32) ≈
            ' 1.19.
            S_zz = (3 * Py * h ^ 3) / (2 * PI * RI ^ 5)

            pY_z = S_zz
            Point_Load_Boussinesq_Sz_3D = pY_z
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Lateral stress from a point load buried below the ground level zS, using the buried
    ''' point-load solution, which adds an image of the load mirrored above the ground. Returns 0 if
    ''' the load is above ground or the point above the image, and 0 on any exception.
    ''' </summary>
    Public Function Point_Load_Mindlin_Sx_3D(ByRef Py As Double, ByRef zS As Double, ByRef xL As Double, ByRef yL As Double, ByRef zL As Double, ByRef xC As Double, ByRef yC As Double, ByRef zC As Double, ByVal v As Double, ByRef THETArad As Double) As Double
        Try
            Dim a As Double, b As Double, h As Double, h1 As Double, h2 As Double, r As Double, RI As Double, S_zz As Double, S_xz As Double
            Dim AV As Double, Ah As Double, THET2 As Double, pY_x As Double, pY_y As Double

            a = Math.Abs((xC - xL))
            b = Math.Abs((yL - yC)) '>> Take absolute values because of the function symetry
            'find h = vertical distance from the image of the point to the point of calculation

            h2 = (zS - zL)
            ' With ground at 10, load at 8 and point at 5: h2 = 2 is the load's depth, h = 3 + 4 =
            ' 7 is the distance to the image point, and h1 = 3 is the distance to the load itself.
            h = zL - zC + 2 * h2
            h1 = h - 2 * h2

            ' A load above the ground surface is not handled by this routine and returns 0.
            If h2 < 0 Then Point_Load_Mindlin_Sx_3D = 0.0# : Exit Function
            If h < 0 Then Point_Load_Mindlin_Sx_3D = 0.0# : Exit Function

            'get the normat values
            r = Sqrt(a ^ 2 + b ^ 2)
            RI = Sqrt(r ^ 2 + h ^ 2)
            Dim Rj As Double
            ' Rj is the distance to the real load and RI the distance to its image above the
            ' ground.
            Rj = Sqrt(r ^ 2 + h1 ^ 2)

            ' Both terms carry the factor 1 / (1 - v). With v = 1 this divides by zero and
            ' yields infinity or NaN rather than an exception.
            S_zz = -(Py / (8 * PI * (1 - v))) * ((((1 - 2 * v) * (h - h2)) / (Rj ^ 3)) - ((3 * a ^ 2 * (h - h2)) / (Rj ^ 5)) + (((1 + 2 * v) * ((3 * (h - h2)) - (4 * v * (h + h2)))) / (RI ^ 3)) - (((3 * (3 - (4 * v)) * (a ^ 2) * (h - h2)) - (6 * h2 * (h + h2) * (((1 - (2 * v)) * h) - (2 * v * h2)))) / (RI ^ 5)) - ((30 * h2 * a ^ 2 * h * (h + h2)) / (RI ^ 7)) - ((4 * (1 - v) * (1 - (2 * v))) / (RI * (RI + h + h2)) * (1 - ((a ^ 2) / (RI * (RI + h + h2))) - (a ^ 2) / (RI ^ 2))))
            S_xz = -(Py / (8 * PI * (1 - v))) * ((((1 - 2 * v) * (h - h2)) / (Rj ^ 3)) - ((3 * b ^ 2 * (h - h2)) / (Rj ^ 5)) + (((1 + 2 * v) * ((3 * (h - h2)) - (4 * v * (h + h2)))) / (RI ^ 3)) - (((3 * (3 - (4 * v)) * (b ^ 2) * (h - h2)) - (6 * h2 * (h + h2) * (((1 - (2 * v)) * h) - (2 * v * h2)))) / (RI ^ 5)) - ((30 * h2 * b ^ 2 * h * (h + h2)) / (RI ^ 7)) - ((4 * (1 - v) * (1 - (2 * v))) / (RI * (RI + h + h2)) * (1 - ((b ^ 2) / (RI * (RI + h + h2))) - (b ^ 2) / (RI ^ 2))))

            'get vertical and horizontal forces
            AV = S_zz
            ' S_zz uses the offset a (along x) and S_xz the offset b (along y); unlike the surface
            ' routine, no bearing angle from the load is used.
            Ah = S_xz

            'get stress in the direction of Y (Ahorizontal is vertical)
            pY_x = AV * Cos(THETArad) + Ah * Sin(THETArad)

            ' The two terms are combined with the wall angle only: AV·cos(THETArad) +
            ' Ah·sin(THETArad).
            Point_Load_Mindlin_Sx_3D = pY_x

        Catch
        End Try
    End Function
    ''' <summary>
    ''' Vertical stress from a point load buried below ground level zS, using the same depth
    ''' definitions as Point_Load_Mindlin_Sx_3D; returns 0 if the load is above ground, the point
    ''' above the image, or on any exception.
    ''' </summary>
    Public Function Point_Load_Mindlin_Sz_3D(ByRef Py As Double, ByRef zS As Double, ByRef xL As Double, ByRef yL As Double, ByRef zL As Double, ByRef xC As Double, ByRef yC As Double, ByRef zC As Double, ByVal v As Double, ByRef THETArad As Double) As Double
        Try
            Dim a As Double, b As Double, h As Double, h1 As Double, h2 As Double, r As Double, RI As Double, S_zz2 As Double, S_zz As Double, S_xz As Double
            Dim AV As Double, Ah As Double, pY_z As Double

            'get the normat values
            a = Abs((xC - xL))
            b = Abs((yL - yC)) '>> Take absolute values because of the function symetry
            'find h = vertical distance from the image of the point to the point of calculation

            h2 = (zS - zL)
            h = zL - zC + 2 * h2
            h1 = h - 2 * h2
            If h2 < 0 Then Point_Load_Mindlin_Sz_3D = 0.0# : Exit Function
            If h < 0 Then Point_Load_Mindlin_Sz_3D = 0.0# : Exit Function

            'get radii
            r = Sqrt(a ^ 2 + b ^ 2)
            Dim RJ As Double
            RI = Sqrt(r ^ 2 + h ^ 2)
            RJ = Sqrt(r ^ 2 + h1 ^ 2)
            Dim Ri_p As Double
            ' Ri_p measures to a point h + h2 below the image reference; with h = 7 and h2 = 2 it
            ' uses a vertical distance of 9.
            Ri_p = Sqrt(r ^ 2 + (h + h2) ^ 2)

            ' Only the vertical normal stress is formed here; THETArad does not enter the result.
            S_zz = -(Py / (8 * PI * (1 - v))) * (-(1 - (2 * v)) * (h - h2) / (RJ ^ 3) + (((1 - (2 * v)) * (h - h2)) / (Ri_p ^ 3)) - (3 * ((h - h2) ^ 3) / (RJ ^ 5)) - (((3 * (3 - (4 * v)) * h * (h + h2) ^ 2) - (3 * h2 * (h + h2) * ((5 * h) - h2))) / (Ri_p ^ 5)) - ((30 * h2 * h * (h + h2) ^ 3) / (Ri_p ^ 7)))

            'get vertical and horizontal forces
            AV = S_zz

            'get stress in the direction of z
            pY_z = AV

            Point_Load_Mindlin_Sz_3D = pY_z

        Catch
        End Try
    End Function
    ''' <summary>
    ''' Sets IsActive to MyVal for stages N1..N2; each index is tried separately, so indices past
    ''' the array end are skipped silently and N1 &gt; N2 changes nothing.
    ''' </summary>
    Public Sub ActivateFootings(ByRef MyF As Footing, ByVal MyVal As Boolean, ByVal N1 As Integer, ByVal N2 As Integer)
        Dim i As Integer
        For i = N1 To N2
            Try
                MyF.IsActive(i) = MyVal
            Catch ex As Exception

            End Try
        Next i
    End Sub
    ''' <summary>
    ''' Weight of the slab only, Bx·By·T·DENS; the column is not included, so a 2 by 2 by 0.5 slab
    ''' at density 24 weighs 48.
    ''' </summary>
    Public Function CALC_FootingWeight(ByRef F As Footing, ByRef DENS As Double) As Double
        Return F.Bx * F.By * F.T * DENS
    End Function
    ''' <summary>
    ''' Spreads the load over a grid of cells, each carrying an equal share as a point load at its
    ''' centre, and sums their lateral stresses at (X, Y, Z). Surface footings use the surface
    ''' routine, buried ones the buried routine with each cell result capped; a NaN total returns 0.
    ''' </summary>
    Public Function IntegrateFootingLoad(ByRef F As Footing, ByRef MyN As Double, ByRef ST As stage, ByRef MyW As Wall, ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByRef v As Double, ByRef THETArad As Double, ByRef tempWarningMindlin As Boolean) As Double
        Dim ux As Double
        Dim ic As Integer, J As Integer
        ' The grid has at least nMin and at least one cell per side; Bx = 2, Dx = 0.25 and nMin =
        ' 5 give 8 cells along x.
        ic = CInt(Math.Max((F.Bx / F.Dx), F.nMin))
        ic = Math.Max(ic, 1)
        J = CInt(Math.Max((F.By / F.Dy), F.nMin))
        J = Math.Max(J, 1)

        Dim i As Integer, L As Integer, Lim As Integer
        Dim SumS As Double, PT As Double, dx As Double, dy As Double, LI As Integer, LX As Integer, AT As Double

        ' Cells are equal, so each carries P·cell area / total area, i.e. P / (ic·J); an 8 by 8
        ' grid puts P/64 on each cell.
        dx = F.Bx / ic
        dy = F.By / J
        AT = dx * dy

        PT = F.P(CInt(MyN)) * AT / (F.Bx * F.By)

        Dim txAx As Double, tyAy As Double, Y_Surf As Double, txA As Double, tyA As Double
        Dim yx(ic - 1, J - 1) As Double, PY_factor As Double
        ' Each below-ground cell result is capped at 0.75 of the cell load, and any capping raises
        ' the warning flag reported by Calculate_Footing_Sx_Wall.
        PY_factor = 0.75 * PT

        For i = 0 To ic - 1
            For L = 0 To J - 1
                ' Cell centres in the unrotated outline: the first cell of a 2-wide footing with 8
                ' cells lies at x − 1 + 0.125.
                txA = F.x - F.Bx / 2.0# + dx * i + 0.5 * dx
                tyA = F.y - F.By / 2.0# + dy * L + 0.5 * dy

                ' The cell centre is rotated about the footing centre by the footing angle plus
                ' the wall angle, so cell positions are expressed relative to the wall direction.
                If (F.THETA * PI / 180.0# + THETArad <> 0.0#) Then
                    Rotate_Coordinates(txA, tyA, F.x, F.y, F.THETA * PI / 180.0# + THETArad)
                End If

                If F.IsSurface Then
                    SumS += Point_Load_Boussinesq_Sx_3D(PT, txA, tyA, F.z(CInt(MyN)), X, Y, Z, v, THETArad)
                Else
                    ' Ground level is taken at the footing centre, so every cell takes the same
                    ' branch; for a footing above ground the sum ends at zero.
                    Y_Surf = Y_Surface(CInt(MyN), F.x, ST, MyW)
                    If F.z(CInt(MyN)) > Y_Surf Then
                        SumS = 0
                    ElseIf F.z(CInt(MyN)) = Y_Surf Then
                        SumS += Point_Load_Boussinesq_Sx_3D(PT, txA, tyA, F.z(CInt(MyN)), X, Y, Z, v, THETArad)
                    ElseIf F.z(CInt(MyN)) < Y_Surf Then
                        yx(i, L) = Point_Load_Mindlin_Sx_3D(PT, Y_Surf, txA, tyA, F.z(CInt(MyN)), X, Y, Z, v, THETArad)
                        ' Limiting a single cell keeps cells very close to the evaluation point
                        ' from dominating the sum.
                        If yx(i, L) > PY_factor Then
                            yx(i, L) = PY_factor
                            tempWarningMindlin = True
                        End If
                        SumS += yx(i, L)
                    Else
                    End If
                End If
            Next L
        Next i

        ' NaN is recognised by its text form; in that case ux keeps its initial value of zero.
        If Not SumS.ToString = "NaN" Then
            ux = CDbl(SumS)
        Else
        End If

        Return ux

    End Function
    ''' <summary>
    ''' Vertical-stress counterpart of IntegrateFootingLoad over the same grid: at exactly the base
    ''' level it returns the contact pressure inside the rotated outline, otherwise the sum of the
    ''' cell point loads, with no per-cell cap. A NaN total returns 0.
    ''' </summary>
    Public Function IntegrateFootingLoad_SZ(ByRef F As Footing, ByRef MyN As Double, ByRef ST As stage, ByRef MyW As Wall, ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByRef v As Double, ByRef THETArad As Double) As Double
        Dim uz As Double
        Dim ic As Integer, J As Integer
        ic = CInt(Math.Max((F.Bx / F.Dx), F.nMin))
        ic = Math.Max(ic, 1)
        J = CInt(Math.Max((F.By / F.Dy), F.nMin))
        J = Math.Max(J, 1)

        Dim i As Integer, L As Integer, Lim As Integer
        Dim SumS As Double, PT As Double, dx As Double, dy As Double, LI As Integer, LX As Integer, AT As Double

        dx = F.Bx / ic
        dy = F.By / J
        AT = dx * dy

        PT = F.P(CInt(MyN)) * AT / (F.Bx * F.By)

        Dim txAx As Double, tyAy As Double, Y_Surf As Double, txA As Double, tyA As Double

        ' The base-level test here is an exact comparison, unlike the two-decimal rounding in
        ' Footing_Sz.
        If Z = F.z(CInt(MyN)) Then
            Dim PaX(3) As Double, PaY(3) As Double
            PaX(0) = F.x - F.Bx / 2.0#
            PaY(0) = F.y - F.By / 2.0#
            PaX(1) = PaX(0) + F.Bx
            PaY(1) = PaY(0)
            PaX(2) = PaX(1)
            PaY(2) = F.y + F.By / 2.0#
            PaX(3) = PaX(0)
            PaY(3) = PaY(2)
            If Not F.THETA = 0 Then Rotate_CoordinatesMult(PaX, PaY, F.x, F.y, F.THETA * PI / 180.0#)

            Dim YY() As Double, R2 As Boolean
            Dim TD As Double
            ' Inside test as in Footing_Sz: Y must lie between the first and last outline
            ' crossings at X.
            R2 = Inter_ClosedPath_MultiYatX(PaX, PaY, YY, X, (Not (Y = 0)))
            If R2 = True Then
                If Y <= Math.Max(YY(0), YY(YY.GetUpperBound(0))) And Y >= Math.Min(YY(0), YY(YY.GetUpperBound(0))) Then
                    SumS = F.P(CInt(MyN)) / (F.Bx * F.By)
                Else
                    SumS = 0
                End If
            Else
                SumS = 0
            End If
        Else

            ' Below the base, each cell centre is rotated by footing angle plus THETArad;
            ' Calculate_SZ_Footings_AtPoint passes THETArad as 0.
            For i = 0 To ic - 1
                For L = 0 To J - 1
                    txA = F.x - F.Bx / 2.0# + dx * i + 0.5 * dx
                    tyA = F.y - F.By / 2.0# + dy * L + 0.5 * dy

                    If (F.THETA * PI / 180.0# + THETArad <> 0.0#) Then
                        Rotate_Coordinates(txA, tyA, F.x, F.y, F.THETA * PI / 180.0# + THETArad)
                    End If

                    If F.IsSurface Then
                        SumS += Point_Load_Boussinesq_Sz_3D(PT, txA, tyA, F.z(CInt(MyN)), X, Y, Z, v, THETArad)
                    Else
                        Y_Surf = Y_Surface(CInt(MyN), F.x, ST, MyW)
                        If F.z(CInt(MyN)) > Y_Surf Then
                            SumS = 0
                        ElseIf F.z(CInt(MyN)) = Y_Surf Then
                            SumS += Point_Load_Boussinesq_Sz_3D(PT, txA, tyA, F.z(CInt(MyN)), X, Y, Z, v, THETArad)
                        ElseIf F.z(CInt(MyN)) < Y_Surf Then
                            SumS += Point_Load_Mindlin_Sz_3D(PT, Y_Surf, txA, tyA, F.z(CInt(MyN)), X, Y, Z, v, THETArad)
                        Else
                        End If
                    End If
                Next L
            Next i
        End If

        ' NaN is detected through its text form and leaves the result at zero.
        If Not SumS.ToString = "NaN" Then
            uz = CDbl(SumS)
        Else
        End If
        Return uz
    End Function
    ''' <summary>
    ''' Sums the vertical stress at (x, y, z) from all footings active in stage MyN, skipping
    ''' footings that the wall geometry keeps from loading the point. Returns 0 when FT is Nothing;
    ''' an exception ends the loop and returns the partial sum.
    ''' </summary>
    Public Function Calculate_SZ_Footings_AtPoint(ByRef MyN As Integer, ByRef FT() As Footing, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef v As Double, ByRef ST As Stage, ByRef MyW As Wall, ByRef DS As MOD_DesignSections.DesignSection) As Double
        Dim i As Integer
        Dim SigZ As Double, SigZ_Total As Double
        ' Exit Function returns the Double default of 0.
        If FT Is Nothing Then Exit Function
        Try
            Dim uz11 As Double, uz12 As Double
            Dim uz21 As Double, uz22 As Double
            For i = 0 To FT.GetUpperBound(0)
                If FT(i).IsActive(MyN) = False Then Continue For
                ' Single-wall case: uz11 and uz12 bound the wall in x at the footing's y, tilted
                ' by AngleFromY; with angle 0 they are MyW.X and MyW.X + MyW.W.
                If Not DS.UseRightWall Then
                    ' With AngleFromY = 30° and a footing 4 units from the wall's Y, uz11 is
                    ' shifted by 4·sin 30° = 2.
                    uz11 = MyW.X + (FT(i).y - MyW.Y) * Sin(DS.AngleFromY * PI / 180.0#)
                    uz12 = MyW.X + MyW.W * Cos(DS.AngleFromY * PI / 180.0#)

                    ' A footing whose centre falls within the wall's x-range is ignored when its
                    ' base is above MyW.Top − MyW.L.
                    If FT(i).x >= uz11 And FT(i).x <= uz12 Then
                        If FT(i).z(MyN) > MyW.Top - MyW.L Then
                            Continue For
                        End If
                    End If
                    ' A footing on one side of the wall does not load points on the other side
                    ' when its base is above MyW.Top − MyW.L.
                    If FT(i).x <= uz11 And x >= MyW.X + MyW.W Then
                        If FT(i).z(MyN) > MyW.Top - MyW.L Then
                            Continue For
                        End If
                    End If
                    If FT(i).x >= uz12 And x <= MyW.X Then
                        If FT(i).z(MyN) > MyW.Top - MyW.L Then
                            Continue For
                        End If
                    End If
                Else
                    ' Two-wall case: uz11/uz12 bound the first wall and uz21/uz22 the second, both
                    ' shifted by the footing's y offset from the first wall's Y.
                    uz11 = DS.MyWall(0).X + (FT(i).y - DS.MyWall(0).Y) * Sin(DS.AngleFromY * PI / 180.0#)
                    uz12 = DS.MyWall(0).X + DS.MyWall(0).W * Cos(DS.AngleFromY * PI / 180.0#)

                    uz21 = DS.MyWall(1).X + (FT(i).y - DS.MyWall(0).Y) * Sin(DS.AngleFromY * PI / 180.0#)
                    uz22 = DS.MyWall(1).X + DS.MyWall(1).W * Cos(DS.AngleFromY * PI / 180.0#)


                    ' Footings lying within either wall's x-range are ignored when their base is
                    ' above that wall's Top − L.
                    If FT(i).x >= uz11 And FT(i).x <= uz12 Then
                        If FT(i).z(MyN) > DS.MyWall(0).Top - DS.MyWall(0).L Then
                            Continue For
                        End If
                    End If
                    If FT(i).x >= uz21 And FT(i).x <= uz22 Then
                        If FT(i).z(MyN) > DS.MyWall(1).Top - DS.MyWall(1).L Then
                            Continue For
                        End If
                    End If

                    If FT(i).x <= uz11 And x >= DS.MyWall(0).X + DS.MyWall(0).W Then
                        If FT(i).z(MyN) > DS.MyWall(0).Top - MyW.L Then
                            Continue For
                        End If
                    End If
                    If FT(i).x >= uz22 And x <= DS.MyWall(1).X Then
                        If FT(i).z(MyN) > DS.MyWall(1).Top - DS.MyWall(1).L Then
                            Continue For
                        End If
                    End If

                    ' A footing between the two walls only loads points that are also between
                    ' them; points left of uz11 or right of uz21 are skipped.
                    If FT(i).x > uz12 And FT(i).x < uz21 Then
                        If x < uz11 Then
                            Continue For
                        End If
                        If x > uz21 Then
                            Continue For
                        End If
                    End If

                End If

                ' The wall angle is passed as 0, so any cell rotation comes from the footing's own
                ' THETA.
                Footing_Sz(FT(i), MyN, ST, x, y, z, SigZ, MyW, v, 0.0)
                SigZ_Total += SigZ
            Next
        Catch

        End Try
        Return SigZ_Total
    End Function
    Public Function BearingCapacity_qU(ByVal MyN As Integer, ByRef X As Double, ByRef B As Double, ByRef L As Double, ByRef Z As Double, ByVal LookDIR As Double, ByRef MyW As Wall, ByVal BetaDeg As Double, ByVal IsStrip As Boolean, ByVal IsCircle As Boolean, ByRef ST As Stage, ByRef GWT As GroundWater, ByRef MySoils() As Soil, ByRef MyB As Boring, ByRef tempUsercode As MOD_SoilCodes.General_SoilCode, ByRef MyU As Integer)
        Dim qT As Double, qU As Double
    End Function
    ''' <summary>
    ''' Ultimate bearing capacity from the sum of cohesion, surcharge and self-weight terms, each
    ''' with bearing, shape, depth and inclination factors computed with case 0 of the FOOT_
    ''' functions; every factor and the result are written to the log. Example: FR = 0, strip, Df/B
    ''' ≤ 1, BetaDeg = 0 gives Nc = 5.14, Nq = 1, Ng = 0 and all other factors 1, so C = 50 and q =
    ''' 20 give 5.14·50 + 20 = 277.
    ''' </summary>
    Public Function BearingCapacityEquation_qU(ByRef B As Double, ByRef L As Double, ByVal IsStrip As Boolean, ByVal IsCircle As Boolean, ByRef Df As Double, ByRef BetaDeg As Double, ByRef gAVE As Double, ByRef C As Double, ByRef FR As Double, ByRef q As Double) As Double
        Dim ux As Double, Nc As Double, Nq As Double, Ng As Double, Fcs As Double, Fqs As Double, Fgs As Double, Fcd As Double, Fqd As Double
        Dim Fgd As Double, Fgi As Double, Fci As Double, Fqi As Double
        Dim i As Integer = 0

        Nc = FOOT_Nc(FR)
        Nq = FOOT_Nq(FR)
        Ng = FOOT_Ng(i, FR)
        Fcs = FOOT_Fcs(i, B, L, IsStrip, FR, Nq, Nc)
        Fqs = FOOT_Fqs(i, B, L, IsStrip, FR)
        Fgs = FOOT_Fgs(i, B, L, IsStrip, FR)
        ' A circular footing overrides the self-weight shape factor with 0.6 whatever B and L are,
        ' the same value case 0 gives for B = L.
        If IsCircle Then Fgs = 0.6
        Fcd = FOOT_Fcd(i, B, Df, IsStrip, FR, Nq, Nc)
        Fqd = FOOT_Fqd(i, B, Df, FR)
        Fgd = FOOT_Fgd(i, B, Df, FR)
        Fci = FOOT_Fci(i, BetaDeg)
        Fqi = FOOT_Fqi(i, BetaDeg)
        Fgi = FOOT_Fgi(i, BetaDeg, FR)

        MyScratch.WriteMSG("    ")
        MyScratch.WriteMSG("     Qu = Nc * Fcs * Fcd * Fci * C + Nq * q * Fqs * Fqd * Fqi + Ng * 0.5 * gAVE * B * Fgs * Fgd * Fgi , where: ")
        MyScratch.WriteMSG("    ")
        MyScratch.WriteMSG("     Nc = " & Math.Round(Nc, 3))
        MyScratch.WriteMSG("     Fcs = " & Math.Round(Fcs, 3))
        MyScratch.WriteMSG("     Fcd = " & Math.Round(Fcd, 3))
        MyScratch.WriteMSG("     Fci = " & Math.Round(Fci, 3))
        MyScratch.WriteMSG("     C = " & Math.Round(C, 3))
        MyScratch.WriteMSG("     Nq = " & Math.Round(Nq, 3))
        MyScratch.WriteMSG("     q = " & Math.Round(q, 3))
        MyScratch.WriteMSG("     Fqs = " & Math.Round(Fqs, 3))
        MyScratch.WriteMSG("     Fqd = " & Math.Round(Fqd, 3))
        MyScratch.WriteMSG("     Fqi = " & Math.Round(Fqi, 3))
        MyScratch.WriteMSG("     Ng = " & Math.Round(Ng, 3))
        MyScratch.WriteMSG("     gAVE = " & Math.Round(gAVE, 3))
        MyScratch.WriteMSG("     B = " & Math.Round(B, 3))
        MyScratch.WriteMSG("     Fgs = " & Math.Round(Fgs, 3))
        MyScratch.WriteMSG("     Fgd = " & Math.Round(Fgd, 3))
        MyScratch.WriteMSG("     Fgi = " & Math.Round(Fgi, 3))

        ' B is the width in the self-weight term, and L only enters through the shape factors.
        ux = Nc * Fcs * Fcd * Fci * C + Nq * q * Fqs * Fqd * Fqi + Ng * 0.5 * gAVE * B * Fgs * Fgd * Fgi

        MyScratch.WriteMSG("    ")
        MyScratch.WriteMSG("     So, Qu = " & Math.Round(ux, 3))

        Return ux
    End Function
    ''' <summary>
    ''' Same calculation and log output as the shorter overload, but every bearing, shape, depth and
    ''' inclination factor is also returned through its ByRef argument so callers can report them.
    ''' </summary>
    Public Function BearingCapacityEquation_qU(ByRef B As Double, ByRef L As Double, ByVal IsStrip As Boolean, ByVal IsCircle As Boolean, ByRef Df As Double, ByRef BetaDeg As Double, ByRef gAVE As Double, ByRef C As Double, ByRef FR As Double, ByRef q As Double, ByRef Nc As Double, ByRef Nq As Double, ByRef Ng As Double, ByRef Fcs As Double, ByRef Fqs As Double, ByRef Fgs As Double, ByRef Fcd As Double, ByRef Fqd As Double, ByRef Fgd As Double, ByRef Fci As Double, ByRef Fqi As Double, ByRef Fgi As Double) As Double
        Dim ux As Double
        Dim i As Integer = 0

        Nc = FOOT_Nc(FR)
        Nq = FOOT_Nq(FR)
        Ng = FOOT_Ng(i, FR)
        Fcs = FOOT_Fcs(i, B, L, IsStrip, FR, Nq, Nc)
        Fqs = FOOT_Fqs(i, B, L, IsStrip, FR)
        Fgs = FOOT_Fgs(i, B, L, IsStrip, FR)
        If IsCircle Then Fgs = 0.6
        Fcd = FOOT_Fcd(i, B, Df, IsStrip, FR, Nq, Nc)
        Fqd = FOOT_Fqd(i, B, Df, FR)
        Fgd = FOOT_Fgd(i, B, Df, FR)
        Fci = FOOT_Fci(i, BetaDeg)
        Fqi = FOOT_Fqi(i, BetaDeg)
        Fgi = FOOT_Fgi(i, BetaDeg, FR)

        MyScratch.WriteMSG("    ")
        MyScratch.WriteMSG("     Qu = Nc * Fcs * Fcd * Fci * C + Nq * q * Fqs * Fqd * Fqi + Ng * 0.5 * gAVE * B * Fgs * Fgd * Fgi , where: ")
        MyScratch.WriteMSG("    ")
        MyScratch.WriteMSG("     Nc = " & Math.Round(Nc, 3))
        MyScratch.WriteMSG("     Fcs = " & Math.Round(Fcs, 3))
        MyScratch.WriteMSG("     Fcd = " & Math.Round(Fcd, 3))
        MyScratch.WriteMSG("     Fci = " & Math.Round(Fci, 3))
        MyScratch.WriteMSG("     C = " & Math.Round(C, 3))
        MyScratch.WriteMSG("     Nq = " & Math.Round(Nq, 3))
        MyScratch.WriteMSG("     q = " & Math.Round(q, 3))
        MyScratch.WriteMSG("     Fqs = " & Math.Round(Fqs, 3))
        MyScratch.WriteMSG("     Fqd = " & Math.Round(Fqd, 3))
        MyScratch.WriteMSG("     Fqi = " & Math.Round(Fqi, 3))
        MyScratch.WriteMSG("     Ng = " & Math.Round(Ng, 3))
        MyScratch.WriteMSG("     gAVE = " & Math.Round(gAVE, 3))
        MyScratch.WriteMSG("     B = " & Math.Round(B, 3))
        MyScratch.WriteMSG("     Fgs = " & Math.Round(Fgs, 3))
        MyScratch.WriteMSG("     Fgd = " & Math.Round(Fgd, 3))
        MyScratch.WriteMSG("     Fgi = " & Math.Round(Fgi, 3))

        ux = Nc * Fcs * Fcd * Fci * C + Nq * q * Fqs * Fqd * Fqi + Ng * 0.5 * gAVE * B * Fgs * Fgd * Fgi

        MyScratch.WriteMSG("    ")
        MyScratch.WriteMSG("     So, Qu = " & Math.Round(ux, 3))

        Return ux
    End Function
    ''' <summary>
    ''' Nq = tan²(45° + φ/2)·e^(π·tanφ) with φ in degrees; φ = 30 gives 3·6.13 ≈ 18.4, φ = 0 gives
    ''' exactly 1.
    ''' </summary>
    Public Function FOOT_Nq(ByRef FR As Double) As Double
        Dim FP As Double
        FP = FR * PI / 180.0#
        Dim ux As Double
        ux = (Tan(PI / 4.0# + FP / 2.0#)) ^ 2 * Exp(PI * Tan(FP))
        Return ux
    End Function
    ''' <summary>
    ''' Nc = (Nq − 1)·cotφ; φ = 30 gives 17.4·1.732 ≈ 30.1.
    ''' </summary>
    Public Function FOOT_Nc(ByRef FR As Double) As Double
        Dim FP As Double = FR * PI / 180.0#
        Dim ux As Double
        ' At φ = 0 the general formula is 0/0, so the limiting value 5.14 is returned directly.
        If FR = 0 Then
            ux = 5.14
            Return ux
        End If
        Dim Nq As Double = FOOT_Nq(FR)
        ux = (Nq - 1.0#) * Cos(FP) / Sin(FP)

        Return ux
    End Function
    ''' <summary>
    ''' Ng by the selected case; both overloads of BearingCapacityEquation_qU use case 0, which for
    ''' φ = 30 gives 2·19.4·0.577 ≈ 22.4, and a case outside 0..2 returns 0.
    ''' </summary>
    Public Function FOOT_Ng(ByVal MyCase As Integer, ByRef FR As Double)
        Dim FP As Double = FR * PI / 180.0#
        Dim ux As Double
        Dim Nq As Double = FOOT_Nq(FR)

        Select Case MyCase
            Case 0
                ux = 2.0# * (Nq + 1) * Tan(FP) 'Modejinsk
            Case 1 'Coduto
                ux = (Nq - 1.0#) * Tan(1.4 * FP)
            Case 2 'Das and Sudduth
                ux = 1.5 * (Nq - 1.0#) * Tan(FP)
        End Select

        Return ux
    End Function
    ''' <summary>
    ''' Shape factor for the cohesion term; strip footings keep 1. Case 0 with φ = 30 and B = L
    ''' gives 1 + 18.4/30.1 ≈ 1.61; case 1 switches formula at φ = 10.
    ''' </summary>
    Public Function FOOT_Fcs(ByVal MyCase As Integer, ByRef B As Double, ByRef L As Double, ByVal IsStrip As Boolean, ByVal FR As Double, ByRef Nq As Double, ByRef Nc As Double) As Double
        Dim ux As Double = 1.0#

        If IsStrip Then
        Else
            Select Case MyCase
                Case 0
                    ux = 1.0# + B * Nq / (L * Nc)
                Case 1
                    If FR < 10 Then
                        ux = 1.0# + 0.2 * B / L
                    Else
                        Dim FP As Double = 45.0# + FR / 2.0#
                        FP *= PI / 180.0#
                        ux = 1.0# + 0.2 * (B / L) * Tan(FP) ^ 2
                    End If

            End Select

        End If
        Return ux
    End Function
    ''' <summary>
    ''' Shape factor for the surcharge term; strip keeps 1, and case 0 with φ = 30 and B = L gives 1
    ''' + tan 30° ≈ 1.58.
    ''' </summary>
    Public Function FOOT_Fqs(ByVal MyCase As Integer, ByRef B As Double, ByRef L As Double, ByVal IsStrip As Boolean, ByVal FR As Double) As Double
        Dim ux As Double = 1.0#
        If IsStrip Then
        Else
            Dim FP As Double
            FP = FR * PI / 180.0#

            Select Case MyCase
                Case 0
                    ux = 1.0# + B * Tan(FP) / L
                Case 1
                    If FR < 10 Then
                        ux = 1.0#
                    Else
                        FP = 45.0# + FR / 2.0#
                        FP *= PI / 180.0#
                        ux = 1.0# + 0.1 * (B / L) * Tan(FP) ^ 2
                    End If
            End Select

        End If
        Return ux
    End Function
    ''' <summary>
    ''' Shape factor for the self-weight term; strip keeps 1, and case 0 gives 1 − 0.4·B/L, i.e. 0.6
    ''' for a square.
    ''' </summary>
    Public Function FOOT_Fgs(ByVal MyCase As Integer, ByRef B As Double, ByRef L As Double, ByVal IsStrip As Boolean, ByVal FR As Double) As Double
        Dim ux As Double = 1.0#
        If IsStrip Then
        Else
            Dim FP As Double
            FP = FR * PI / 180.0#

            Select Case MyCase
                Case 0
                    ux = 1.0# - 0.4 * B / L
                Case 1
                    If FR < 10 Then
                        ux = 1.0#
                    Else
                        FP = 45.0# + FR / 2.0#
                        FP *= PI / 180.0#
                        ux = 1.0# + 0.1 * (B / L) * Tan(FP) ^ 2
                    End If

            End Select

        End If
        Return ux
    End Function
    ''' <summary>
    ''' Depth factor for the cohesion term; strip footings keep 1, unlike the surcharge and
    ''' self-weight depth factors, which take no strip flag.
    ''' </summary>
    Public Function FOOT_Fcd(ByVal MyCase As Integer, ByRef B As Double, ByRef Df As Double, ByVal IsStrip As Boolean, ByVal FR As Double, ByRef Nq As Double, ByRef Nc As Double) As Double
        Dim ux As Double = 1.0#
        If IsStrip Then
        Else
            Select Case MyCase 'use Meyerhoff
                Case 0
                    ' Up to Df/B = 1 the ratio is used directly; beyond it the Atan of the ratio
                    ' in radians, so Df = 3 and B = 2 give 1 + 0.4·0.983 ≈ 1.39.
                    If Df / B <= 1.0# Then
                        ux = 1.0# + 0.4 * Df / B
                    Else
                        ux = 1.0# + 0.4 * Atan(Df / B)
                    End If
                Case 1
                    If FR < 10 Then
                        ux = 1.0# + 0.2 * Df / B
                    Else
                        Dim FP As Double = 45.0# + FR / 2.0#
                        FP *= PI / 180.0#
                        ux = 1.0# + 0.2 * (Df / B) * Tan(FP)
                    End If
            End Select

        End If
        Return ux
    End Function
    ''' <summary>
    ''' Depth factor for the surcharge term; case 0 with φ = 30 and Df/B = 1 gives 1 + 2·0.577·0.25
    ''' ≈ 1.29, and above Df/B = 1 the Atan of the ratio replaces it.
    ''' </summary>
    Public Function FOOT_Fqd(ByVal MyCase As Integer, ByRef B As Double, ByRef Df As Double, ByVal FR As Double) As Double
        Dim ux As Double = 1.0#
        Dim FP As Double = FR * PI / 180.0#
        Select Case MyCase
            Case 0
                If Df / B <= 1 Then
                    ux = 1.0# + 2 * (Df / B) * Tan(FP) * (1.0# - Sin(FP)) ^ 2
                Else
                    ux = 1.0# + 2.0# * Atan(Df / B) * Tan(FP) * (1.0# - Sin(FP)) ^ 2

                End If
            Case 1
                If FR < 10 Then
                    ux = 1.0# + 0.2 * Df / B
                Else
                    FP = 45.0# + FR / 2.0#
                    FP *= PI / 180.0#
                    ux = 1.0# + 0.1 * (Df / B) * Tan(FP)
                End If
        End Select

        Return ux
    End Function
    ''' <summary>
    ''' Depth factor for the self-weight term; case 0 is always 1, case 1 grows with Df/B for φ ≥
    ''' 10.
    ''' </summary>
    Public Function FOOT_Fgd(ByVal MyCase As Integer, ByRef B As Double, ByRef Df As Double, ByVal FR As Double) As Double
        Dim ux As Double = 1.0#
        Dim FP As Double = FR * PI / 180.0#
        Select Case MyCase
            Case 0
                ux = 1.0#
            Case 1
                If FR < 10 Then
                    ux = 1.0#
                Else
                    FP = 45.0# + FR / 2.0#
                    FP *= PI / 180.0#
                    ux = 1.0# + 0.1 * (Df / B) * Tan(FP)
                End If

        End Select

        Return ux
    End Function
    ''' <summary>
    ''' Inclination factor (1 − β/90)² with β in degrees; β = 10 gives about 0.79, and both cases
    ''' are identical.
    ''' </summary>
    Public Function FOOT_Fci(ByVal MyCase As Integer, ByRef Bdeg As Double) As Double
        Dim ux As Double = 1.0#
        Select Case MyCase
            Case 0
                ux = (1.0# - Bdeg / (90)) ^ 2
            Case 1
                ux = (1.0# - Bdeg / (90)) ^ 2
        End Select

        Return ux
    End Function
    ''' <summary>
    ''' Same inclination expression as FOOT_Fci, used for the surcharge term.
    ''' </summary>
    Public Function FOOT_Fqi(ByVal MyCase As Integer, ByRef Bdeg As Double) As Double
        Dim ux As Double = 1.0#
        Select Case MyCase
            Case 0
                ux = (1.0# - Bdeg / (90)) ^ 2
            Case 1
                ux = (1.0# - Bdeg / (90)) ^ 2
        End Select

        Return ux
    End Function
    ''' <summary>
    ''' Self-weight inclination factor (1 − β/φ)²; β = 10 and φ = 30 give about 0.44.
    ''' </summary>
    Public Function FOOT_Fgi(ByVal MyCase As Integer, ByRef Bdeg As Double, ByVal FR As Double) As Double
        Dim ux As Double = 1.0#
        ' For φ = 0 the ratio would divide by zero, so the factor stays 1.
        If FR > 0 Then
            Select Case MyCase
                Case 0
                    ux = (1.0# - Bdeg / FR) ^ 2
                Case 1
                    ux = (1.0# - Bdeg / FR) ^ 2
            End Select

        End If
        Return ux
    End Function
    ''' <summary>
    ''' Plan overlap area between the footing's unrotated Bx by By rectangle and the box spanned by
    ''' x1..x2 and y1..y2, in either order. Example: a 2 by 2 footing at the origin and the box x
    ''' 0..5, y −0.5..0.5 overlap in 1 by 1, area 1.
    ''' </summary>
    Public Function A_FootingWithinXY(ByRef F1 As Footing, ByRef x1 As Double, ByRef x2 As Double, ByRef y1 As Double, ByRef y2 As Double) As Double
        Dim ux As Double = 0.0#
        Dim PX1 As Double, PX2 As Double, PY1 As Double, PY2 As Double
        Dim tempX1 As Double, tempY1 As Double, tempX2 As Double, tempY2 As Double, tempX3 As Double, tempY3 As Double, tempX4 As Double, tempY4 As Double
        Dim dx As Double, DY As Double
        ' Sorting the bounds lets callers pass slice edges in any order.
        PX1 = Math.Min(x1, x2)
        PX2 = Math.Max(x1, x2)
        PY1 = Math.Min(y1, y2)
        PY2 = Math.Max(y1, y2)

        DY = F1.By / 2.0#
        DX = F1.Bx / 2.0#
        tempX1 = F1.x + DX
        tempX2 = F1.x - DX
        tempX3 = tempX2
        tempX4 = tempX1
        tempY1 = F1.y - DY
        tempY2 = tempY1
        tempY3 = F1.y + DY
        tempY4 = tempY3

        ' Any of the four separation tests, including touching edges, leaves the area at 0.
        If tempX2 >= PX2 Then
        ElseIf tempX1 <= PX1 Then
        ElseIf tempY1 >= PY2 Then
        ElseIf tempY3 <= PY1 Then
        Else
            Dim tx1 As Double, tx2 As Double, ty1 As Double, ty2 As Double

            ' The overlap rectangle runs from the larger of the lower bounds to the smaller of the
            ' upper bounds on each axis.
            tx1 = Max(tempX2, PX1)
            ty1 = Max(tempY1, PY1)

            tx2 = Min(tempX1, PX2)
            ty2 = Min(tempY3, PY2)

            ux = (tx2 - tx1) * (ty2 - ty1)

            If ux < 0 Then ux = 0
        End If

        Return ux
    End Function
    ''' <summary>
    ''' Vertical force a footing puts on one slope slice between x1 and x2 within the y band y1..y2:
    ''' contact pressure times overlap area, reduced to the part of the footing beyond the slice
    ''' base line when the base level crosses it. Inactive footings, footings above ground, no
    ''' overlap and exceptions give 0.
    ''' </summary>
    Public Function P_FootingWithinSlice(ByRef F1 As Footing, ByRef MyN As Integer, ByRef y1 As Double, ByRef y2 As Double, ByRef x1 As Double, ByRef x2 As Double, ByRef DS As DesignSection, ByRef zB1 As Double, ByRef zB2 As Double) As Double
        Dim ux As Double = 0.0#

        If F1.IsActive(MyN) = False Then Return 0
        Dim Y_Surf As Double, A1 As Double, P1 As Double, A2 As Double
        Dim px As Double, py1 As Double, py2 As Double, x_iX As Double, x_iZB As Double
        Dim Z1 As Double, Z2 As Double, z11 As Double, Z12 As Double, z21 As Double, z22 As Double, qz As Double

        ' P1 is the contact pressure P / (Bx·By), computed before the Try, so Bx or By of zero
        ' give infinity or NaN instead of an exception.
        P1 = F1.P(MyN) / (F1.Bx * F1.By)
        Try

            ' Surface footings always deliver their full overlap load, without comparing with the
            ' slice base.
            If F1.IsSurface Then
                A1 = A_FootingWithinXY(F1, x1, x2, y1, y2)
                ux = P1 * A1
            Else
                ' Buried footings compare their base with the ground level at x from the design
                ' section.
                Y_Surf = Y_SurfaceGeneral(MyN, F1.x, DS)

                ' Early exits jump past the Catch to the single Return, leaving ux at 0.
                If F1.z(MyN) > Y_Surf Then GoTo COMPLETEBLOCK
                A1 = A_FootingWithinXY(F1, x1, x2, y1, y2)
                If A1 <= 0 Then GoTo COMPLETEBLOCK


                ' A footing base below both slice base points contributes nothing to this slice.
                If F1.z(MyN) < Min(zB1, zB2) Then GoTo COMPLETEBLOCK
                ' A flat slice base at or below the footing base takes the full load, as does a
                ' slice whose base lies wholly at or below ground level at the footing.
                If zB1 = zB2 And F1.z(MyN) >= zB1 Then ux = A1 * P1 : GoTo COMPLETEBLOCK
                If Y_Surf >= Math.Max(zB1, zB2) Then ux = A1 * P1 : GoTo COMPLETEBLOCK

                Dim T1 As Double, T2 As Double
                T1 = F1.x + F1.Bx / 2.0#
                T2 = F1.x - F1.Bx / 2.0#

                Dim InterX As Double = 0.0#
                Dim InterY As Double = 0.0#
                ' InterX from LinesIntersect splits the footing at the slice base line; if no
                ' intersection is found the slice gets nothing.
                Dim R2 As Boolean = Mod_Math.LinesIntersect(T1, F1.z(MyN), 0, x1, zB1, x2, zB2, InterX, InterY)
                If R2 = False Then
                    'QUICKHELP: THIS CASE SHOULD NEVER HAPPEN
                    GoTo COMPLETEBLOCK
                End If
                ' When zB1 > zB2 the part right of InterX counts: with footing 0..2, slice 0..4
                ' and InterX = 0.5 the fraction is (2 − 0.5)/(2 − 0) = 0.75 of the overlap load.
                If zB1 > zB2 Then 'RIGHT SIDE IS OUT
                    If InterX >= T1 Then GoTo COMPLETEBLOCK
                    If T2 <= T1 And T1 > InterX Then
                        Dim M1 As Double, M2 As Double
                        M1 = Min(T1, x2)
                        M2 = Max(InterX, T2)
                        ux = P1 * A1 * (M1 - M2) / (Min(T1, x2) - Max(T2, x1))
                        GoTo COMPLETEBLOCK
                    End If
                End If

                ' When zB1 < zB2 the part left of InterX counts: InterX = 1.5 on the same footing
                ' gives (1.5 − 0)/2 = 0.75.
                If zB1 < zB2 Then 'RIGHT SIDE OUT
                    If InterX <= T2 Then GoTo COMPLETEBLOCK
                    If InterX > T2 And InterX <= T1 Then
                        Dim M1 As Double, M2 As Double
                        M1 = Min(InterX, x2)
                        M2 = Max(T2, x1)
                        ux = P1 * A1 * (M1 - M2) / (Min(T1, x2) - Max(T2, x1))
                        GoTo COMPLETEBLOCK
                    End If
                End If
            End If

        Catch

        End Try
COMPLETEBLOCK:
        Return ux
    End Function
    ''' <summary>
    ''' Adds, for each slice of surface S, the factored vertical load of every footing in the band
    ''' y1..y2 into S.Qy, optionally divided by the band width to give a load per unit length.
    ''' </summary>
    Public Sub Qy_footings(ByRef MyN As Integer, ByRef S As SlopeSurface, ByRef DS As DesignSection, ByRef F1() As Footing, ByRef y1 As Double, ByRef y2 As Double, ByVal ModifyToLinear As Boolean, ByRef LFP As Double)
        Dim i As Integer, J As Integer
        Dim M As Integer = S.xs.GetUpperBound(0)
        Dim N1 As Integer
        ' If F1 is Nothing, GetUpperBound throws and S.Qy is left unchanged.
        Try
            N1 = F1.GetUpperBound(0)
        Catch ex As Exception
            Exit Sub
        End Try

        ' M + 1 surface points define M slices, so Qy has indices 0..M − 1 and slice J runs from
        ' xs(J) to xs(J + 1).
        Dim Qy(M - 1) As Double
        For i = 0 To N1
            For J = 0 To M - 1
                Try
                    ' LFP scales every footing's contribution; an exception in one slice leaves
                    ' that slice's previous total in place.
                    Qy(J) = Qy(J) + LFP * P_FootingWithinSlice(F1(i), MyN, y1, y2, S.xs(J), S.xs(J + 1), DS, S.ys(J), S.ys(J + 1))
                Catch ex As Exception

                End Try
            Next J
        Next i

        ' Per-unit-length conversion divides by the band width: a slice load of 12 over y1 = −3,
        ' y2 = 3 becomes 2.
        If ModifyToLinear Then
            For J = 0 To M - 1
                Qy(J) = Qy(J) / Abs(y2 - y1)
            Next J
        End If

        ' Values are added, not assigned, so loads already in S.Qy are kept.
        For i = 0 To M - 1
            S.Qy(i) += Qy(i)
        Next i
    End Sub
    ''' <summary>
    ''' Chooses the y band y1..y2 over which footing loads are taken, by SL.L3D_Type: 0 uses MyW.Y ±
    ''' MyW.S/2, 1 the envelope of active footings, 2 the widest active support spacing, 3 explicit
    ''' offsets. Any other type leaves both at 0.
    ''' </summary>
    Public Sub Find_Ylimits_Footings(ByRef MyN As Integer, ByRef MyW As Wall, ByRef SP() As Support, ByRef F1() As Footing, ByRef y1 As Double, ByRef y2 As Double, ByRef SL As SlopeSearch)
        Dim ux As Double, uy As Double
        Dim hP As Double, hM As Double, MySX As Double, i As Integer, ic As Integer, found As Boolean = False

        If SL.L3D_Type = 0 Then
            hM = MyW.Y - MyW.S / 2.0#
            hP = MyW.Y + MyW.S / 2.0#
        ElseIf SL.L3D_Type = 1 Then
            ' Type 1 starts from the wall's Y itself, so the band always contains it: a wall at 0
            ' and one footing at y = 5 with By = 2 give 0..6.
            hM = MyW.Y
            hP = MyW.Y
            Try
                ic = F1.GetUpperBound(0)
                For i = 0 To ic
                    If F1(i).IsActive(MyN) Then
                        hM = Math.Min(hM, F1(i).y - F1(i).By / 2.0#)
                        hP = Math.Max(hP, F1(i).y + F1(i).By / 2.0#)
                        found = True
                    End If
                Next

                ' With no active footing, or on an error such as F1 being Nothing, type 1 falls
                ' back to MyW.Y ± MyW.S/2.
                If Not found Then
                    hM = MyW.Y - MyW.S / 2.0#
                    hP = MyW.Y + MyW.S / 2.0#
                End If

            Catch ex As Exception
                hM = MyW.Y - MyW.S / 2.0#
                hP = MyW.Y + MyW.S / 2.0#
            End Try
        ElseIf SL.L3D_Type = 2 Then
            ' Type 2 centres on the wall's Y with the largest of MyW.S and the spacings of
            ' supports active in stage MyN.
            MySX = MyW.S
            hM = MyW.Y - MyW.S / 2.0#
            hP = MyW.Y + MyW.S / 2.0#
            Try
                i = SP.GetUpperBound(0)
                For ic = 0 To i
                    If SP(ic).IsActive(MyN) Then
                        MySX = Math.Max(MySX, SP(ic).S)
                        found = True
                    End If
                Next
                hM = MyW.Y - MySX / 2.0#
                hP = MyW.Y + MySX / 2.0#
            Catch ex As Exception
                hM = MyW.Y - MyW.S / 2.0#
                hP = MyW.Y + MyW.S / 2.0#
            End Try
        ElseIf SL.L3D_Type = 3 Then
            ' Type 3 adds the two offsets to the wall's Y in whichever order makes y1 ≤ y2.
            hM = MyW.Y + Math.Min(SL.L3D_Ymin, SL.L3D_Yplus)
            hP = MyW.Y + Math.Max(SL.L3D_Yplus, SL.L3D_Ymin)
        End If
        ' Results are returned only through the ByRef y1 and y2.
        y1 = hM
        y2 = hP
    End Sub
    ''' <summary>
    ''' Sums over all footings and slices the moment about xC of the footing loads carried by
    ''' surface S, optionally per unit width of the band y1..y2.
    ''' </summary>
    Public Function Mqy_footings(ByRef MyN As Integer, ByRef S As SlopeSurface, ByRef ST As stage, ByRef MYW As Wall, ByRef F1() As Footing, ByRef y1 As Double, ByRef y2 As Double, ByVal ModifyToLinear As Boolean, ByRef xC As Double, ByRef zC As Double) As Double
        Dim i As Integer, J As Integer, N1 As Integer, M As Integer = S.xs.GetUpperBound(0)
        N1 = F1.GetUpperBound(0)

        Dim Qy(M - 1) As Double, MP As Double
        For i = 0 To N1
            For J = 0 To M - 1
                Try
                    MP += MP_FootingWithinSlice(F1(i), MyN, y1, y2, S.xs(J), S.xs(J + 1), ST, MYW, S.ys(J), S.ys(J + 1), xC, zC)
                Catch ex As Exception

                End Try
            Next J
        Next i

        ' Per-unit-length conversion divides by the band width, as in Qy_footings.
        If ModifyToLinear Then
            MP = MP / Abs(y2 - y1)
        End If
        Return MP

    End Function
    ''' <summary>
    ''' Moment about xC of one footing's load on one slice: the force found as in
    ''' P_FootingWithinSlice times the lever arm from xC to the midpoint of the loaded x-range.
    ''' Ground level here comes from the stage and wall rather than the design section, and early
    ''' exits leave the force and therefore the moment at 0.
    ''' </summary>
    Public Function MP_FootingWithinSlice(ByRef F1 As Footing, ByRef MyN As Integer, ByRef y1 As Double, ByRef y2 As Double, ByRef x1 As Double, ByRef x2 As Double, ByRef ST As stage, ByRef myW As Wall, ByRef zB1 As Double, ByRef zB2 As Double, ByRef xC As Double, ByRef zC As Double) As Double
        Dim uMP As Double = 0.0#

        If F1.IsActive(MyN) = False Then Return 0
        Dim Y_Surf As Double, A1 As Double, P1 As Double, A2 As Double, XR As Double, xl As Double
        Dim px As Double, py1 As Double, py2 As Double, x_iX As Double, x_iZB As Double
        Dim z1 As Double, z2 As Double, qz As Double, AP As Double, Area_SL As Double, MPA As Double, x_D As Double
        Dim x2_Left As Double, x2_Right As Double

        ' XR and xl are the footing's right and left edges in x, ignoring rotation.
        XR = F1.x + F1.Bx / 2.0#
        xl = F1.x - F1.Bx / 2.0#
        P1 = F1.P(MyN) / (F1.Bx * F1.By)
        Try
            ' For surface footings the loaded range is the overlap of footing and slice in x.
            If F1.IsSurface Then
                AP = A_FootingWithinXY(F1, x1, x2, y1, y2)  'this must be within the XY surface
                uMP = P1 * AP

                If AP > 0 Then
                    Area_SL = AP
                End If

                x2_Right = Min(XR, x2)
                x2_Left = Max(xl, x1)
            Else
                ' Buried footings use Y_Surface with stage and wall.
                Y_Surf = Y_Surface(MyN, F1.x, ST, myW)

                If F1.z(MyN) > Y_Surf Then GoTo COMPLETEBLOCK
                AP = A_FootingWithinXY(F1, x1, x2, y1, y2)
                If AP <= 0 Then GoTo COMPLETEBLOCK


                If F1.z(MyN) < Min(zB1, zB2) Then GoTo COMPLETEBLOCK
                ' A flat base at or below the footing takes the full load over the overlap range.
                If zB1 = zB2 And F1.z(MyN) >= zB1 Then
                    uMP = AP * P1
                    x2_Right = Min(XR, x2)
                    x2_Left = Max(xl, x1)
                    GoTo COMPLETEBLOCK
                End If


                Dim InterX As Double = 0.0#
                Dim InterY As Double = 0.0#
                ' The split point InterX is found as in P_FootingWithinSlice; without it the
                ' moment is 0.
                Dim R2 As Boolean = Mod_Math.LinesIntersect(XR, F1.z(MyN), 0, x1, zB1, x2, zB2, InterX, InterY)
                If R2 = False Then GoTo COMPLETEBLOCK

                ' In each of the two sloping branches the force fraction and the recorded x-range
                ' are set separately before jumping to the moment.
                If zB1 > zB2 Then 'RIGHT SIDE IS OUT
                    If InterX >= XR Then GoTo COMPLETEBLOCK
                    If xl <= XR And XR > InterX Then
                        Dim M1 As Double, M2 As Double
                        M1 = Min(XR, x2)
                        M2 = Max(InterX, xl)
                        uMP = P1 * AP * (M1 - M2) / (Min(XR, x2) - Max(xl, x1))

                        x2_Right = Min(XR, x2)
                        x2_Left = Max(InterX, xl)
                        GoTo COMPLETEBLOCK
                    End If
                End If

                If zB1 < zB2 Then 'RIGHT SIDE OUT
                    If InterX <= xl Then GoTo COMPLETEBLOCK
                    If InterX > xl Then

                        If InterX <= XR Then
                            Dim M1 As Double, M2 As Double
                            M1 = Min(XR, x2)
                            M2 = Max(InterX, xl)
                            uMP = P1 * AP * (M1 - M2) / (Min(XR, x2) - Max(xl, x1))

                            x2_Right = Min(InterX, x2)
                            x2_Left = Max(xl, x1)
                            GoTo COMPLETEBLOCK
                        End If
                    End If
                End If
            End If

        Catch

        End Try
COMPLETEBLOCK:
        ' Lever arm example: force 10 loaded between x = 1 and 3 has midpoint 2, so xC = 5 gives a
        ' moment of 10·3 = 30.
        x_D = xC - (x2_Right + x2_Left) / 2.0#
        Return uMP * x_D
    End Function
    ''' <summary>
    ''' Lateral stress at (X, Y, Z) from the footing's uniform pressure using corner superposition:
    ''' four rectangles, each with one corner at the point's plan position and the opposite corner
    ''' at a footing corner, are added or subtracted. The footing is taken unrotated.
    ''' </summary>
    Public Function qX_Footing_Rect_AtXYZ(ByRef F As Footing, ByVal MyN As Integer, ByRef X As Double, ByRef Y As Double, ByRef Z As Double) As Double
        Dim i As Integer, n As Integer
        Dim P_i() As Double
        Dim B_i() As Double, L_i() As Double, Z_i() As Double, direction() As Double

        Dim P1 As Double

        ' Corner 1 is right-bottom, 2 left-bottom, 3 left-top and 4 right-top of the unrotated
        ' outline.
        Dim xx1 As Double = F.x + F.Bx / 2.0#
        Dim xx2 As Double = F.x - F.Bx / 2.0#
        Dim xx3 As Double = xx2
        Dim xx4 As Double = xx1
        Dim yy1 As Double = F.y - F.By / 2.0#
        Dim yy2 As Double = yy1
        Dim yy3 As Double = F.y + F.By / 2
        Dim yy4 As Double = yy3

        n = 3
        ReDim direction(n)
        ReDim P_i(n)
        ReDim B_i(n)
        ReDim L_i(n)
        ReDim Z_i(n)

        ' Contact pressure P / (Bx·By) is the load intensity for every corner rectangle.
        P1 = F.P(MyN) / (F.Bx * F.By)

        ' The point's plan position relative to the outline picks one of nine cases; outside
        ' points combine positive and negative rectangles so only the footing area remains.
        If X >= xx1 And Y <= yy1 Then
            B_i(0) = Math.Abs(X - xx3)
            L_i(0) = Math.Abs(yy3 - Y)
            Z_i(0) = F.z(MyN) - Z
            direction(0) = 1
            B_i(1) = Math.Abs(X - xx2)
            L_i(1) = Math.Abs(yy2 - Y)
            Z_i(1) = F.z(MyN) - Z
            direction(1) = -1
            B_i(2) = Math.Abs(X - xx4)
            L_i(2) = Math.Abs(yy4 - Y)
            Z_i(2) = F.z(MyN) - Z
            direction(2) = -1
            B_i(3) = Math.Abs(X - xx1)
            L_i(3) = Math.Abs(yy1 - Y)
            Z_i(3) = F.z(MyN) - Z
            direction(3) = 1

        ElseIf X >= xx1 And Y >= yy4 Then
            B_i(0) = Math.Abs(X - xx2)
            L_i(0) = Math.Abs(yy2 - Y)
            Z_i(0) = F.z(MyN) - Z
            direction(0) = 1
            B_i(1) = Math.Abs(X - xx3)
            L_i(1) = Math.Abs(yy3 - Y)
            Z_i(1) = F.z(MyN) - Z
            direction(1) = -1
            B_i(2) = Math.Abs(X - xx1)
            L_i(2) = Math.Abs(yy1 - Y)
            Z_i(2) = F.z(MyN) - Z
            direction(2) = -1
            B_i(3) = Math.Abs(X - xx4)
            L_i(3) = Math.Abs(yy4 - Y)
            Z_i(3) = F.z(MyN) - Z
            direction(3) = 1

        ElseIf X >= xx1 And Y > yy1 And Y < yy4 Then
            ' Example for a point right of the footing and within its y-range: the rectangles
            ' reaching the far (left) corners are added and those reaching the near (right)
            ' corners subtracted, leaving the footing itself on each side of the point's y.
            B_i(0) = Math.Abs(X - xx2)
            L_i(0) = Math.Abs(yy2 - Y)
            Z_i(0) = F.z(MyN) - Z
            direction(0) = 1
            B_i(1) = Math.Abs(X - xx1)
            L_i(1) = Math.Abs(yy1 - Y)
            Z_i(1) = F.z(MyN) - Z
            direction(1) = -1
            B_i(2) = Math.Abs(X - xx3)
            L_i(2) = Math.Abs(yy3 - Y)
            Z_i(2) = F.z(MyN) - Z
            direction(2) = 1
            B_i(3) = Math.Abs(X - xx4)
            L_i(3) = Math.Abs(yy4 - Y)
            Z_i(3) = F.z(MyN) - Z
            direction(3) = -1

        ElseIf X > xx2 And X < xx1 And Y < yy1 Then
            B_i(0) = Math.Abs(X - xx4)
            L_i(0) = Math.Abs(yy4 - Y)
            Z_i(0) = F.z(MyN) - Z
            direction(0) = 1
            B_i(1) = Math.Abs(X - xx1)
            L_i(1) = Math.Abs(yy1 - Y)
            Z_i(1) = F.z(MyN) - Z
            direction(1) = -1
            B_i(2) = Math.Abs(X - xx3)
            L_i(2) = Math.Abs(yy3 - Y)
            Z_i(2) = F.z(MyN) - Z
            direction(2) = 1
            B_i(3) = Math.Abs(X - xx2)
            L_i(3) = Math.Abs(yy2 - Y)
            Z_i(3) = F.z(MyN) - Z
            direction(3) = -1

        ElseIf X > xx2 And X < xx1 And Y > yy3 Then
            B_i(0) = Math.Abs(X - xx1)
            L_i(0) = Math.Abs(yy1 - Y)
            Z_i(0) = F.z(MyN) - Z
            direction(0) = 1
            B_i(1) = Math.Abs(X - xx4)
            L_i(1) = Math.Abs(yy4 - Y)
            Z_i(1) = F.z(MyN) - Z
            direction(1) = -1
            B_i(2) = Math.Abs(X - xx2)
            L_i(2) = Math.Abs(yy2 - Y)
            Z_i(2) = F.z(MyN) - Z
            direction(2) = 1
            B_i(3) = Math.Abs(X - xx3)
            L_i(3) = Math.Abs(yy3 - Y)
            Z_i(3) = F.z(MyN) - Z
            direction(3) = -1
        ElseIf X < xx2 And Y < yy1 Then
            B_i(0) = Math.Abs(X - xx4)
            L_i(0) = Math.Abs(yy4 - Y)
            Z_i(0) = F.z(MyN) - Z
            direction(0) = 1
            B_i(1) = Math.Abs(X - xx3)
            L_i(1) = Math.Abs(yy3 - Y)
            Z_i(1) = F.z(MyN) - Z
            direction(1) = -1
            B_i(2) = Math.Abs(X - xx1)
            L_i(2) = Math.Abs(yy1 - Y)
            Z_i(2) = F.z(MyN) - Z
            direction(2) = -1
            B_i(3) = Math.Abs(X - xx2)
            L_i(3) = Math.Abs(yy2 - Y)
            Z_i(3) = F.z(MyN) - Z
            direction(3) = 1
        ElseIf X < xx2 And Y > yy1 And Y < yy3 Then
            B_i(0) = Math.Abs(X - xx1)
            L_i(0) = Math.Abs(yy1 - Y)
            Z_i(0) = F.z(MyN) - Z
            direction(0) = 1
            B_i(1) = Math.Abs(X - xx2)
            L_i(1) = Math.Abs(yy2 - Y)
            Z_i(1) = F.z(MyN) - Z
            direction(1) = -1
            B_i(2) = Math.Abs(X - xx4)
            L_i(2) = Math.Abs(yy4 - Y)
            Z_i(2) = F.z(MyN) - Z
            direction(2) = 1
            B_i(3) = Math.Abs(X - xx3)
            L_i(3) = Math.Abs(yy3 - Y)
            Z_i(3) = F.z(MyN) - Z
            direction(3) = -1
        ElseIf X < xx2 And Y > yy3 Then
            B_i(0) = Math.Abs(X - xx1)
            L_i(0) = Math.Abs(yy1 - Y)
            Z_i(0) = F.z(MyN) - Z
            direction(0) = 1
            B_i(1) = Math.Abs(X - xx4)
            L_i(1) = Math.Abs(yy4 - Y)
            Z_i(1) = F.z(MyN) - Z
            direction(1) = -1
            B_i(2) = Math.Abs(X - xx2)
            L_i(2) = Math.Abs(yy2 - Y)
            Z_i(2) = F.z(MyN) - Z
            direction(2) = -1
            B_i(3) = Math.Abs(X - xx3)
            L_i(3) = Math.Abs(yy3 - Y)
            Z_i(3) = F.z(MyN) - Z
            direction(3) = 1
        ElseIf X >= xx2 And X <= xx1 And Y >= yy1 And Y <= yy4 Then
            ' For a point inside the outline the four rectangles tile the footing, so all are
            ' added; at the centre of a 2 by 2 footing each is 1 by 1.
            B_i(0) = Math.Abs(X - xx1)
            L_i(0) = Math.Abs(yy1 - Y)
            Z_i(0) = F.z(MyN) - Z
            direction(0) = 1
            B_i(1) = Math.Abs(X - xx2)
            L_i(1) = Math.Abs(yy2 - Y)
            Z_i(1) = F.z(MyN) - Z
            direction(1) = 1
            B_i(2) = Math.Abs(X - xx3)
            L_i(2) = Math.Abs(yy3 - Y)
            Z_i(2) = F.z(MyN) - Z
            direction(2) = 1
            B_i(3) = Math.Abs(X - xx4)
            L_i(3) = Math.Abs(yy4 - Y)
            Z_i(3) = F.z(MyN) - Z
            direction(3) = 1
        Else
        End If

        ' Z_i holds depth below the footing base; contributions are accumulated into the
        ' function's return value, and an exception leaves the running sum unchanged.
        For i = 0 To n
            Try
                If Z_i(n) >= 0 Then
                    qX_Footing_Rect_AtXYZ += direction(i) * qX_Rectangular_Surface_AtCorner(L_i(i), B_i(i), P1, Z_i(i))
                End If
            Catch ex As Exception
                qX_Footing_Rect_AtXYZ = qX_Footing_Rect_AtXYZ
            End Try

        Next i
    End Function
    ''' <summary>
    ''' Corner value for a uniformly loaded rectangle b by L at depth z: q·(atan(L·b/(z·R)) −
    ''' L·b·z/(R·s²))/(2π), with R the corner-to-point distance and s using L. Example: b = L = z =
    ''' 1 gives (0.524 − 0.289)/(2π) ≈ 0.037·q.
    ''' </summary>
    Public Function qX_Rectangular_Surface_AtCorner(ByRef b As Double, ByRef L As Double, ByRef q As Double, ByRef z As Double) As Double
        Dim ux As Double
        Dim s As Double, r As Double, AR As Double
        ' s uses L and r uses b, so swapping the two arguments changes the second term.
        s = Sqrt(L ^ 2 + z ^ 2)
        r = Sqrt(b ^ 2 + z ^ 2)
        AR = Sqrt(L ^ 2 + b ^ 2 + z ^ 2)

        Dim uz As Double
        Try
            ' At z = 0 with positive sides the first term becomes atan(infinity) = π/2, giving
            ' q/4; floating-point division does not throw, so the Catch is reached only by other
            ' exceptions.
            uz = q * (Atan((L * b) / (z * AR)) - (((L * b) * z) / (AR * (s ^ 2)))) / (2 * PI)
        Catch ex As Exception
            uz = 0.0#
        End Try
        ux = uz

        Return ux
    End Function
    ''' <summary>
    ''' Re-seats a surface footing on the ground at its x for every stage using the first wall;
    ''' non-surface footings are left unchanged. F.z must have at least as many stages as ST.
    ''' </summary>
    Public Sub AdjustFootingLevel(ByRef F As Footing, ByRef ST() As stage, ByRef MyW() As Wall)
        Dim i As Integer, n As Integer
        n = ST.GetUpperBound(0)
        For i = 0 To n
            If F.IsSurface Then F.z(i) = Y_Surface(i, F.x, ST(i), MyW(0))
        Next
    End Sub
    ''' <summary>
    ''' Shifts the footing by DX in x and by DZ in the elevation of every stage; y is not changed.
    ''' </summary>
    Public Sub Move_Footing(ByRef F As Footing, ByRef DX As Double, ByRef DZ As Double)
        Dim i As Integer
        Dim n As Integer
        n = F.z.GetUpperBound(0)
        F.x += DX
        For i = 0 To n
            F.z(i) += DZ
        Next
    End Sub
    ''' <summary>
    ''' Removes footing n from the array, shifting later footings down one place with full copies of
    ''' their stage arrays. Removing the only footing leaves the array Nothing, which callers such
    ''' as Calculate_SZ_Footings_AtPoint and Footings_RecheckStages test for.
    ''' </summary>
    Public Sub EraseFooting(ByRef F() As Footing, ByVal n As Integer, ByRef ST() As stage, ByRef MyW As Wall, ByRef MyN As Integer)
        Dim i As Integer, J As Integer
        J = F.GetUpperBound(0)
        ' Deleting the last entry needs no copying, only shrinking.
        If n = J And J > 0 Then
            ReDim Preserve F(J - 1)
        ElseIf n = J And J = 0 Then
            F = Nothing
        Else
            ' Example: four footings (0..3) with n = 1 copy 2 to 1 and 3 to 2, then shrink to
            ' 0..2.
            For i = n To J - 1
                CopyFooting_to_Footing(F(i + 1), F(i))
            Next i
            ReDim Preserve F(J - 1)
        End If
    End Sub
    ''' <summary>
    ''' Copies every per-stage value of stage i1 into stage i2; a surface footing then gets its
    ''' elevation recomputed for stage i2's ground rather than keeping i1's.
    ''' </summary>
    Public Sub CopyStageForFooting(ByRef FT As Footing, ByVal i1 As Integer, ByVal i2 As Integer, ByRef ST() As stage, ByRef MyW As Wall)
        FT.IsActive(i2) = FT.IsActive(i1)
        FT.AverageLoad(i2) = FT.AverageLoad(i1)
        FT.Mx(i2) = FT.Mx(i1)
        FT.My(i2) = FT.My(i1)
        FT.P(i2) = FT.P(i1)
        FT.TreatAsPointLoad(i2) = FT.TreatAsPointLoad(i1)
        FT.Vx(i2) = FT.Vx(i1)
        FT.Vy(i2) = FT.Vy(i1)
        FT.z(i2) = FT.z(i1)
        ' ST(i2) must exist for surface footings, since the ground level is read from that stage.
        If FT.IsSurface Then FT.z(i2) = Y_Surface(i2, FT.x, ST(i2), MyW)
    End Sub
    ''' <summary>
    ''' Same copy as the stage-array overload, but a surface footing's ground level comes from the
    ''' design section via Y_SurfaceGeneral.
    ''' </summary>
    Public Sub CopyStageForFooting(ByRef FT As Footing, ByVal i1 As Integer, ByVal i2 As Integer, ByRef DS As DesignSection)
        FT.IsActive(i2) = FT.IsActive(i1)
        FT.AverageLoad(i2) = FT.AverageLoad(i1)
        FT.Mx(i2) = FT.Mx(i1)
        FT.My(i2) = FT.My(i1)
        FT.P(i2) = FT.P(i1)
        FT.TreatAsPointLoad(i2) = FT.TreatAsPointLoad(i1)
        FT.Vx(i2) = FT.Vx(i1)
        FT.Vy(i2) = FT.Vy(i1)
        FT.z(i2) = FT.z(i1)
        If FT.IsSurface Then FT.z(i2) = Y_SurfaceGeneral(i2, FT.x, DS)
    End Sub
    ''' <summary>
    ''' Makes F2 a deep copy of F1 with stage arrays sized to F1.IsActive.
    ''' </summary>
    Public Sub CopyFooting_to_Footing(ByRef F1 As Footing, ByRef F2 As Footing)
        Dim N As Integer
        N = F1.IsActive.GetUpperBound(0)
        ' Structure assignment copies the scalar fields, but the array fields still refer to F1's
        ' arrays until they are replaced below.
        F2 = F1
        ' ReDim gives F2 its own arrays, so later edits to one footing's stages do not change the
        ' other.
        ReDim F2.IsActive(N)
        ReDim F2.z(N)
        ReDim F2.Mx(N)
        ReDim F2.My(N)
        ReDim F2.P(N)
        ReDim F2.Vx(N)
        ReDim F2.Vy(N)
        ReDim F2.TreatAsPointLoad(N)
        ReDim F2.AverageLoad(N)

        Dim i As Integer

        For i = 0 To N
            F2.IsActive(i) = F1.IsActive(i)
            F2.z(i) = F1.z(i)
            F2.Mx(i) = F1.Mx(i)
            F2.My(i) = F1.My(i)
            F2.P(i) = F1.P(i)
            F2.Vx(i) = F1.Vx(i)
            F2.Vy(i) = F1.Vy(i)
            F2.TreatAsPointLoad(i) = F1.TreatAsPointLoad(i)
            F2.AverageLoad(i) = F1.AverageLoad(i)
        Next
    End Sub
    ''' <summary>
    ''' Grows the stage arrays to upper bound n and fills stage n from stage n − 1, so n is expected
    ''' to be one past the current last stage, e.g. 5 for arrays 0..4.
    ''' </summary>
    Public Sub Add_Stage_For_Footing(ByRef F2 As Footing, ByRef n As Integer, ByRef ST() As stage, ByRef MyW As Wall)
        'Inserts a stage for a specific foundation surface
        ReDim Preserve F2.IsActive(n)
        ReDim Preserve F2.z(n)
        ReDim Preserve F2.Mx(n)
        ReDim Preserve F2.My(n)
        ReDim Preserve F2.P(n)
        ReDim Preserve F2.Vx(n)
        ReDim Preserve F2.Vy(n)
        ReDim Preserve F2.TreatAsPointLoad(n)
        ReDim Preserve F2.AverageLoad(n)
        ' The new stage starts as a copy of the previous one, with a surface footing re-seated on
        ' stage n's ground.
        CopyStageForFooting(F2, n - 1, n, ST, MyW)
    End Sub
    ''' <summary>
    ''' Removes stage n by shifting each later stage down one place and shrinking all arrays by one.
    ''' Example: stages 0..4 with n = 1 copy 2→1, 3→2, 4→3 and end at 0..3.
    ''' </summary>
    Public Sub Erase_Stage_For_Footing(ByRef F2 As Footing, ByRef n As Integer, ByRef ST() As stage, ByRef MyW As Wall)
        'Erases a stage for a specific foundation surface
        Dim i As Integer, J As Integer
        J = F2.P.GetUpperBound(0)
        ' When n is already the last stage nothing is shifted; the shrink alone drops it.
        If J > n Then
            For i = n To J - 1
                CopyStageForFooting(F2, i + 1, i, ST, MyW)
            Next
        End If

        ' The P array's bound decides the new size for all nine arrays, which relies on them all
        ' being the same length.
        ReDim Preserve F2.IsActive(J - 1)
        ReDim Preserve F2.z(J - 1)
        ReDim Preserve F2.Mx(J - 1)
        ReDim Preserve F2.My(J - 1)
        ReDim Preserve F2.P(J - 1)
        ReDim Preserve F2.Vx(J - 1)
        ReDim Preserve F2.Vy(J - 1)
        ReDim Preserve F2.TreatAsPointLoad(J - 1)
        ReDim Preserve F2.AverageLoad(J - 1)
    End Sub
    ''' <summary>
    ''' Grows the stage arrays by one and shifts stages above n up, so the new stage at n + 1 starts
    ''' as a copy of stage n.
    ''' </summary>
    Public Sub Insert_Stage_For_Footing(ByRef F2 As Footing, ByRef n As Integer, ByRef ST() As stage, ByRef MyW As Wall)
        'Inserts a stage for a specific foundation surface
        Dim i As Integer, J As Integer
        J = F2.P.GetUpperBound(0)
        J = J + 1
        ReDim Preserve F2.IsActive(J)
        ReDim Preserve F2.z(J)
        ReDim Preserve F2.Mx(J)
        ReDim Preserve F2.My(J)
        ReDim Preserve F2.P(J)
        ReDim Preserve F2.Vx(J)
        ReDim Preserve F2.Vy(J)
        ReDim Preserve F2.TreatAsPointLoad(J)
        ReDim Preserve F2.AverageLoad(J)
        ' Copying runs from the top down so no stage is overwritten before it has been moved; with
        ' stages 0..3 and n = 1 the order is 3→4, 2→3, 1→2.
        For i = J To n + 1 Step -1
            CopyStageForFooting(F2, i - 1, i, ST, MyW)
        Next

    End Sub
    ''' <summary>
    ''' Resizes all nine stage arrays to upper bound n, keeping existing values; new entries start
    ''' as zero or False.
    ''' </summary>
    Public Sub Define_FootingNstages(ByRef F2 As Footing, ByVal n As Integer)
        ReDim Preserve F2.IsActive(n)
        ReDim Preserve F2.z(n)
        ReDim Preserve F2.Mx(n)
        ReDim Preserve F2.My(n)
        ReDim Preserve F2.P(n)
        ReDim Preserve F2.Vx(n)
        ReDim Preserve F2.Vy(n)
        ReDim Preserve F2.TreatAsPointLoad(n)
        ReDim Preserve F2.AverageLoad(n)
    End Sub
    ''' <summary>
    ''' Appends the footing to e as text: a name line, a line with the stage count and flags and
    ''' position, a line of sizes and mesh settings, a THETA line, a WallIndex line for MyVER ≥
    ''' 6.01, then one line per stage. StringToFooting reads the same layout back.
    ''' </summary>
    Public Sub FootingToString(ByRef e As String, ByRef F As Footing, ByRef DIVS As String, ByRef MyVER As Double)
        Dim i As Integer, n As Integer
        n = F.z.GetUpperBound(0)
        e &= F.Name & vbNewLine

        ' The first field is the upper stage index, not the count, and StringToFooting sizes the
        ' stage arrays from it.
        e &= n & DIVS & F.IsSurface & DIVS & F.IsCircular & DIVS & F.IsRectangular & DIVS & F.x & DIVS & F.y & vbNewLine
        e &= F.Bx & DIVS & F.By & DIVS & F.Dx & DIVS & F.Dy & DIVS & F.Dyw & DIVS & F.nMin & DIVS & F.L & DIVS & F.T & vbNewLine
        e &= F.THETA & vbNewLine
        ' The version gate must match the one in StringToFooting, or the stage lines would be read
        ' out of step.
        If MyVER >= 6.01 Then
            e &= F.WallIndex & vbNewLine
        End If
        ' Stage fields in order: AverageLoad, IsActive, TreatAsPointLoad, z, P, Vx, Vy, Mx, My.
        For i = 0 To n
            'print IsActive
            e &= F.AverageLoad(i) & DIVS & F.IsActive(i) & DIVS & F.TreatAsPointLoad(i)
            e &= DIVS & F.z(i) & DIVS & F.P(i) & DIVS & F.Vx(i) & DIVS & F.Vy(i) & DIVS & F.Mx(i) & DIVS & F.My(i) & vbNewLine
        Next

    End Sub
    ''' <summary>
    ''' Parses one footing starting at index n11 of e and returns the index just past its last line,
    ''' so several footings can be read in sequence. Each field is read up to its delimiter and the
    ''' cursor advanced by the field length plus the delimiter length.
    ''' </summary>
    Public Function StringToFooting(ByRef e As String, ByRef F As Footing, ByVal n11 As Integer, ByVal MyVER As Double, ByRef DIVS As String) As Integer
        Dim a As String

        Dim n As Integer, i As Integer
        n = e.Length - 1
        Dim NF As Integer
        'inputs
        i = n11

        ' After the name the cursor advances by its length plus 2 for the line break: name "F1" at
        ' index 0 moves the cursor to 4.
        F.Name = GetTextToChar(e, i, n, vbNewLine, True)
        a = F.Name.ToString
        ' The +1 steps assume DIVS is a single character, and the +2 steps assume a two-character
        ' line break.
        i = i + a.Length + 2
        a = GetTextToChar(e, i, n, DIVS, True)
        NF = CInt(a)
        i = i + a.Length + 1
        a = GetTextToChar(e, i, n, DIVS, True)
        F.IsSurface = CType(a.ToString, Boolean)
        i = i + a.Length + 1
        a = GetTextToChar(e, i, n, DIVS, True)
        F.IsCircular = CType(a.ToString, Boolean)
        i = i + a.Length + 1
        a = GetTextToChar(e, i, n, DIVS, True)
        F.IsRectangular = CType(a.ToString, Boolean)
        i = i + a.Length + 1
        a = GetTextToChar(e, i, n, DIVS, True)
        F.x = CType(a.ToString, Double)
        i = i + a.Length + 1
        a = GetTextToChar(e, i, n, vbNewLine, True)
        F.y = CType(a.ToString, Double)
        i = i + a.Length + 2
        a = GetTextToChar(e, i, n, DIVS, True)
        F.Bx = CType(a.ToString, Double)
        i = i + a.Length + 1
        a = GetTextToChar(e, i, n, DIVS, True)
        F.By = CType(a.ToString, Double)
        i = i + a.Length + 1
        a = GetTextToChar(e, i, n, DIVS, True)
        F.Dx = CType(a.ToString, Double)
        i = i + a.Length + 1
        a = GetTextToChar(e, i, n, DIVS, True)
        F.Dy = CType(a.ToString, Double)
        i = i + a.Length + 1
        a = GetTextToChar(e, i, n, DIVS, True)
        F.Dyw = CType(a.ToString, Double)
        i = i + a.Length + 1
        a = GetTextToChar(e, i, n, DIVS, True)
        F.nMin = CType(a.ToString, Double)
        i = i + a.Length + 1
        a = GetTextToChar(e, i, n, DIVS, True)
        F.L = CType(a.ToString, Double)
        i = i + a.Length + 1
        a = GetTextToChar(e, i, n, vbNewLine, True)
        F.T = CType(a.ToString, Double)
        i = i + a.Length + 2


        ' THETA is read only for version 5.14 or later and WallIndex for 6.01 or later; older text
        ' leaves both at their previous values in F.
        If MyVER >= 5.14 Then
            a = GetTextToChar(e, i, n, vbNewLine, True)
            F.THETA = CType(a.ToString, Double)
            i = i + a.Length + 2
        End If
        If MyVER >= 6.01 Then
            a = GetTextToChar(e, i, n, vbNewLine, True)
            F.WallIndex = CType(a.ToString, Integer)
            i = i + a.Length + 2
        End If

        Dim d As Integer
        ' The stage arrays are resized without keeping old data, to upper index NF as written by
        ' FootingToString.
        Footing_RedimStages(F, NF, False)
        For d = 0 To NF
            a = GetTextToChar(e, i, n, DIVS, True)
            F.AverageLoad(d) = CType(a.ToString, Boolean)
            i = i + a.Length + 1
            a = GetTextToChar(e, i, n, DIVS, True)
            F.IsActive(d) = CType(a.ToString, Boolean)
            i = i + a.Length + 1
            a = GetTextToChar(e, i, n, DIVS, True)
            F.TreatAsPointLoad(d) = CType(a.ToString, Boolean)
            i = i + a.Length + 1
            a = GetTextToChar(e, i, n, DIVS, True)
            F.z(d) = CType(a.ToString, Double)
            i = i + a.Length + 1
            a = GetTextToChar(e, i, n, DIVS, True)
            F.P(d) = CType(a.ToString, Double)
            i = i + a.Length + 1
            a = GetTextToChar(e, i, n, DIVS, True)
            F.Vx(d) = CType(a.ToString, Double)
            i = i + a.Length + 1
            a = GetTextToChar(e, i, n, DIVS, True)
            F.Vy(d) = CType(a.ToString, Double)
            i = i + a.Length + 1
            a = GetTextToChar(e, i, n, DIVS, True)
            F.Mx(d) = CType(a.ToString, Double)
            i = i + a.Length + 1
            a = GetTextToChar(e, i, n, vbNewLine, True)
            F.My(d) = CType(a.ToString, Double)
            i = i + a.Length + 2

        Next
        ' The returned position is where the next record begins.
        Return i
    End Function
    ''' <summary>
    ''' Prints a footing's summary and a per-stage table (stage number, elevation, active,
    ''' point-load flag, averaging flag, load) at MyXo, MyYo on the print page, and returns the y
    ''' just below the table.
    ''' </summary>
    Public Function PrintFootingTable(ByVal MyF As Footing, ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs) As Integer
        Dim j As Integer, i As Integer, X As Integer, VEC1 As PointF, VEC2 As PointF, ITEMSIZE_X As Integer
        Dim N As Integer = MyF.IsActive.GetUpperBound(0)

        VEC1 = New PointF
        VEC2 = New PointF

        'find maximum array strig length;
        Dim newsize As Integer = 14, NewString As String
        Dim MyY As Double
        Dim MyX As Double
        MyY = MyYo
        MyX = MyXo
        Dim MyFont As Font
        MyFont = New Font("Arial", newsize, FontStyle.Bold)

        Dim MyPen As New Pen(Color.Black)
        Dim MyBrush As New System.Drawing.SolidBrush(Color.Black)
        Dim MyRectangle As Rectangle
        Dim XFR As Double, YFR As Single, XFR2 As Double
        Dim YFR2 As Double
        Dim BoxWidth As Single
        Dim BoxHeight As Single
        Dim N1 As Single
        Dim N2 As Single, N3 As Single, N4 As Single
        Dim B As Integer, k As Integer, M As Integer
        Dim MyBrush2 As New System.Drawing.SolidBrush(Color.Black)
        Dim POINT_ARRAY(,) As String
        Dim a As Integer
        Dim i1 As Integer, floor1 As Integer
        Dim YY2 As Single
        Dim ARRX(7) As Integer

        YY2 = CType(MyY, Single)
        floor1 = CType(MyX, Integer)

        'assign default sizes to different strings
        'first, size 
        M = N

        ' Column index 0 is left empty; columns 1..6 hold the six table columns, rows 0 and 1 the
        ' two header lines, and rows 2..N + 2 one line per stage.
        ReDim POINT_ARRAY(6, M + 2)

        POINT_ARRAY(1, 0) = "Stage"
        POINT_ARRAY(2, 0) = "Elev."
        POINT_ARRAY(3, 0) = "Is"
        POINT_ARRAY(4, 0) = "Treat As"
        POINT_ARRAY(5, 0) = "Average"
        POINT_ARRAY(6, 0) = "Load"

        POINT_ARRAY(1, 1) = "Number"
        POINT_ARRAY(2, 0) = "Elev."
        POINT_ARRAY(3, 1) = "Active"
        POINT_ARRAY(4, 1) = "Pnt. Load"
        POINT_ARRAY(5, 1) = "Over Y"


        ' Width is 5 px per header character plus 15, so "Stage" and "Elev." each get 40 px;
        ' columns 3 to 6 are fixed at 60.
        ARRX(1) = CInt(POINT_ARRAY(1, 0).Length * 5 + 15)
        ARRX(2) = CInt(POINT_ARRAY(2, 0).Length * 5 + 15)

        Dim my_unitl As String
        ' The unit labels follow the first design section's unit system: 1 gives ft and kips, 2
        ' gives m and kN.
        Select Case DesignSections(0).MyInfo.UnitSystem
            Case 1
                my_unitl = " ft"
                POINT_ARRAY(2, 1) = " ft "
                POINT_ARRAY(6, 1) = " kips "
            Case 2
                my_unitl = " m"
                POINT_ARRAY(2, 1) = " m "
                POINT_ARRAY(6, 1) = " kN "

        End Select

        ' Row i + 2 holds stage i; the load is rounded to three decimals.
        For i = 0 To N
            POINT_ARRAY(1, i + 2) = CType(i, String)
            POINT_ARRAY(2, i + 2) = CType(MyF.z(i), String)
            POINT_ARRAY(3, i + 2) = MyF.IsActive(i).ToString
            POINT_ARRAY(4, i + 2) = MyF.TreatAsPointLoad(i).ToString
            POINT_ARRAY(5, i + 2) = MyF.AverageLoad(i).ToString
            POINT_ARRAY(6, i + 2) = CType(Math.Round(MyF.P(i), 3), String)
        Next i

        For j = 3 To 6
            ARRX(j) = 60
        Next j

        'write the table header and define a box----------------------------------
        MyFont = New Font("Arial", 10, FontStyle.Bold)
        X = CType(MyXo, Integer)
        ev.Graphics.DrawString(MyF.Name, MyFont, MyBrush, X, CType(MyY, Single))

        MyY = CType(MyY + 15, Single)
        MyFont = New Font("Arial", 10, FontStyle.Regular)
        Dim ss4 As String
        ss4 = "x= " & Math.Round(MyF.x, 3) & my_unitl & ", y= " & Math.Round(MyF.y, 3) & my_unitl
        ss4 &= ", Widths Bx= " & Math.Round(MyF.Bx, 3) & my_unitl & " By= " & Math.Round(MyF.By, 3) & my_unitl & ", Thick T= " & Math.Round(MyF.T, 3) & my_unitl
        ss4 &= ", Col. L= " & Math.Round(MyF.L, 3) & my_unitl & vbNewLine
        ss4 &= "Descretization Parameters: Dx= " & Math.Round(MyF.Dx, 3) & my_unitl & ", Dy= " & Math.Round(MyF.Dy, 3) & my_unitl & ", Dyw= " & Math.Round(MyF.Dyw, 3) & my_unitl & ", nMin= " & MyF.nMin

        ev.Graphics.DrawString(ss4, MyFont, MyBrush, X, CType(MyY, Single))
        MyY = CType(MyY + 35, Single)

        'get scale
        N1 = CType(MyX, Single)
        floor1 = CType(MyX, Integer)
        ARRX(0) = 0
        ' Each column starts where the previous one ended, since floor1 adds the previous width
        ' with ARRX(0) = 0: column 3 starts 80 px right of MyX.
        For i = 1 To 6
            N2 = CType(ARRX(i), Single)
            N3 = CType(40, Single)
            floor1 = floor1 + ARRX(i - 1)
            N1 = CType(floor1, Single)
            N4 = CType(MyY, Single)
            ev.Graphics.DrawRectangle(MyPen, N1, N4, N2, N3)
            MyFont = New Font("Times New Roman", 8, FontStyle.Italic)
            ' Header text is centred approximately at 2.5 px per character, body text at 3 px.
            X = CType(N1 + N2 / 2 - POINT_ARRAY(i, 0).Length * 2.5, Integer)
            ev.Graphics.DrawString(POINT_ARRAY(i, 0), MyFont, MyBrush, CType(X, Single), CType(MyY + 10, Single))
            MyFont = New Font("Times New Roman", 8, FontStyle.Regular)
            X = CType(N1 + N2 / 2 - POINT_ARRAY(i, 1).Length * 2.5, Integer)
            ev.Graphics.DrawString(POINT_ARRAY(i, 1), MyFont, MyBrush, CType(X, Single), CType(MyY + 25, Single))
            For k = 2 To N + 2
                ' Header boxes are 40 px tall and each stage row 20 px, so stage k − 2 starts 40 +
                ' 20·(k − 2) px below the header top.
                YFR = CType(N4 + N3 + 20 * (k - 2), Single)
                ev.Graphics.DrawRectangle(MyPen, N1, YFR, N2, 20)
                X = CType(N1 + N2 / 2 - POINT_ARRAY(i, k).Length * 3, Integer)
                ev.Graphics.DrawString(POINT_ARRAY(i, k), MyFont, MyBrush, CType(X, Single), CType(YFR + 5, Single))
            Next k
        Next i

        ' The return value is 40 px below the top of the last row, leaving a gap for whatever the
        ' caller prints next.
        Return CType(YFR + 40, Integer)
    End Function
    ''' <summary>
    ''' Prints every footing in the array through Draw_FootingP, without the wall-side filter used
    ''' by Draw_Footings.
    ''' </summary>
    Public Sub Draw_FootingsP(ByRef target As System.Drawing.Printing.PrintPageEventArgs, ByRef FF() As Footing, ByRef MyN As Integer, ByRef MyG As GraphSetting, ByVal Xo As Double, ByVal Yo As Double, ByRef MyI As ProjectInformation, ByRef MyWidth As Integer, ByRef MyHeight As Integer)
        Dim i As Integer

        For i = 0 To FF.GetUpperBound(0)
            Call Draw_FootingP(target, FF(i), MyG, MyN, Xo, Yo, MyI, MyWidth, MyHeight)
        Next i
    End Sub
    ''' <summary>
    ''' Print version of the section drawing, with optional automatic scaling to the page; like
    ''' Draw_Footing it draws only when MyG.ReverseY is set.
    ''' </summary>
    Public Sub Draw_FootingP(ByRef target As System.Drawing.Printing.PrintPageEventArgs, ByRef F As Footing, ByRef MyG As GraphSetting, ByVal MyN As Integer, ByVal Xo As Double, ByVal Yo As Double, ByRef MyI As ProjectInformation, ByRef MyWidth As Integer, ByRef MyHeight As Integer)
        Dim g As Graphics = target.Graphics
        'Pens and font
        Dim MyPen As New Pen(Color.Black)
        MyPen.Width = 1.0#

        Dim d As Integer, Y1 As Integer, X1 As Integer, Y2 As Integer, X2 As Integer, XL As Integer, Y3 As Integer
        Dim SL As Integer 'side length
        Dim MyFont As New Font("Arial", 8, FontStyle.Regular)
        Dim MyBrush As New Drawing.SolidBrush(Color.Black)
        Dim MyBrush2 As New Drawing.SolidBrush(Color.Black)
        Dim i As Integer
        Dim RX1 As Integer, RY1 As Integer, RX2 As Integer, RY2 As Integer 'used for regioning
        Dim SCL_X As Double, SCL_Y As Double
        'First Asign Scale

        SCL_X = MyG.ScaleX
        SCL_Y = MyG.ScaleY
        ' Auto scale fits the x and y ranges into the page less a 40 px and a 50 px margin: width
        ' 840 over a range of 20 gives 40 px per unit.
        If MyG.UseAutoScale Then
            SCL_X = CType(MyWidth - 40, Integer) / Math.Abs((MyG.Xmax - MyG.Xmin))
            SCL_Y = CType(MyHeight - 50, Integer) / Math.Abs((MyG.Ymax - MyG.Ymin))
        End If

        If MyG.ReverseY Then
            Y2 = CType(Yo + (MyG.Ymax - (F.z(MyN) + F.T)) * SCL_Y, Integer)
            X1 = CType(Xo + (F.x - F.Bx / 2.0# - MyG.Xmin) * SCL_X, Integer)
            Y1 = CType(Yo + (MyG.Ymax - F.z(MyN)) * SCL_Y, Integer)
            X2 = CType(Xo + (F.x + F.Bx / 2.0# - MyG.Xmin) * SCL_X, Integer)
            Dim d1 As Integer = CType(F.Bx * SCL_X, Integer)

            d1 = Max(d1, 5)
            d = Max(d, 5)
            Dim pColumn As Integer
            Dim lColumn As String 'load string
            ' The column width is fixed at 4 px here, unlike the screen version, which scales it
            ' with the footing.
            pColumn = 4
            Y3 = CType(Yo + (MyG.Ymax - (F.z(MyN) + F.T + F.L)) * SCL_Y, Integer)
            XL = CType(Xo + (F.x - MyG.Xmin) * SCL_X - pColumn / 2.0#, Integer)
            Dim YL As Integer = CType(F.L * SCL_Y, Integer)

            MyBrush.Color = Color.LightGray
            MyPen.DashStyle = DashStyle.Dash
            MyPen.Color = Color.Gray
            MyBrush2.Color = Color.LightGray


            Dim NewPath As New Drawing2D.GraphicsPath
            NewPath.AddLine(X1, Y2, X2, Y2)
            NewPath.AddLine(X2, Y2, X2, Y1)
            NewPath.AddLine(X2, Y1, X1, Y1)
            NewPath.CloseFigure()

            If F.IsActive(MyN) Then
                g.FillPath(MyBrush, NewPath)
                g.FillRectangle(MyBrush, XL, Y3, pColumn, YL)
                MyPen.DashStyle = DashStyle.Solid
                MyPen.Color = Color.Black
                MyBrush2.Color = Color.Red
            End If
            g.DrawPath(MyPen, NewPath)
            g.DrawRectangle(MyPen, XL, Y3, pColumn, YL)

            Dim s As String
            Try
                s = F.Name & " (3D)"
                g.DrawString(s, MyFont, MyBrush2, CType(XL - s.Length * 2, Single), CType(Y3 - 22, Single))
            Catch ex As Exception

            End Try

            Try
                s = F.P(MyN)
                If MyI.UnitSystem = 1 Then
                    s &= " k"
                ElseIf MyI.UnitSystem = 2 Then
                    s &= " kN"
                End If
                g.DrawString(s, MyFont, MyBrush2, CType(XL - s.Length * 2, Single), CType(Y3 - 12, Single))
            Catch ex As Exception

            End Try

        End If
    End Sub
    ''' <summary>
    ''' Converts all stored quantities with the factors in U: lengths by U.L, forces by U.F, moments
    ''' by U.M; nMin and THETA are not converted. When DoRound is set, values are rounded to U.rL,
    ''' U.rF and U.rM decimals.
    ''' </summary>
    Public Sub UnitConvert_Footing(ByRef F As Footing, ByVal U As ModMain.UnitConversion, ByVal DoRound As Boolean)
        F.Bx *= U.L
        F.By *= U.L
        F.Dx *= U.L
        F.Dy *= U.L
        F.Dyw *= U.L
        F.L *= U.L
        F.T *= U.L

        F.x *= U.L
        F.y *= U.L

        Dim i As Integer, N As Integer
        ' The stage count comes from IsActive, so every stage array must be at least that long.
        N = F.IsActive.GetUpperBound(0)

        For i = 0 To N
            F.z(i) *= U.L
            F.P(i) *= U.F
            F.Mx(i) *= U.M
            F.My(i) *= U.M
            F.Vx(i) *= U.F
            F.Vy(i) *= U.F
        Next

        ' Rounding happens after conversion, so the decimals apply to the new units.
        If DoRound Then
            F.Bx = Math.Round(F.Bx, U.rL)
            F.By = Math.Round(F.By, U.rL)

            F.Dx = Math.Round(F.Dx, U.rL)
            F.Dy = Math.Round(F.Dy, U.rL)
            F.Dyw = Math.Round(F.Dyw, U.rL)
            F.L = Math.Round(F.L, U.rL)
            F.T = Math.Round(F.T, U.rL)

            F.x = Math.Round(F.x, U.rL)
            F.y = Math.Round(F.y, U.rL)

            For i = 0 To N
                F.z(i) = Math.Round(F.z(i), U.rL)
                F.P(i) = Math.Round(F.P(i), U.rF)
                F.Mx(i) = Math.Round(F.Mx(i), U.rM)
                F.My(i) = Math.Round(F.My(i), U.rM)
                F.Vx(i) = Math.Round(F.Vx(i), U.rF)
                F.Vy(i) = Math.Round(F.Vy(i), U.rF)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Draws the footing in plan view: the rotated outline filled with Fcolor when active, a column
    ''' outline one tenth of the footing size, and optionally the name and the stage load. Plan y
    ''' increases upward on screen through MyYo + (Ymax − y)·SCLP.
    ''' </summary>
    Public Sub DrawPlan_Footing(ByRef g As Graphics, ByRef F As Footing, ByRef Fcolor As Color, ByRef MyN As Integer, ByRef MyG As GraphSetting, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef SCLP As Double, ByRef ShowLoads As Boolean, ByRef ShowName As Boolean, ByRef MyI As ProjectInformation)
        Dim PTX(3) As Integer, PTY(3) As Integer, i As Integer
        Dim PTX1(3) As Double, PTY1(3) As Double, RATIO As Double, MyFactor As Double
        Dim MySB As SolidBrush
        MySB = New SolidBrush(Fcolor)
        Dim myP As New Pen(Color.Black)

        'default factor
        RATIO = 10
        ' Inactive footings are outlined in gray dashes and not filled.
        If Not F.IsActive(MyN) Then myP.Color = Color.Gray : myP.DashStyle = DashStyle.Dash

        'footing
        PTX1(0) = F.x + F.Bx / 2
        PTX1(1) = F.x - F.Bx / 2
        PTX1(2) = PTX1(1)
        PTX1(3) = PTX1(0)
        PTY1(0) = F.y - F.By / 2
        PTY1(1) = PTY1(0)
        PTY1(2) = F.y + F.By / 2
        PTY1(3) = PTY1(2)

        ' Both the outline and the column are rotated about the footing centre by THETA before
        ' mapping to pixels.
        If Not F.THETA = 0 Then Rotate_CoordinatesMult(PTX1, PTY1, F.x, F.y, F.THETA * PI / 180.0#)
        Dim gPath As New Drawing2D.GraphicsPath

        ' Point 0 is mapped first so the loop can draw each edge from the previous point to the
        ' current one.
        i = 0
        PTX(i) = CType(MyXo + (PTX1(i) - MyG.Xmin) * SCLP, Integer)
        PTY(i) = CType(MyYo + (MyG.Ymax - PTY1(i)) * SCLP, Integer)
        For i = 1 To 3
            PTX(i) = CType(MyXo + (PTX1(i) - MyG.Xmin) * SCLP, Integer)
            PTY(i) = CType(MyYo + (MyG.Ymax - PTY1(i)) * SCLP, Integer)
            gPath.AddLine(PTX(i - 1), PTY(i - 1), PTX(i), PTY(i))
        Next i
        i = 3
        PTX(i) = CType(MyXo + (PTX1(i) - MyG.Xmin) * SCLP, Integer)
        PTY(i) = CType(MyYo + (MyG.Ymax - PTY1(i)) * SCLP, Integer)
        ' The closing edge from corner 3 back to corner 0 completes the outline.
        gPath.AddLine(PTX(i), PTY(i), PTX(0), PTY(0))
        If F.IsActive(MyN) Then g.FillPath(MySB, gPath)
        g.DrawPath(myP, gPath)

        'column
        gPath.Reset()
        ' RATIO = 10 makes the column outline a tenth of Bx by By.
        PTX1(0) = F.x + F.Bx / (2 * RATIO)
        PTX1(1) = F.x - F.Bx / (2 * RATIO)
        PTX1(2) = PTX1(1)
        PTX1(3) = PTX1(0)
        PTY1(0) = F.y - F.By / (2 * RATIO)
        PTY1(1) = PTY1(0)
        PTY1(2) = F.y + F.By / (2 * RATIO)
        PTY1(3) = PTY1(2)
        If Not F.THETA = 0 Then Rotate_CoordinatesMult(PTX1, PTY1, F.x, F.y, F.THETA * PI / 180.0#)
        i = 0
        PTX(i) = CType(MyXo + (PTX1(i) - MyG.Xmin) * SCLP, Integer)
        PTY(i) = CType(MyYo + (MyG.Ymax - PTY1(i)) * SCLP, Integer)
        For i = 1 To 3
            PTX(i) = CType(MyXo + (PTX1(i) - MyG.Xmin) * SCLP, Integer)
            PTY(i) = CType(MyYo + (MyG.Ymax - PTY1(i)) * SCLP, Integer)
            gPath.AddLine(PTX(i - 1), PTY(i - 1), PTX(i), PTY(i))
        Next i
        i = 3
        PTX(i) = CType(MyXo + (PTX1(i) - MyG.Xmin) * SCLP, Integer)
        PTY(i) = CType(MyYo + (MyG.Ymax - PTY1(i)) * SCLP, Integer)
        gPath.AddLine(PTX(i), PTY(i), PTX(0), PTY(0))
        g.DrawPath(myP, gPath)
        MySB.Color = Color.Red
        Dim s As String
        Dim MyFont As Font
        MyFont = New Font("Verdana", 10)
        If ShowName Then
            Dim XM As Integer
            Dim YM As Integer
            XM = CType(MyXo + (F.x - MyG.Xmin) * SCLP, Integer)
            YM = CType(MyYo + (MyG.Ymax - F.y) * SCLP - 25, Integer)
            If Not F.IsActive(MyN) Then MySB.Color = Color.Gray
            s = F.Name
            Dim msFont As SizeF
            msFont = g.MeasureString(s, MyFont)
            ' RATIO is reused here as half the measured text width, so the name is centred on the
            ' footing 25 px above its centre.
            RATIO = CType(msFont.Width / 2, Integer)
            If s = "" Then s = " "
            g.DrawString(s, MyFont, MySB, CType(XM - RATIO, Single), CType(YM, Single))
        End If

        ' The load label is drawn only for active footings, 15 px below the centre.
        If ShowLoads And F.IsActive(MyN) Then
            Dim XM As Integer
            Dim YM As Integer
            XM = CType(MyXo + (F.x - MyG.Xmin) * SCLP + 5, Integer)
            YM = CType(MyYo + (MyG.Ymax - F.y) * SCLP + 15, Integer)
            If Not F.IsActive(MyN) Then MySB.Color = Color.Gray
            s = "P= " & Math.Round(F.P(MyN), 2) & " " & MyI.UnitF

            Dim msFont As SizeF
            msFont = g.MeasureString(s, MyFont)
            RATIO = CType(msFont.Width / 2, Integer)
            g.DrawString(s, MyFont, MySB, CType(XM - RATIO, Single), CType(YM, Single))
        End If

    End Sub
    ''' <summary>
    ''' Plan hit test with inclusive edges on the unrotated Bx by By rectangle; THETA is not
    ''' applied.
    ''' </summary>
    Public Function DetectPlan_Footing(ByRef F As Footing, ByRef X As Double, ByRef Y As Double, ByRef MyN As Integer) As Boolean
        Dim ux As Boolean = False
        If X >= F.x - F.Bx / 2.0# And X <= F.x + F.Bx / 2 Then
            If Y <= F.y + F.By / 2.0# And Y >= F.y - F.By / 2.0# Then
                ux = True
            End If
        End If

        Return ux
    End Function

    ''' <summary>
    ''' Resizes all nine stage arrays to upper index nST1, keeping values when OptPreserve is True
    ''' and clearing them otherwise.
    ''' </summary>
    Public Sub Footing_RedimStages(ByRef F As Footing, ByRef nST1 As Integer, ByRef OptPreserve As Boolean)
        If OptPreserve = False Then
            ReDim F.IsActive(nST1)
            ReDim F.z(nST1)
            ReDim F.Mx(nST1)
            ReDim F.My(nST1)
            ReDim F.P(nST1)
            ReDim F.Vx(nST1)
            ReDim F.Vy(nST1)
            ReDim F.TreatAsPointLoad(nST1)
            ReDim F.AverageLoad(nST1)
        Else
            ReDim Preserve F.IsActive(nST1)
            ReDim Preserve F.z(nST1)
            ReDim Preserve F.Mx(nST1)
            ReDim Preserve F.My(nST1)
            ReDim Preserve F.P(nST1)
            ReDim Preserve F.Vx(nST1)
            ReDim Preserve F.Vy(nST1)
            ReDim Preserve F.TreatAsPointLoad(nST1)
            ReDim Preserve F.AverageLoad(nST1)
        End If
    End Sub
    ''' <summary>
    ''' Brings every footing's stage arrays to the largest stage count among the design sections:
    ''' extra stages are dropped, and missing stages are filled as copies of the footing's last
    ''' existing stage.
    ''' </summary>
    Public Sub Footings_RecheckStages(ByRef DS() As DesignSection, ByRef F() As Footing)
        If F Is Nothing Then Exit Sub
        'use this to recheck consistency of footing stages
        Dim i As Integer
        Dim nst1 As Integer = -1
        Dim n As Integer
        Dim N1 As Integer = -1
        Dim i1 As Integer

        ' The strict comparison picks the first section that reaches the largest stage index; that
        ' section supplies ground levels for re-seated surface footings.
        For i = 0 To DS.GetUpperBound(0)
            If nst1 < DS(i).Stages.GetUpperBound(0) Then
                N1 = i
                nst1 = DS(i).Stages.GetUpperBound(0)
            End If
        Next

        ' Example: sections with stage indices up to 4 and 6 give nst1 = 6, so a footing with
        ' stages 0..3 grows and stages 4..6 copy stage 3.
        For i = 0 To F.GetUpperBound(0)
            n = F(i).IsActive.GetUpperBound(0)
            If n > nst1 Then
                Footing_RedimStages(F(i), nst1, True)
            ElseIf n < nst1 Then
                Footing_RedimStages(F(i), nst1, True)
                ' Copies use the section-based overload, so surface footings get their level from
                ' section N1's ground for each new stage.
                For i1 = n + 1 To nst1
                    CopyStageForFooting(F(i), n, i1, DS(N1))
                Next
            End If
        Next

    End Sub
End Module
