' Draws one wall's per-node result profiles for stage index MyN onto a Graphics surface. The
' profiles cover total and effective vertical stresses, water and net water pressure, surcharge,
' lateral spring reactions and seismic pressures, plus text labels of spring strength. Most
' routines copy one column of a Wall result array into a single-column buffer Y and pair it with
' node elevations. They then pass it to Draw_NewSinglePointGraph together with a
' DrawResultsSettings entry, the drawing scale, the wall X position, the origin, and a unit label
' and precision chosen from GeneralInfo.UnitSystem. Left and right sides are drawn by two
' successive calls that share the same buffer, which is refilled after the first call returns.
' Several routines draw only when MyG.ReverseY is set and do nothing otherwise.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports ModCoordinates
Imports ModPolygons
Imports TBforms
Imports DEEPutils
Imports DEEP

Imports System.IO.Path
Imports System.IO.File

Imports ZedGraph

Partial Module ModMain


#Region "Colonne... VecchieFunzioni"

    ''' <summary>
    ''' Left-side totals SvTL are negated into Y, while right-side SvTR values are copied unchanged.
    ''' Both are drawn with the positive SCLDraw and DrawResultsSettings(1).
    ''' </summary>
    Sub Draw_TotalVerticalStresses(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef MyWW As Wall, ByVal MyG As GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyGS As GraphSetting, ByRef MyFont As System.Drawing.Font)
        Dim BeddingPen As System.Drawing.Pen = New System.Drawing.Pen(Color.Black)
        Dim FillBrush1 As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Black)
        Dim FillBrush2 As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Black)
        Dim MyPen As System.Drawing.Pen = New System.Drawing.Pen(Color.Black)
        Dim i As Integer
        BeddingPen.Width = 2
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim U As String
        If MyG.ReverseY Then


            Dim myQuote As Integer
            ' UnitSystem 1 labels values in ksf with precision 3; any other system takes its label
            ' from GeneralInfo.UnitS with precision 1.
            If GeneralInfo.UnitSystem = 1 Then
                U = "ksf"
                myQuote = 3
            Else
                U = GeneralInfo.UnitS
                myQuote = 1
            End If
            ' One row per node of MyWW.M (the upper bound is inclusive) and a single column, so
            ' the graph routine receives series 0 only; e.g. with an upper bound of 9 the buffer
            ' is 10 by 1.
            Dim Y(MyWW.M.GetUpperBound(0), 0) As Double
            For i = 0 To MyWW.M.GetUpperBound(0)
                ' The left side is marked by negating the values here, whereas the effective and
                ' water routines keep the values and negate SCLDraw instead.
                Y(i, 0) = -MyWW.SvTL(i, MyN)
            Next

            Draw_NewSinglePointGraph(g, 0, Y, MyWW.EL, 1, MyG, DrawResultsSettings(1), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, U, 2, FillBrush2, True, MyGS, myQuote, MyFont)

            ' The buffer is reused, and every row is overwritten, so no left value remains in the
            ' right profile.
            For i = 0 To MyWW.M.GetUpperBound(0)
                Y(i, 0) = MyWW.SvTR(i, MyN)
            Next
            Draw_NewSinglePointGraph(g, 0, Y, MyWW.EL, 1, MyG, DrawResultsSettings(1), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, U, 2, FillBrush1, True, MyGS, myQuote, MyFont)

        Else

        End If
    End Sub


    ''' <summary>
    ''' Follows the same flow as the total-stress routine, but uses SvL/SvR and
    ''' DrawResultsSettings(2). Here the left pass keeps its values and is drawn with -SCLDraw.
    ''' </summary>
    Sub Draw_EffectiveVerticalStresses(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef MyWW As Wall, ByVal MyG As GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyGS As GraphSetting, ByRef MyFont As System.Drawing.Font)
        Dim BeddingPen As System.Drawing.Pen = New System.Drawing.Pen(Color.Blue)
        Dim FillBrush1 As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Black)
        Dim FillBrush2 As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Black)
        Dim MyPen As System.Drawing.Pen = New System.Drawing.Pen(Color.Black)
        Dim i As Integer
        BeddingPen.Width = 2
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim U As String
        If MyG.ReverseY Then


            Dim myQuote As Integer
            If GeneralInfo.UnitSystem = 1 Then
                U = "ksf"
                myQuote = 3
            Else
                U = GeneralInfo.UnitS
                myQuote = 1
            End If
            Dim Y(MyWW.M.GetUpperBound(0), 0) As Double
            For i = 0 To MyWW.M.GetUpperBound(0)
                Y(i, 0) = MyWW.SvL(i, MyN)
            Next

            ' The left profile goes out with the negated scale and the right one, below, with the
            ' positive scale; both pass False where the total-stress calls pass True.
            Draw_NewSinglePointGraph(g, 0, Y, MyWW.EL, 1, MyG, DrawResultsSettings(2), -SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, U, 2, FillBrush2, False, MyGS, myQuote, MyFont)

            For i = 0 To MyWW.M.GetUpperBound(0)
                Y(i, 0) = MyWW.SvR(i, MyN)
            Next
            Draw_NewSinglePointGraph(g, 0, Y, MyWW.EL, 1, MyG, DrawResultsSettings(2), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, U, 2, FillBrush1, False, MyGS, myQuote, MyFont)

        Else

        End If
    End Sub

    ''' <summary>
    ''' Draws left and right water pressures WpresL/WpresR with DrawResultsSettings(6). It uses the
    ''' same sign convention as the effective routine: -SCLDraw for the left side and +SCLDraw for
    ''' the right.
    ''' </summary>
    Sub Draw_WaterStresses(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef MyWW As Wall, ByVal MyG As GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyGS As GraphSetting, ByRef MyFont As System.Drawing.Font)
        Dim BeddingPen As System.Drawing.Pen = New System.Drawing.Pen(Color.LightBlue)
        Dim FillBrush1 As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Black)
        Dim FillBrush2 As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Black)
        Dim MyPen As System.Drawing.Pen = New System.Drawing.Pen(Color.Black)
        Dim i As Integer
        BeddingPen.Width = 2
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim U As String
        If MyG.ReverseY Then


            Dim myQuote As Integer
            If GeneralInfo.UnitSystem = 1 Then
                U = "ksf"
                myQuote = 3
            Else
                U = GeneralInfo.UnitS
                myQuote = 1
            End If
            Dim Y(MyWW.M.GetUpperBound(0), 0) As Double
            For i = 0 To MyWW.M.GetUpperBound(0)
                Y(i, 0) = MyWW.WpresL(i, MyN)
            Next

            Draw_NewSinglePointGraph(g, 0, Y, MyWW.EL, 1, MyG, DrawResultsSettings(6), -SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, U, 2, FillBrush2, False, MyGS, myQuote, MyFont)

            For i = 0 To MyWW.M.GetUpperBound(0)
                Y(i, 0) = MyWW.WpresR(i, MyN)
            Next
            Draw_NewSinglePointGraph(g, 0, Y, MyWW.EL, 1, MyG, DrawResultsSettings(6), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, U, 2, FillBrush1, False, MyGS, myQuote, MyFont)

        Else

        End If
    End Sub

    ''' <summary>
    ''' Passes the whole Wnet array with MyN as the column index instead of copying a column into a
    ''' buffer. It uses DrawResultsSettings(4), always labels with GeneralInfo.UnitS at precision 2,
    ''' and draws regardless of ReverseY.
    ''' </summary>
    Sub Draw_NetWaterStresses(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef MyWW As Wall, ByVal MyG As GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyGS As GraphSetting, ByRef MyFont As System.Drawing.Font)


        Dim BeddingPen As System.Drawing.Pen = New System.Drawing.Pen(Color.DarkGray)
        Dim FillBrush1 As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Black)
        Dim FillBrush2 As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Black)
        Dim MyPen As System.Drawing.Pen = New System.Drawing.Pen(Color.Black)
        Dim i As Integer
        BeddingPen.Width = 3

        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY

        Dim U As String
        Dim myQuote As Integer = 2
        U = GeneralInfo.UnitS

        Draw_NewSinglePointGraph(g, MyN, MyWW.Wnet, MyWW.EL, 1, MyG, DrawResultsSettings(4), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, U, 2, FillBrush1, False, MyGS, myQuote, MyFont)

    End Sub

    ''' <summary>
    ''' Writes text labels of spring c and fr values beside the wall's left and right faces at
    ''' sampled nodes, each with a short tick mark on the face.
    ''' </summary>
    Sub Draw_SpringProp(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef MyWW As Wall, ByVal MyG As GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double)
        Dim BeddingPen As System.Drawing.Pen = New System.Drawing.Pen(Color.Black)
        Dim FillBrush1 As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Black)
        Dim FillBrush2 As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Black)
        Dim i As Integer
        BeddingPen.Width = 2
        Dim SettingsFont As System.Drawing.Font = New System.Drawing.Font("Arial", 8, System.Drawing.FontStyle.Regular)
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY

        Dim U As String
        If MyG.ReverseY Then

            Dim myQuote As Integer
            ' In this branch U is never assigned, so concatenating it adds no unit text; only the
            ' rounding to 3 decimals differs.
            If GeneralInfo.UnitSystem = 1 Then
                myQuote = 3
            Else
                U = GeneralInfo.UnitS
                myQuote = 1
            End If
            Dim Y As Integer
            Dim Y0 As Integer
            Dim X1 As Integer
            Dim X2 As Integer
            Dim X0 As Integer
            Dim X3 As Integer
            Dim X As Integer

            ' Model coordinates become pixels by offsetting from MyG.Ymax or MyG.Xmin and scaling.
            ' Option Strict Off lets the Double result narrow into an Integer; e.g. Yo=20, Ymax=0,
            ' Top=-5, ScaleY=10 gives 20+50=70.
            Y0 = Yo + (MyG.Ymax - MyWW.Top) * ScaleY
            X2 = Xo + (MyWW.X - MyG.Xmin) * ScaleX
            X1 = Yo + (MyG.Ymax - MyWW.L) * ScaleY
            ' Any exception, such as an out-of-range index, ends the labelling silently, and
            ' labels already drawn stay on the surface.
            Try
                X = X2
                Y = Y0
                ' Left labels start 90 pixels left of the wall's left face. Right labels start at
                ' the right face X3, computed from X + W.
                X0 = X2 - 90
                X3 = Xo + (MyWW.X + MyWW.W - MyG.Xmin) * ScaleX
                ' Every fifth node from 0 gets i-end values and every fifth node from 2 gets j-end
                ' values, e.g. nodes 0, 5, 10 and 2, 7, 12, so the two label sets fall on
                ' different rows.
                For i = 0 To MyWW.Nd Step 5
                    Y = Yo + (MyG.Ymax - MyWW.EL(i)) * ScaleY
                    If MyWW.SpLI(i).IsActive(MyN) Then
                        g.DrawLine(BeddingPen, X2 - 1, Y, X2 + 1, Y)
                        ' c is rounded to myQuote decimals. Fr is treated as radians and converted
                        ' to degrees with one decimal, e.g. 0.5236 becomes 30.
                        g.DrawString("i, c= " & Math.Round(MyWW.SpLI(i).c(MyN), myQuote) & U & ", fr= " & Math.Round(MyWW.SpLI(i).Fr(MyN) * 180 / Math.PI, 1) & " deg", SettingsFont, FillBrush1, X0, Y - 4)
                    End If
                    If (MyWW.SpRI(i).IsActive(MyN)) Then
                        g.DrawLine(BeddingPen, X3 - 1, Y, X3 + 1, Y)
                        g.DrawString("i, c= " & Math.Round(MyWW.SpRI(i).c(MyN), myQuote) & U & ", fr= " & Math.Round(MyWW.SpRI(i).Fr(MyN) * 180 / Math.PI, 1) & " deg", SettingsFont, FillBrush1, X3, Y - 4)
                    End If
                Next
                For i = 2 To MyWW.Nd Step 5
                    Y = Yo + (MyG.Ymax - MyWW.EL(i)) * ScaleY
                    If MyWW.SpLI(i).IsActive(MyN) Then
                        g.DrawLine(BeddingPen, X2 - 1, Y, X2 + 1, Y)
                        g.DrawString("j, c= " & Math.Round(MyWW.SpLJ(i).c(MyN), myQuote) & U & ", fr= " & Math.Round(MyWW.SpLJ(i).Fr(MyN) * 180 / Math.PI, 1) & " deg", SettingsFont, FillBrush1, X0, Y - 4)
                    End If
                    If (MyWW.SpRI(i).IsActive(MyN)) Then
                        g.DrawLine(BeddingPen, X3 - 1, Y, X3 + 1, Y)
                        g.DrawString("j, c= " & Math.Round(MyWW.SpRJ(i).c(MyN), myQuote) & U & ", fr= " & Math.Round(MyWW.SpRJ(i).Fr(MyN) * 180 / Math.PI, 1) & " deg", SettingsFont, FillBrush1, X3, Y - 4)
                    End If
                Next
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Each node contributes two rows, its QpresI and QpresJ values, at the same elevation, so the
    ''' profile can jump at a node. It is drawn with DrawResultsSettings(7) and -SCLDraw.
    ''' </summary>
    Sub Draw_SurchargeStresses(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef MyWW As Wall, ByVal MyG As GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyGS As GraphSetting, ByRef MyFont As System.Drawing.Font)
        Dim BeddingPen As System.Drawing.Pen = New System.Drawing.Pen(Color.Black)
        Dim FillBrush1 As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Black)
        Dim FillBrush2 As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Black)
        Dim MyPen As System.Drawing.Pen = New System.Drawing.Pen(Color.Black)
        Dim i, m, n As Integer
        BeddingPen.Width = 2
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim U As String, myQuote As Integer
        ' A UnitSystem below 1 matches neither branch, which leaves U as Nothing and myQuote as 0.
        If (GeneralInfo.UnitSystem = 1) Then
            U = "ksf"
            myQuote = 3
        ElseIf (GeneralInfo.UnitSystem >= 2) Then
            U = GeneralInfo.UnitS
            myQuote = 2
        End If

        If MyG.ReverseY Then
            ' m is the last index of the doubled arrays. With an M upper bound of 3, m is 7,
            ' giving rows 0 to 7, and node 2 fills rows 4 and 5.
            m = MyWW.M.GetUpperBound(0) * 2 + 1
            Dim Y(m, 0) As Double
            Dim Z(m) As Double
            For i = 0 To MyWW.M.GetUpperBound(0)
                n = i * 2
                Y(n, 0) = MyWW.QpresI(i, MyN)
                Y(n + 1, 0) = MyWW.QpresJ(i, MyN)
                Z(n) = MyWW.EL(i)
                Z(n + 1) = MyWW.EL(i)
            Next

            Draw_NewSinglePointGraph(g, 0, Y, Z, 1, MyG, DrawResultsSettings(7), -SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, U, 2, FillBrush1, True, MyGS, myQuote, MyFont)
        Else

        End If
    End Sub

    Sub Draw_LateralStresses(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef MyWW As Wall, ByVal MyG As GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyGS As GraphSetting, ByRef MyFont As System.Drawing.Font)
        Dim BeddingPen As System.Drawing.Pen = New System.Drawing.Pen(Color.Black)
        Dim FillBrush1 As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Black)
        Dim FillBrush2 As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Black)
        Dim MyPen As System.Drawing.Pen = New System.Drawing.Pen(Color.Black)
        Dim i, m, n As Integer
        BeddingPen.Width = 2
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim U As String

        Dim YM As Integer
        Dim Y0 As Integer
        Dim XM As Integer
        Dim X1 As Integer
        Dim y1 As Integer

        If MyG.ReverseY Then
            ' Converts the wall top, left face and base into pixel positions, and the wall width
            ' and length into pixel extents. The width is held to at least 5 pixels.
            Y0 = Yo + (MyG.Ymax - MyWW.Top) * ScaleY
            X1 = Xo + (MyWW.X - MyG.Xmin) * ScaleX
            y1 = Yo + (MyG.Ymax - MyWW.L) * ScaleY
            XM = CInt(MyWW.W * ScaleX)
            YM = CInt(MyWW.L * ScaleY)
            XM = Math.Max(5, XM)

            Dim myQuote As Integer

            If GeneralInfo.UnitSystem = 1 Then
                U = "ksf"
                myQuote = 3
            Else
                U = GeneralInfo.UnitS
                myQuote = 1
            End If
            m = MyWW.M.GetUpperBound(0) * 2 + 1
            Dim Y(m, 0) As Double
            Dim Z(m) As Double
            For i = 0 To MyWW.M.GetUpperBound(0)
                n = i * 2
                Y(n, 0) = -MyWW.SpLI(i).R(MyN)
                Y(n + 1, 0) = -MyWW.SpLJ(i).R(MyN)
                ' Z is filled only in the left pass and reused for the right pass, because the
                ' elevations are the same on both sides.
                Z(n) = MyWW.EL(i)
                Z(n + 1) = MyWW.EL(i)
            Next
            Draw_NewSinglePointGraph(g, 0, Y, Z, 1, MyG, DrawResultsSettings(0), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, U, 2, FillBrush2, True, MyGS, myQuote, MyFont)

            For i = 0 To MyWW.M.GetUpperBound(0)
                n = i * 2
                ' Only the Y rows are refilled; the right springs SpRI/SpRJ replace the left
                ' values row for row.
                Y(n, 0) = MyWW.SpRI(i).R(MyN)
                Y(n + 1, 0) = MyWW.SpRJ(i).R(MyN)
            Next
            Draw_NewSinglePointGraph(g, 0, Y, Z, 1, MyG, DrawResultsSettings(0), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, U, 2, FillBrush1, True, MyGS, myQuote, MyFont)


        End If
    End Sub

    ''' <summary>
    ''' Builds the doubled I/J arrays from EQI/EQJ and draws a single profile with -SCLDraw and
    ''' DrawResultsSettings(23). Unlike most other routines here, it does not check ReverseY.
    ''' </summary>
    Sub Draw_SeismicStresses(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef MyWW As Wall, ByVal MyG As GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyGS As GraphSetting, ByRef MyFont As System.Drawing.Font)
        Dim BeddingPen As System.Drawing.Pen = New System.Drawing.Pen(Color.DarkGoldenrod)
        Dim FillBrush1 As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Black)
        Dim FillBrush2 As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Black)
        Dim MyPen As System.Drawing.Pen = New System.Drawing.Pen(Color.Black)
        Dim i, m, n As Integer
        BeddingPen.Width = 2
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY

        m = MyWW.M.GetUpperBound(0) * 2 + 1
        Dim Y(m, 0) As Double
        Dim Z(m) As Double


        Dim U As String
        Dim myQuote As Integer
        If GeneralInfo.UnitSystem = 1 Then
            U = "ksf"
            myQuote = 3
        Else
            U = GeneralInfo.UnitS
            myQuote = 1
        End If
        For i = 0 To MyWW.M.GetUpperBound(0)
            n = i * 2
            Y(n, 0) = MyWW.EQI(i, MyN)
            Y(n + 1, 0) = MyWW.EQJ(i, MyN)
            Z(n) = MyWW.EL(i)
            Z(n + 1) = MyWW.EL(i)
        Next

        Draw_NewSinglePointGraph(g, 0, Y, Z, 1, MyG, DrawResultsSettings(23), -SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, U, 2, FillBrush1, True, MyGS, myQuote, MyFont)


    End Sub
#End Region


End Module
