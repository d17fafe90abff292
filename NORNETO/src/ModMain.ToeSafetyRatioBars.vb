' Renders a wall's stage results onto a Graphics surface. The outputs are a block of toe safety
' factors and two profiles handed to Draw_NewSinglePointGraph. There are also three coloured bar
' columns, coloured through interpolatedColor. The profile and bar routines map wall values to
' canvas pixels with the same two rules from a GraphSetting: x = Xo + (MyWW.X - Xmin) * ScaleX and
' y = Yo + (Ymax - EL) * ScaleY. The bar routines and the MyG-driven profile draw nothing unless
' ReverseY is set. The module-level Show_MinMax flag and the DrawResultsSettings entries control
' max labels and plot styles. Option Strict Off is relied on to turn rounded Doubles into strings
' and pixel Doubles into Integers.
Option Strict Off
Option Explicit On


Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraReports.UI
Imports NORNETO.MODprojectInfo
Imports NORNETO.ModMain
Imports NORNETO.MODexcel
Imports NORNETO.MODgraphs
Imports NORNETO.ModDrawText
Imports NORNETO.ModDrawElement
Imports NORNETO.ModCalculations
Imports NORNETO.MODmaterial
Imports NORNETO.ModLoads


Partial Module ModMain

    ''' <summary>
    ''' Writes one wall's toe safety results at (Xt, Yt) in one of two layouts: a two-column string
    ''' table handed to DrawTableGR, or plain text lines drawn one under another. MyN is read only
    ''' by the line layout. FontSize is ByVal, so changing it here never reaches the caller.
    ''' </summary>
    Public Sub Draw_ToeFS(ByRef g As System.Drawing.Graphics, ByRef MyST As Stage, ByRef MyW As Wall, ByRef MyN As Integer, ByVal FontSize As Integer, ByRef Xt As Integer, ByRef Yt As Integer, ByRef PrintInOldFormatB As Boolean, ByRef MyFont As System.Drawing.Font)
        Dim txtout As String
        Dim tmpstring As String
        Dim il As Integer
        Dim ilcnt As Integer
        Dim myx As Integer
        Dim myy As Integer
        Dim col As Integer
        Dim row As Integer
        Dim loc1 As Double
        Dim loc2 As Double
        Dim mybrushX As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim Nrow As Integer
        Dim ColCount As Integer
        Dim myTxt(,) As String
        Dim totalrows As Integer
        Dim RowTotal As Integer
        Dim Val As Double
        Dim Vfont As System.Drawing.Font
        ' In the line layout myy is the running baseline. It starts at Yt and moves down FontSize
        ' + 2 pixels after each drawn line.
        myy = Yt
        ColCount = 1
        Nrow = 1

        ' The empty Then branch means the table layout is used when PrintInOldFormatB is False.
        ' That path returns at the Exit Sub after DrawTableGR, so the code below the End If runs
        ' only for the line layout.
        If PrintInOldFormatB Then
        Else
            ' First of two passes: count the rows the table needs, so the array can be sized once.
            ' Every condition here must mirror the filling pass below. A row added to one pass but
            ' not the other either indexes past the array or leaves trailing Nothing cells.
            totalrows = 0
            If MyST.IsCalculated Then
                RowTotal = 0

                If MyST.UseConventional Then
                    '  Get Safety FS Bearing
                    If MyST.Use_FS_Embed Then
                        RowTotal = RowTotal + 1
                        ' Both branches add one row, because the filling pass writes either an FS
                        ' Embed row or, for WallType 7, an FS Bearing row.
                        If Not MyW.WallType = 7 Then
                            RowTotal = RowTotal + 1
                        Else
                            RowTotal = RowTotal + 1
                        End If

                        If MyST.Use_FS_PAS Then
                            RowTotal = RowTotal + 1
                        End If
                        If MyST.Use_FS_ROT Then
                            RowTotal = RowTotal + 1
                        End If

                        ' A failed toe always gets two "Fail" rows. Otherwise the two required-toe
                        ' rows appear only when ReqToe is zero or positive, so a negative ReqToe
                        ' adds no rows.
                        If MyST.HasFailed = True Then
                            mybrushX.Color = System.Drawing.Color.Red
                            RowTotal = RowTotal + 2

                        Else
                            If MyST.ReqToe >= 0 Then
                                RowTotal = RowTotal + 2
                            End If
                        End If
                    End If
                    ' One more row for the closing Note, written whenever UseConventional is set
                    ' inside the IsCalculated block.
                    If MyST.UseConventional Then RowTotal = RowTotal + 1
                Else
                End If
            End If
            ' The basal, hydraulic and spring rows are counted outside the IsCalculated test,
            ' exactly as they are filled below.
            If MyST.Calculate_BasalFS And MyST.FS_BasalIsCalculated Then
                RowTotal = RowTotal + 1
            End If
            If MyST.FShydIsCalculated Then
                RowTotal = RowTotal + 1
            End If
            If MyST.UseSprings And MyST.SpringIsCalculated Then
                RowTotal = RowTotal + 2
            End If
            ' ReDim takes upper bounds, so the table has RowTotal + 1 rows and slot 0 holds the
            ' uncounted header. Example: conventional with Use_FS_Embed, PAS on, ROT off, not
            ' failed, ReqToe = 2.5 counts 1+1+1+2+1 = 6. That gives rows 0..6: header, Min FS, FS
            ' Embed, FS pas., Req. toe, Toe El., Note.
            ReDim myTxt(1, RowTotal)
            ' RowTotal is reused as the write cursor. Each row is pre-incremented before its cells
            ' are set, so after the last row the cursor equals the counted upper bound.
            RowTotal = 0
            Dim FShySt As Double
            If MyST.IsCalculated Then
                ' The header is written only for a calculated stage. Otherwise slot 0 is left as
                ' Nothing while later rows may still be filled.
                myTxt(0, RowTotal) = "Wall Toe Safety: "
                myTxt(1, RowTotal) = MyW.Name
                If MyST.UseConventional Then
                    If MyST.Use_FS_Embed Then
                        RowTotal = RowTotal + 1
                        myTxt(0, RowTotal) = "Min FS= "
                        ' Round returns a Double that Option Strict Off converts to text for the
                        ' cell. Several value cells below also carry a trailing vbCrLf.
                        myTxt(1, RowTotal) = Round(MyST.ToeFS, 3)
                        RowTotal = RowTotal + 1
                        If Not MyW.WallType = 7 Then
                            myTxt(0, RowTotal) = "FS Embed= "
                            myTxt(1, RowTotal) = Round(MyST.ToeFSembed, 3) & vbCrLf
                        Else
                            myTxt(0, RowTotal) = "FS Bearing="
                            myTxt(1, RowTotal) = Round(MyST.FS_Bearing, 3) & vbCrLf
                        End If

                        If MyST.Use_FS_PAS Then
                            RowTotal = RowTotal + 1
                            myTxt(0, RowTotal) = "FS pas.="
                            myTxt(1, RowTotal) = Round(MyST.ToeFSpas, 3) & vbCrLf
                        End If
                        If MyST.Use_FS_ROT Then
                            RowTotal = RowTotal + 1
                            myTxt(0, RowTotal) = "FS Rot.= "
                            myTxt(1, RowTotal) = Round(MyST.ToeFSrot, 3) & vbCrLf
                        End If

                        If MyST.HasFailed = True Then
                            RowTotal = RowTotal + 1
                            myTxt(0, RowTotal) = "Req. toe FS=1:"
                            myTxt(1, RowTotal) = "Fail"
                            RowTotal = RowTotal + 1
                            myTxt(0, RowTotal) = "Toe El. FS=1:"
                            myTxt(1, RowTotal) = "Fail"
                        Else
                            If MyST.ReqToe >= 0 Then
                                RowTotal = RowTotal + 1
                                myTxt(0, RowTotal) = "Req. toe FS=1:"
                                myTxt(1, RowTotal) = Round(MyST.ReqToe, 3) & " " & MODprojectInfo.GeneralInfo.UnitL
                                RowTotal = RowTotal + 1
                                myTxt(0, RowTotal) = "Toe El. FS=1: "

                                ' The toe elevation starts from the lower of the last point of
                                ' SurfaceL and the first point of SurfaceR. That value is then
                                ' clamped between Top - L and Top. Example: surfaces at 10 and 8,
                                ' Top = 12, L = 20 gives min = 8, max(-8, 8) = 8, min(12, 8) = 8.
                                Val = Math.Min(MyST.SurfaceL(MyST.SurfaceL.GetUpperBound(0)).Y, MyST.SurfaceR(0).Y)
                                Val = Math.Max(MyW.Top - MyW.L, Val)
                                Val = Math.Min(MyW.Top, Val)
                                ' Continuing the example, ReqToe = 3 gives a cell of "5" plus the
                                ' project's length unit.
                                myTxt(1, RowTotal) = Round(Val - MyST.ReqToe, 3) & " " & MODprojectInfo.GeneralInfo.UnitL
                            End If
                        End If
                    End If
                    If MyST.UseConventional Then
                        RowTotal = RowTotal + 1
                        myTxt(0, RowTotal) = "Note:"
                        If MyST.HasFailed Then
                            myTxt(1, RowTotal) = "Toe has failed"
                        Else
                            myTxt(1, RowTotal) = "Toe FS >=1"
                        End If
                    End If
                End If
            End If
            ' The basal row needs both the Calculate_BasalFS request and the FS_BasalIsCalculated
            ' result flag, matching the counting pass.
            If MyST.Calculate_BasalFS And MyST.FS_BasalIsCalculated Then
                RowTotal = RowTotal + 1
                myTxt(0, RowTotal) = "FS Basal="
                myTxt(1, RowTotal) = Round(MyST.FS_BasalStability, 3) & vbCrLf
            End If
            If MyST.FShydIsCalculated Then
                RowTotal = RowTotal + 1
                myTxt(0, RowTotal) = "FS HYD= "
                myTxt(1, RowTotal) = Round(MyST.FShyd, 3) & vbCrLf

            End If
            ' Any exception while reading the spring results is swallowed. The two counted rows
            ' may then stay empty while the table is still drawn.
            Try
                If MyST.UseSprings And MyST.SpringIsCalculated Then

                    RowTotal = RowTotal + 1
                    myTxt(0, RowTotal) = "Passive Mob. FS= "
                    myTxt(1, RowTotal) = Round(MyST.ToeFS_Mob, 3)
                    RowTotal = RowTotal + 1
                    myTxt(0, RowTotal) = "Active Mob. FS= "
                    myTxt(1, RowTotal) = Round(MyST.FS_Active, 3)
                End If
            Catch ex As Exception

            End Try

            ' The font's Single size is converted to Integer for DrawTableGR, with VB rounding.
            ' Example: 8.5 becomes 8.
            FontSize = MyFont.Size
            ' Only strings reach DrawTableGR, and mybrushX is not passed. The red/black colouring
            ' used by the line layout therefore has no effect in this layout.
            Call DrawTableGR(g, True, 0, 1, 0, Xt, Yt, myTxt, False, "Toe FS Table", FontSize, 300, MyFont, MyFont, True, System.Drawing.Color.White)
            mybrushX.Dispose()
            Exit Sub
        End If

        ' The line layout needs both the module-level IsCalculated flag and the stage's own flag.
        ' Each line is drawn at (Xt, myy), and then myy advances.
        If IsCalculated And MyST.IsCalculated Then
            txtout = "Wall Toe Safety: " & MyW.Name
            g.DrawString(txtout, MyFont, mybrushX, Xt, myy)
            myy = myy + (FontSize + 2)


            If MyST.UseConventional Then

                If MyST.Use_FS_Embed Then
                    txtout = "Min FS= " & Round(MyST.ToeFS, 3)
                    ' Colour rule for every factor line: red when the value is below 1, black
                    ' otherwise. The brush keeps its colour between lines, so each line sets the
                    ' colour again before drawing.
                    If MyST.ToeFS < 1 Then mybrushX.Color = System.Drawing.Color.Red Else mybrushX.Color = System.Drawing.Color.Black
                    g.DrawString(txtout, MyFont, mybrushX, Xt, myy)
                    myy = myy + (FontSize + 2)
                    ' As in the table layout, WallType 7 shows the bearing factor in place of the
                    ' embedment factor.
                    If Not MyW.WallType = 7 Then
                        txtout = "FS Embed= " & Round(MyST.ToeFSembed, 3) & vbCrLf
                        If MyST.ToeFSembed < 1 Then mybrushX.Color = System.Drawing.Color.Red Else mybrushX.Color = System.Drawing.Color.Black
                    Else
                        txtout = "FS Bearing= " & Round(MyST.FS_Bearing, 3) & vbCrLf
                        If MyST.FS_Bearing < 1 Then mybrushX.Color = System.Drawing.Color.Red Else mybrushX.Color = System.Drawing.Color.Black
                    End If

                    g.DrawString(txtout, MyFont, mybrushX, Xt, myy)
                    myy = myy + (FontSize + 2)
                    If MyST.Use_FS_PAS Then
                        txtout = "FS pas.= " & Round(MyST.ToeFSpas, 3) & vbCrLf
                        If MyST.ToeFSpas < 1 Then mybrushX.Color = System.Drawing.Color.Red Else mybrushX.Color = System.Drawing.Color.Black
                        g.DrawString(txtout, MyFont, mybrushX, Xt, myy)
                        myy = myy + (FontSize + 2)
                    End If
                    If MyST.Use_FS_ROT Then
                        txtout = "FS Rot.= " & Round(MyST.ToeFSrot, 3) & vbCrLf
                        If MyST.ToeFSrot < 1 Then mybrushX.Color = System.Drawing.Color.Red Else mybrushX.Color = System.Drawing.Color.Black
                        g.DrawString(txtout, MyFont, mybrushX, Xt, myy)
                        myy = myy + (FontSize + 2)
                    End If

                    ' A failed toe draws both required-toe lines in red with "Fail" in place of
                    ' numbers. The else branch resets the brush to black because the previous line
                    ' may have left it red.
                    If MyST.HasFailed = True Then
                        mybrushX.Color = System.Drawing.Color.Red
                        txtout = "Req. toe FS=1:  Fail"
                        g.DrawString(txtout, MyFont, mybrushX, Xt, myy)
                        myy = myy + (FontSize + 2)
                        txtout = "Toe El. FS=1:  Fail"
                        g.DrawString(txtout, MyFont, mybrushX, Xt, myy)
                        myy = myy + (FontSize + 2)
                    Else
                        mybrushX.Color = System.Drawing.Color.Black
                        If MyST.ReqToe >= 0 Then
                            txtout = "Req. toe FS=1:  " & Round(MyST.ReqToe, 3) & " " & MODprojectInfo.GeneralInfo.UnitL
                            g.DrawString(txtout, MyFont, mybrushX, Xt, myy)
                            myy = myy + (FontSize + 2)
                            ' Unlike the table layout, this toe elevation comes from MyW.EL at
                            ' index iExc(MyN). Example: EL value 4.0 and ReqToe 1.5 prints 2.5
                            ' plus the length unit.
                            txtout = "Toe El. FS=1:  " & Round(MyW.EL(MyW.iExc(MyN)) - MyST.ReqToe, 3) & " " & MODprojectInfo.GeneralInfo.UnitL
                            g.DrawString(txtout, MyFont, mybrushX, Xt, myy)
                            myy = myy + (FontSize + 2)
                        Else
                            'No Req. FS
                        End If
                    End If


                End If
                ' Here the basal and hydraulic lines sit inside the UseConventional block. The
                ' table layout shows them regardless of that flag.
                If MyST.Calculate_BasalFS And MyST.FS_BasalIsCalculated Then
                    txtout = "FS Basal= " & Round(MyST.FS_BasalStability, 3) & vbCrLf
                    If MyST.FS_BasalStability < 1 Then mybrushX.Color = System.Drawing.Color.Red Else mybrushX.Color = System.Drawing.Color.Black
                    g.DrawString(txtout, MyFont, mybrushX, Xt, myy)
                    myy = myy + (FontSize + 2)
                End If
                If MyST.FShydIsCalculated Then
                    txtout = "FS HYD= " & Round(MyST.FShyd, 3) & vbCrLf
                    If MyST.FShyd < 1 Then mybrushX.Color = System.Drawing.Color.Red Else mybrushX.Color = System.Drawing.Color.Black
                    g.DrawString(txtout, MyFont, mybrushX, Xt, myy)
                    myy = myy + (FontSize + 2)
                End If
                ' The Note line comes after the basal and hydraulic lines in this layout, whereas
                ' the table places it before them.
                If MyST.UseConventional Then
                    If MyST.HasFailed Then
                        txtout = "Toe has failed"
                        mybrushX.Color = System.Drawing.Color.Red
                    Else
                        txtout = "Toe FS >=1"
                        mybrushX.Color = System.Drawing.Color.Black
                    End If
                    g.DrawString(txtout, MyFont, mybrushX, Xt, myy)
                    myy = myy + (FontSize + 2)
                End If
            End If
        End If
        ' This block is outside both calculated-flag tests, so the spring line can be drawn even
        ' when nothing above was. Only the passive factor is shown here, and exceptions are
        ' swallowed.
        Try
            If MyST.UseSprings And MyST.SpringIsCalculated Then
                mybrushX.Color = System.Drawing.Color.Black
                If MyST.ToeFS_Mob < 1 Then mybrushX.Color = System.Drawing.Color.Red

                txtout = "Passive Mob. FS= " & Round(MyST.ToeFS_Mob, 3)
                g.DrawString(txtout, MyFont, mybrushX, Xt, myy)
                myy = myy + (FontSize + 2)
            End If

        Catch ex As Exception

        End Try
        mybrushX.Dispose()

    End Sub
    ''' <summary>
    ''' Builds a two-points-per-node profile from the negated WIL and WJL columns at index MyN. It
    ''' hands that profile to Draw_NewSinglePointGraph with plot style DrawResultsSettings(3),
    ''' anchored at the wall's X.
    ''' </summary>
    Public Sub Draw_NetLineLoadonWall(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef MyWW As Wall, _
                                MyG As GraphSetting, _
                                SCLDraw As Double, _
                                ByVal Xo As Double, _
                                ByVal Yo As Double, _
                                ByRef MyGS As MODgraphs.GraphSetting, _
                                ByRef MyFont As System.Drawing.Font)
        Dim i As Integer
        Dim j As Integer
        Dim nd As Integer

        Dim myPen As System.Drawing.Pen
        Dim mybrush As System.Drawing.SolidBrush
        myPen = New System.Drawing.Pen(System.Drawing.Color.Black)
        myPen.Width = 2
        Dim col As Integer
        Dim row As Integer
        Dim FontSize As Integer
        Dim xT As Integer
        Dim yT As Integer
        Dim x As Integer
        Dim y As Integer
        Dim Width As Integer
        Dim Height As Integer
        Dim mybrushX As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim mybrushXF As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim Mstring As String
        Dim LocX1 As Double
        Dim iLayerCnt As Integer
        Dim ScaleX As Double
        Dim ScaleY As Double
        Dim xcol As Integer
        Dim ix1 As Integer
        Dim iy1 As Integer
        Dim ix2 As Integer
        Dim iy2 As Integer
        Dim myX As Double
        Dim myY As Double
        Dim mystring As String
        Dim txsp As Integer
        Dim tysp As Integer
        Dim Layercnt As Integer
        Dim myOffset As Double
        Dim SCL As Double
        Dim myMax As Double
        Dim myMin As Double
        Dim ix As Integer
        Dim nEP As Integer
        Dim xo2 As Integer
        Dim yo2 As Integer
        Dim str As String
        Dim myResults(,) As Double
        Dim myYresults() As Double
        Dim UseKSF As Boolean


        ' When UnitSystem is 1, the unit label is fixed to "ksf" and SCL is 3. Otherwise the
        ' project's UnitS label is used with SCL 1. SCL is passed as the last numeric argument of
        ' the graph call.
        UseKSF = (MODprojectInfo.GeneralInfo.UnitSystem = 1)

        If UseKSF Then
            str = "ksf"
            SCL = 3
        Else
            str = MODprojectInfo.GeneralInfo.UnitS
            SCL = 1
        End If
        Dim conu As Integer
        ' Two slots per node: an upper bound of 3 in M's first dimension (4 nodes) gives conu = 7,
        ' so indices 0..7.
        conu = MyWW.M.GetUpperBound(0) * 2 + 1
        ReDim myResults(conu, 0)
        ReDim myYresults(conu)
        ScaleX = MyG.ScaleX
        ScaleY = MyG.ScaleY

        ' The loop bound comes from WIL's first dimension while the arrays were sized from M.
        ' WIL's upper bound must not exceed M's, or myResults and myYresults are indexed out of
        ' range.
        For i = 0 To MyWW.WIL.GetUpperBound(0)
            j = i * 2
            ' Node i fills slots 2i and 2i+1 with the negated WIL and WJL values. Both share the y
            ' value EL(i), so each node plots as two points at one height.
            myResults(j, 0) = -MyWW.WIL(i, MyN)
            myResults(j + 1, 0) = -MyWW.WJL(i, MyN)
            myYresults(j) = MyWW.EL(i)
            myYresults(j + 1) = MyWW.EL(i)
        Next

        Draw_NewSinglePointGraph(g, 0, myResults, myYresults, 1, MyG, DrawResultsSettings(3), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, str, 2, DrawResultsSettings(3).MyFillBrush, False, MyGS, SCL, MyFont)
    End Sub
    ''' <summary>
    ''' Paints a vertical bar beside the wall whose bands are coloured by the absolute ratio of M to
    ''' MultR or MultL at each node. With Show_MinMax set, it labels the largest ratio found among
    ''' the drawn bands.
    ''' </summary>
    Sub Draw_MomentRatio(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef MyWW As Wall, MyG As GraphSetting, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFont As System.Drawing.Font)
        Dim i As Integer

        Dim myPen As System.Drawing.Pen
        Dim mybrush As System.Drawing.SolidBrush
        myPen = New System.Drawing.Pen(System.Drawing.Color.Black)
        myPen.Width = 2
        Dim col As Integer
        Dim row As Integer
        Dim FontSize As Integer
        Dim xT As Integer
        Dim yT As Integer
        Dim x As Integer
        Dim y As Integer
        Dim Width As Integer
        Dim Height As Integer
        Dim mybrushX As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim mybrushXF As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim Mstring As String
        Dim LocX1 As Double
        Dim iLayerCnt As Integer
        Dim ScaleX As Double
        Dim ScaleY As Double
        Dim xcol As Integer
        Dim ix1 As Integer
        Dim iy1 As Integer
        Dim ix2 As Integer
        Dim iy2 As Integer
        Dim myX As Double
        Dim myY As Double
        Dim mystring As String
        Dim txsp As Integer
        Dim tysp As Integer
        Dim Layercnt As Integer
        Dim myOffset As Double
        Dim SCL As Double
        Dim myMax As Double
        Dim myMin As Double
        Dim ix As Integer
        Dim nEP As Integer
        Dim xo2 As Integer
        Dim yo2 As Integer
        Dim str As String
        Dim ratio As Double
        Dim MyRatioString As System.Drawing.SolidBrush
        MyRatioString = New SolidBrush(Color.Blue)
        Dim roundratio As Double
        Dim ii As Integer
        Dim iShift As Integer
        Dim height2 As Integer
        iShift = 1
        Dim MaxR As Double
        Dim MaxDepth As Double
        ' MaxDepth defaults to Top, and MaxR starts at 0. If no band has a positive ratio, the
        ' label reads 0 at Top.
        MaxDepth = MyWW.Top
        MaxR = 0
        ' Nothing is drawn unless the graph has ReverseY set; the brushes and pen are still
        ' disposed at the end.
        If MyG.ReverseY Then
            Dim mypath As System.Drawing.Drawing2D.GraphicsPath

            mypath = New System.Drawing.Drawing2D.GraphicsPath

            ScaleX = MyG.ScaleX
            ScaleY = MyG.ScaleY
            ' Left pixel edge of the column. Example: Xo = 100, X = 2, Xmin = 0, ScaleX = 10 gives
            ' 120. x, used for the label, is that edge plus W scaled to pixels.
            xo2 = Xo + (MyWW.X - MyG.Xmin) * ScaleX
            x = xo2
            xcol = x
            ix = xcol
            x = ix + MyWW.W * ScaleX
            ' y starts at node 0. Each pass fills from y down to node i, then moves y to node i,
            ' so band i spans the gap between nodes i-1 and i.
            y = Yo + (MyG.Ymax - MyWW.EL(0)) * ScaleY

            ' Despite its name, height2 is the column's horizontal pixel size: W times ScaleX, but
            ' never less than 1 pixel.
            height2 = Math.Max(MyWW.W * ScaleX, 1)
            For i = 1 To MyWW.Nd

                yT = Yo + (MyG.Ymax - MyWW.EL(i)) * ScaleY
                ' Band height is at least 3 pixels, and 1 more (iShift) is added when filling so
                ' neighbouring bands overlap. Example: Ymax = 0, Yo = 50, ScaleY = 10, EL going 0
                ' to -2 gives y = 50, yT = 70, a fill of 21 pixels.
                Height = Math.Max(System.Math.Abs(y - yT), 3)
                ' Skipped bands still pass through the y = yT step below, so the next band starts
                ' at the right pixel.
                If MyWW.DoNotUseBaseWall(i, MyN) = True Then
                Else
                    Try
                        ' The divisor depends on the sign of M: MultR for zero or negative, MultL
                        ' for positive. Example: M = -50, MultR = 200 gives a ratio of 0.25.
                        If MyWW.M(i, MyN) <= 0 Then
                            ratio = Math.Abs(MyWW.M(i, MyN) / MyWW.MultR(i, MyN))
                        Else
                            ratio = Math.Abs(MyWW.M(i, MyN) / MyWW.MultL(i, MyN))
                        End If
                        ' The maximum is taken only over bands actually drawn, and only when
                        ' labels are enabled.
                        If Show_MinMax = True Then
                            If ratio > MaxR Then
                                MaxDepth = MyWW.EL(i)
                                MaxR = ratio
                            End If
                        End If


                        ' Rounding to one decimal makes the colour change in 0.1 steps. Example:
                        ' 0.25 rounds to 0.2 under Math.Round's default to-even rule.
                        roundratio = Math.Round(ratio, 1)
                        MyRatioString.Color = interpolatedColor(roundratio)
                    Catch ex As Exception
                        ' If reading the arrays, dividing or looking up the colour throws, the
                        ' band is painted red.
                        MyRatioString.Color = Color.Red
                    End Try
                    g.FillRectangle(MyRatioString, xcol, y, height2, Height + iShift)
                End If
                y = yT
            Next
            If Show_MinMax = True Then
                ' The label sits 5 pixels above the maximum's y and 5 pixels right of the column.
                yT = Yo + (MyG.Ymax - MaxDepth) * ScaleY - 5
                g.DrawString(Math.Round(MaxR, 3), MyFont, mybrushX, x + 5, yT)
            End If
            mypath.Dispose()
        End If
        MyRatioString.Dispose()
        mybrushX.Dispose()
        mybrushXF.Dispose()
        myPen.Dispose()

    End Sub
    ''' <summary>
    ''' Same banded column as Draw_MomentRatio, coloured directly from StressCheck at each node.
    ''' With Show_MinMax set, it labels the largest StressCheck value.
    ''' </summary>
    Sub Draw_CombinedRatio(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef MyWW As Wall, MyG As GraphSetting, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFont As System.Drawing.Font)
        Dim i As Integer

        Dim myPen As System.Drawing.Pen
        Dim mybrush As System.Drawing.SolidBrush
        myPen = New System.Drawing.Pen(System.Drawing.Color.Black)
        myPen.Width = 2
        Dim col As Integer
        Dim row As Integer
        Dim FontSize As Integer
        Dim xT As Integer
        Dim yT As Integer
        Dim x As Integer
        Dim y As Integer
        Dim Width As Integer
        Dim Height As Integer
        Dim mybrushX As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim mybrushXF As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim Mstring As String
        Dim LocX1 As Double
        Dim iLayerCnt As Integer
        Dim ScaleX As Double
        Dim ScaleY As Double
        Dim xcol As Integer
        Dim ix1 As Integer
        Dim iy1 As Integer
        Dim ix2 As Integer
        Dim iy2 As Integer
        Dim myX As Double
        Dim myY As Double
        Dim mystring As String
        Dim txsp As Integer
        Dim tysp As Integer
        Dim Layercnt As Integer
        Dim myOffset As Double
        Dim SCL As Double
        Dim myMax As Double
        Dim myMin As Double
        Dim ix As Integer
        Dim nEP As Integer
        Dim xo2 As Integer
        Dim yo2 As Integer
        Dim str As String
        Dim Shear As Double
        Dim MyRatioString As System.Drawing.SolidBrush
        MyRatioString = New SolidBrush(Color.Blue)
        Dim roundratio As Double
        Dim ii As Integer
        Dim iShift As Integer
        Dim height2 As Integer
        iShift = 1
        Dim MaxR As Double
        Dim MaxDepth As Double
        If MyG.ReverseY Then
            Dim mypath As System.Drawing.Drawing2D.GraphicsPath

            mypath = New System.Drawing.Drawing2D.GraphicsPath

            ScaleX = MyG.ScaleX
            ScaleY = MyG.ScaleY
            xo2 = Xo + (MyWW.X - MyG.Xmin) * ScaleX
            x = xo2
            xcol = x
            ix = xcol
            x = ix + MyWW.W * ScaleX
            y = Yo + (MyG.Ymax - MyWW.EL(0)) * ScaleY

            height2 = Math.Max(MyWW.W * ScaleX, 1)
            For i = 1 To MyWW.Nd

                yT = Yo + (MyG.Ymax - MyWW.EL(i)) * ScaleY
                Height = Math.Max(System.Math.Abs(y - yT), 3)
                If MyWW.DoNotUseBaseWall(i, MyN) = True Then
                Else
                    Try
                        ' StressCheck is already a ratio here, so it is only rounded to one
                        ' decimal before the colour lookup. A throw paints the band red.
                        roundratio = Math.Round(MyWW.StressCheck(i, MyN), 1)
                        MyRatioString.Color = interpolatedColor(roundratio)
                    Catch ex As Exception
                        MyRatioString.Color = Color.Red
                    End Try
                    g.FillRectangle(MyRatioString, xcol, y, height2, Height + iShift)
                End If
                y = yT
            Next
            ' Unlike Draw_MomentRatio, the maximum is searched in a separate loop over nodes
            ' 0..Nd. That includes node 0 and skipped bands. It starts from 0 at Top, so
            ' all-nonpositive values give a "0" label at Top.
            If Show_MinMax = True Then
                MaxDepth = MyWW.Top
                MaxR = 0
                For i = 0 To MyWW.Nd
                    If MyWW.StressCheck(i, MyN) > MaxR Then
                        MaxDepth = MyWW.EL(i)
                        MaxR = MyWW.StressCheck(i, MyN)

                    End If
                Next
                yT = Yo + (MyG.Ymax - MaxDepth) * ScaleY - 5
                g.DrawString(Math.Round(MaxR, 3), MyFont, mybrushX, x + 5, yT)
            End If
            mypath.Dispose()
        End If
        MyRatioString.Dispose()
        mybrushX.Dispose()
        mybrushXF.Dispose()
        myPen.Dispose()

    End Sub
    ''' <summary>
    ''' Same banded column as Draw_MomentRatio, coloured from StressCheckV at each node, with the
    ''' largest StressCheckV value labelled when Show_MinMax is set.
    ''' </summary>
    Sub Draw_ShearRatio(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef MyWW As Wall, MyG As GraphSetting, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFont As System.Drawing.Font)
        Dim i As Integer

        Dim myPen As System.Drawing.Pen
        Dim mybrush As System.Drawing.SolidBrush
        myPen = New System.Drawing.Pen(System.Drawing.Color.Black)
        myPen.Width = 2
        Dim col As Integer
        Dim row As Integer
        Dim FontSize As Integer
        Dim xT As Integer
        Dim yT As Integer
        Dim x As Integer
        Dim y As Integer
        Dim Width As Integer
        Dim Height As Integer
        Dim mybrushX As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim mybrushXF As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim Mstring As String
        Dim LocX1 As Double
        Dim iLayerCnt As Integer
        Dim ScaleX As Double
        Dim ScaleY As Double
        Dim xcol As Integer
        Dim ix1 As Integer
        Dim iy1 As Integer
        Dim ix2 As Integer
        Dim iy2 As Integer
        Dim myX As Double
        Dim myY As Double
        Dim mystring As String
        Dim txsp As Integer
        Dim tysp As Integer
        Dim Layercnt As Integer
        Dim myOffset As Double
        Dim SCL As Double
        Dim myMax As Double
        Dim myMin As Double
        Dim ix As Integer
        Dim nEP As Integer
        Dim xo2 As Integer
        Dim yo2 As Integer
        Dim str As String
        Dim Shear As Double
        Dim MyRatioString As System.Drawing.SolidBrush
        Dim roundratio As Double
        MyRatioString = New SolidBrush(Color.Blue)
        Dim ii As Integer
        Dim iShift As Integer
        Dim height2 As Integer
        iShift = 1
        Dim MaxR As Double
        Dim MaxDepth As Double
        If MyG.ReverseY Then
            Dim mypath As System.Drawing.Drawing2D.GraphicsPath

            mypath = New System.Drawing.Drawing2D.GraphicsPath

            ScaleX = MyG.ScaleX
            ScaleY = MyG.ScaleY
            xo2 = Xo + (MyWW.X - MyG.Xmin) * ScaleX
            x = xo2
            xcol = x
            ix = xcol
            x = ix + MyWW.W * ScaleX
            y = Yo + (MyG.Ymax - MyWW.EL(0)) * ScaleY

            height2 = Math.Max(MyWW.W * ScaleX, 1)
            For i = 1 To MyWW.Nd

                yT = Yo + (MyG.Ymax - MyWW.EL(i)) * ScaleY
                Height = Math.Max(System.Math.Abs(y - yT), 3)
                If MyWW.DoNotUseBaseWall(i, MyN) = True Then
                Else
                    Try
                        ' The rounded StressCheckV value picks the colour. Example: 0.87 rounds to
                        ' 0.9; a throw paints the band red.
                        Shear = MyWW.StressCheckV(i, MyN)
                        roundratio = Math.Round(Shear, 1)
                        MyRatioString.Color = interpolatedColor(roundratio)
                    Catch ex As Exception
                        MyRatioString.Color = Color.Red
                    End Try
                    g.FillRectangle(MyRatioString, xcol, y, height2, Height + iShift)
                End If
                y = yT
            Next
            If Show_MinMax = True Then
                MaxDepth = MyWW.Top
                MaxR = 0
                ' The maximum is searched over all nodes 0..Nd, independent of which bands were
                ' drawn.
                For i = 0 To MyWW.Nd
                    If MyWW.StressCheckV(i, MyN) > MaxR Then
                        MaxDepth = MyWW.EL(i)
                        MaxR = MyWW.StressCheckV(i, MyN)

                    End If
                Next
                yT = Yo + (MyG.Ymax - MaxDepth) * ScaleY - 5
                g.DrawString(Math.Round(MaxR, 3), MyFont, mybrushX, x + 5, yT)
            End If
            mypath.Dispose()
        End If
        MyRatioString.Dispose()
        mybrushX.Dispose()
        mybrushXF.Dispose()
        myPen.Dispose()

    End Sub
    ''' <summary>
    ''' Copies column MyN of P into a one-column array. It then hands that column with EL and S to
    ''' Draw_NewSinglePointGraph using plot style DrawResultsSettings(28), labelled in force per
    ''' length units.
    ''' </summary>
    Public Sub Draw_WallAxialForce(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef MyWW As Wall, _
                                MyG As GraphSetting, _
                                SCLDraw As Double, _
                                ByVal Xo As Double, _
                                ByVal Yo As Double, _
                                ByRef ShowStressC As Boolean, _
                                ByRef MyGS As MODgraphs.GraphSetting, _
                                ByRef MyFont As System.Drawing.Font)

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim nd As Integer

        Dim myPen As System.Drawing.Pen
        Dim mybrush As System.Drawing.SolidBrush
        myPen = New System.Drawing.Pen(System.Drawing.Color.Black)
        myPen.Width = 2
        Dim col As Integer
        Dim row As Integer
        Dim FontSize As Integer
        Dim xT As Integer
        Dim yT As Integer
        Dim x As Integer
        Dim y As Integer
        Dim Width As Integer
        Dim Height As Integer
        Dim mybrushX As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim mybrushXF As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim Mstring As String
        Dim LocX1 As Double
        Dim iLayerCnt As Integer
        Dim ScaleX As Double
        Dim ScaleY As Double
        Dim xcol As Integer
        Dim ix1 As Integer
        Dim iy1 As Integer
        Dim ix2 As Integer
        Dim iy2 As Integer
        Dim myX As Double
        Dim myY As Double
        Dim mystring As String
        Dim txsp As Integer
        Dim tysp As Integer
        Dim Layercnt As Integer
        Dim myOffset As Double
        Dim SCL As Double
        Dim myMax As Double
        Dim myMin As Double
        Dim ix As Integer
        Dim nEP As Integer
        Dim tmpstring As String
        Dim myUnitf As String
        Dim Err_toler As Double
        Dim ErrMax As Double
        Dim ErrMin As Double
        Dim iLMin As Integer
        Dim iLMax As Integer
        Dim Max As Double
        Dim Min As Double

        Dim xo2 As Integer
        Dim yo2 As Integer
        Dim myResults(,) As Double
        Dim myYresults() As Double
        Dim myColor As System.Drawing.Color

        Dim mybrushB As New System.Drawing.SolidBrush(System.Drawing.Color.Blue)
        Dim myBlackBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        myColor = System.Drawing.Color.Blue
        Dim NbyLVal As String
        Dim N As Integer
        Dim iBar As Integer
        Dim sp As Integer
        N = 1
        ' Like the bar routines, this draws only when ReverseY is set. The pen and brushes created
        ' above are left as they are on this exit.
        If Not MyG.ReverseY Then Exit Sub

        If Show_MinMax = True Then
            Max = MyWW.PmaxST(MyN)
            Min = MyWW.PminST(MyN)

            iLMin = 0
            iLMax = 0
            For i = 0 To MyWW.M.GetUpperBound(0)
                If MyWW.P(i, MyN) > Max Then iLMax = i
                If MyWW.P(i, MyN) < Min Then iLMin = i
            Next
        End If
        ' The unit label joins the project's force and length units, e.g. UnitF "kN" and UnitL "m"
        ' give "kN/m".
        Mstring = MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL
        ' One result row per index of P's first dimension. EL is passed unchanged as the y values,
        ' so P and EL are expected to have matching node counts.
        nd = MyWW.P.GetUpperBound(0)
        ReDim myResults(nd, 0)
        For i = 0 To MyWW.P.GetUpperBound(0)
            myResults(i, 0) = (MyWW.P(i, MyN) / 1)
        Next
        ' Style 28's own CustomType and fill brush are used. N (set to 1) takes the argument
        ' position where the line-load routine passes SCL.
        Draw_NewSinglePointGraph(g, 0, myResults, MyWW.EL, MyWW.S, MyG, DrawResultsSettings(28), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, Mstring, DrawResultsSettings(28).CustomType, DrawResultsSettings(28).MyFillBrush, False, MyGS, N, MyFont)
        Exit Sub

    End Sub


End Module
