' Prints five diagrams along a wall onto one print page: surcharge pressure, seismic pressure,
' lateral pressure on both faces, shear and moment, each for the column MyN of the wall's result
' arrays. Each routine turns model coordinates into page pixels with the graph's ScaleX/ScaleY, or
' with a scale fitted to the page when UseAutoScale is set. Y is measured downward from Ymax, and
' nothing is drawn unless ReverseY is set. Each routine walks nodes 0 to Nd, joining successive
' points at elevation EL(I) into a polyline. Value labels depend on the shared Show_MinMax flag
' and the unit settings in MODprojectInfo.GeneralInfo. Pens, fonts and brushes are created per
' call and disposed at the end.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Drawing.Printing
Imports DEEPWall
Imports System.IO.File
Imports System.Drawing.Drawing2D

Partial Module ModMain

    ''' <summary>
    ''' Draws the surcharge pressure profile as a stepped black line. At each node a sloped segment
    ''' runs to the QpresI value, then a horizontal step runs to QpresJ at the same elevation.
    ''' SCLDraw converts pressure units to pixels.
    ''' </summary>
    Public Sub Draw_SurchargeStressesP(ByRef target As Printing.PrintPageEventArgs, ByVal MyN As Integer, ByRef MyWW As Wall, MyG As MODgraphs.GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, MyHeight As Integer, MyWidth As Integer)
        Dim g As Graphics = target.Graphics
        Dim IMyDp As New System.Drawing.Pen(Color.Black)
        IMyDp.Width = 2
        Dim X As Integer, Xo2 As Integer
        Dim Y As Integer, Yo2 As Integer
        Dim iX As Integer, iXo As Integer
        Dim iY As Integer, iYo As Integer, iWidth As Integer, iHeight As Integer
        Dim jX As Integer, jXo As Integer
        Dim jY As Integer, jYo As Integer
        Dim I As Integer
        ' Draw pressures
        Dim font As New Font("Arial", 8, FontStyle.Regular)
        Dim myBrush As New SolidBrush(Color.Black)
        Dim myBrush2 As New SolidBrush(Color.Black)
        With MyG
            Dim XMyScl As Double = .ScaleX
            Dim YMyscl As Double = .ScaleY
            ' Fits the X range into the page width less a 40 px margin, and the Y range into the
            ' height less 50 px. For example, a width of 640 with Xmax−Xmin = 20 gives 30 px per
            ' model unit.
            If .UseAutoScale Then
                XMyScl = (MyWidth - 40) / Abs(.Xmax - .Xmin)
                YMyscl = (MyHeight - 50) / Abs(.Ymax - .Ymin)
            End If

            If .ReverseY Then
                Dim myT As String
                Dim MyDec As Integer
                Dim myMin As Double, myMax As Double, myMaxZ As Integer, myMinZ As Integer
                If Show_MinMax Then
                    myMax = 0
                    myMin = 0
                    myMinZ = 0 : myMaxZ = 0
                    For I = 0 To MyWW.Nd
                        If MyWW.QpresI(I, MyN) > myMax Then myMax = MyWW.QpresI(I, MyN) : myMaxZ = I
                        If MyWW.QpresJ(I, MyN) > myMax Then myMax = MyWW.QpresJ(I, MyN) : myMaxZ = I
                        If MyWW.QpresI(I, MyN) < myMin Then myMin = MyWW.QpresI(I, MyN) : myMinZ = I
                        If MyWW.QpresJ(I, MyN) < myMin Then myMin = MyWW.QpresJ(I, MyN) : myMinZ = I
                    Next
                End If

                ' A higher elevation gives a smaller page Y. With Yo = 30, Ymax = 10, Top = 8 and
                ' a scale of 20, the wall top lands at Y = 70. iXo is the wall's baseline, which
                ' all pressures are measured from.
                iYo = CInt(Yo + (.Ymax - MyWW.Top) * YMyscl)
                iXo = CInt(Xo + (MyWW.X - .Xmin) * XMyScl)
                iY = CInt(Yo + (.Ymax - MyWW.L) * YMyscl)
                iWidth = CInt(MyWW.W * XMyScl)
                iHeight = CInt(MyWW.L * YMyscl)
                iWidth = Max(5, iWidth)
                Try
                    Xo2 = iXo
                    Yo2 = iYo
                    ' Pressures are plotted leftward from the baseline, so X = iXo − q·SCLDraw.
                    ' With iXo = 200, q = 1.5 and SCLDraw = 40, X = 140. The first segment starts
                    ' at the wall top on the baseline. Any exception ends the curve, and the
                    ' routine continues with the labels.
                    For I = 0 To MyWW.Nd
                        Y = CInt(Yo + (.Ymax - MyWW.EL(I)) * YMyscl)
                        X = CInt(iXo - MyWW.QpresI(I, MyN) * SCLDraw)
                        g.DrawLine(IMyDp, Xo2, Yo2, X, Y)
                        Xo2 = X
                        X = CInt(iXo - MyWW.QpresJ(I, MyN) * SCLDraw)
                        g.DrawLine(IMyDp, Xo2, Y, X, Y)
                        Xo2 = X
                        Yo2 = Y
                    Next
                Catch ex As Exception
                End Try
                If Show_MinMax Then
                    ' Any UnitSystem of 1 or more is labelled "k/ft" with 3 decimals. Other
                    ' systems use the project's UnitS text with 2 decimals.
                    If MODprojectInfo.GeneralInfo.UnitSystem >= 1 Then myT = "k/ft" : MyDec = 3 Else myT = MODprojectInfo.GeneralInfo.UnitS : MyDec = 2
                    ' draw max Positive pressure
                    If (myMax > 0) Then
                        Y = CInt(Yo + (.Ymax - MyWW.EL(myMaxZ)) * YMyscl)
                        X = CInt(iXo - myMax * SCLDraw)
                        ' The text shows the rounded peak with its sign flipped. It is placed 60
                        ' px left of the peak point, while the minimum's label goes 10 px to the
                        ' right of its point.
                        g.DrawString(Math.Round(-myMax, MyDec) & " " & myT, font, myBrush, X - 60, Y - 7)
                    End If
                    If (myMin < 0) Then
                        Y = CInt(Yo + (.Ymax - MyWW.EL(myMinZ)) * YMyscl)
                        X = CInt(iXo - myMin * SCLDraw)
                        g.DrawString(Math.Round(-myMin, MyDec) & " " & myT, font, myBrush, X + 10, Y - 7)
                    End If
                End If
            End If
        End With
        ' Every drawing object made above is released here, including myBrush2, which is only
        ' created and disposed.
        IMyDp.Dispose() : font.Dispose() : myBrush.Dispose() : myBrush2.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the seismic pressure profile (EQI/EQJ) in dark goldenrod, using the same stepped
    ''' I-then-J path as the surcharge plot. Values are labelled node by node instead of only at the
    ''' overall extremes.
    ''' </summary>
    Public Sub Draw_SeismicStressesP(ByRef target As Printing.PrintPageEventArgs, ByVal MyN As Integer, ByRef MyWW As Wall, MyG As MODgraphs.GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, MyHeight As Integer, MyWidth As Integer)
        Dim g As Graphics = target.Graphics
        Dim IMyDp As New System.Drawing.Pen(Color.DarkGoldenrod)
        IMyDp.Width = 2
        Dim X As Integer, Xo2 As Integer
        Dim Y As Integer, Yo2 As Integer
        Dim iX As Integer, iXo As Integer
        Dim iY As Integer, iYo As Integer
        Dim jX As Integer, jXo As Integer
        Dim jY As Integer, jYo As Integer
        Dim I As Integer
        ' Draw pressures
        Dim font As New Font("Arial", 8, FontStyle.Regular)
        Dim myBrush As New SolidBrush(Color.Black)
        Dim myBrush2 As New SolidBrush(Color.Black)
        With MyG
            Dim XMyScl As Double = .ScaleX
            Dim YMyscl As Double = .ScaleY
            If .UseAutoScale Then
                XMyScl = (MyWidth - 40) / Abs(.Xmax - .Xmin)
                YMyscl = (MyHeight - 50) / Abs(.Ymax - .Ymin)
            End If
            If .ReverseY Then
                iYo = CInt(Yo + (.Ymax - MyWW.Top) * YMyscl)
                iXo = CInt(Xo + (MyWW.X - .Xmin) * XMyScl)
                iY = CInt(Yo + (.Ymax - MyWW.L) * YMyscl)
                Dim myT As String
                Dim iWidth = CInt(MyWW.W * XMyScl)
                Dim iHeight = CInt(MyWW.L * YMyscl)
                iWidth = Max(5, iWidth)
                Dim MyDec As Integer
                ' Only UnitSystem exactly 1 gets "ksf" with 3 decimals. Every other system uses
                ' UnitS with 1 decimal.
                If MODprojectInfo.GeneralInfo.UnitSystem = 1 Then myT = "ksf" : MyDec = 3 Else myT = MODprojectInfo.GeneralInfo.UnitS : MyDec = 1
                Try
                    Xo2 = iXo
                    Yo2 = iYo
                    For I = 0 To MyWW.Nd
                        Y = CInt(Yo + (.Ymax - MyWW.EL(I)) * YMyscl)
                        X = CInt(iXo - MyWW.EQI(I, MyN) * SCLDraw)
                        g.DrawLine(IMyDp, Xo2, Yo2, X, Y)
                        If Show_MinMax Then If MyWW.EQI(I, MyN) <> MyWW.EQJ(I, MyN) Then If MyWW.EQI(I, MyN) > 0 Then _
                 g.DrawString(Round(MyWW.EQI(I, MyN), MyDec) & " " & myT, font, myBrush, X - 55, Y - 12)
                        Xo2 = X
                        X = CInt(iXo - MyWW.EQJ(I, MyN) * SCLDraw)
                        g.DrawLine(IMyDp, Xo2, Y, X, Y)
                        Xo2 = X
                        Yo2 = Y
                        If Show_MinMax Then If MyWW.EQI(I, MyN) <> MyWW.EQJ(I, MyN) Then If MyWW.EQJ(I, MyN) > 0 Then _
                 g.DrawString(Math.Round(MyWW.EQJ(I, MyN), MyDec) & " " & myT, font, myBrush, X - 55, Y + 2)
                    Next
                Catch ex As Exception
                End Try
            End If
        End With
        IMyDp.Dispose() : font.Dispose() : myBrush.Dispose() : myBrush2.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the lateral pressure on both faces of the wall. The left-face values SpLI/SpLJ go
    ''' leftward from the baseline and the right-face values SpRI/SpRJ go rightward. Both use the
    ''' stepped I-then-J path and per-node labels.
    ''' </summary>
    Public Sub Draw_LateralStressesP(ByRef target As Printing.PrintPageEventArgs, ByVal MyN As Integer, ByRef MyWW As Wall, MyG As MODgraphs.GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, MyHeight As Integer, MyWidth As Integer)
        Dim g As Graphics = target.Graphics
        Dim IMyDp As New System.Drawing.Pen(Color.Black)
        IMyDp.Width = 2
        Dim X As Integer, Xo2 As Integer
        Dim Y As Integer, Yo2 As Integer
        Dim iX As Integer, iXo As Integer
        Dim iY As Integer, iYo As Integer
        Dim jX As Integer, jXo As Integer
        Dim jY As Integer, jYo As Integer
        Dim I As Integer
        ' Draw pressures
        Dim font As New Font("Arial", 8, FontStyle.Regular)
        Dim myBrush As New SolidBrush(Color.Black)
        Dim myBrush2 As New SolidBrush(Color.Black)
        With MyG
            Dim XMyScl As Double = .ScaleX
            Dim YMyscl As Double = .ScaleY
            If .UseAutoScale Then
                XMyScl = (MyWidth - 40) / Abs(.Xmax - .Xmin)
                YMyscl = (MyHeight - 50) / Abs(.Ymax - .Ymin)
            End If
            If .ReverseY Then
                iYo = CInt(Yo + (.Ymax - MyWW.Top) * YMyscl)
                iXo = CInt(Xo + (MyWW.X - .Xmin) * XMyScl)
                iY = CInt(Yo + (.Ymax - MyWW.L) * YMyscl)
                Dim myT As String
                Dim iWidth = CInt(MyWW.W * XMyScl)
                Dim iHeight = CInt(MyWW.L * YMyscl)
                iWidth = Max(5, iWidth)
                Dim MyDec As Integer
                If MODprojectInfo.GeneralInfo.UnitSystem = 1 Then myT = "ksf" : MyDec = 3 Else myT = MODprojectInfo.GeneralInfo.UnitS : MyDec = 1
                Try
                    Xo2 = iXo
                    Yo2 = iYo
                    ' Left Side
                    For I = 0 To MyWW.Nd
                        Y = CInt(Yo + (.Ymax - MyWW.EL(I)) * YMyscl)
                        ' For each node, the R entry at index MyN is plotted. A positive left-face
                        ' pressure moves the point left of the wall line.
                        X = CInt(iXo - MyWW.SpLI(I).R(MyN) * SCLDraw)
                        g.DrawLine(IMyDp, Xo2, Yo2, X, Y)
                        If Show_MinMax Then If MyWW.SpLI(I).R(MyN) <> MyWW.SpLJ(I).R(MyN) Then If MyWW.SpLI(I).R(MyN) > 0 Then _
                   g.DrawString(Round(MyWW.SpLI(I).R(MyN), MyDec) & " " & myT, font, myBrush, X - 55, Y - 12)
                        Xo2 = X
                        X = CInt(iXo - MyWW.SpLJ(I).R(MyN) * SCLDraw)
                        g.DrawLine(IMyDp, Xo2, Y, X, Y)
                        If Show_MinMax Then If MyWW.SpLI(I).R(MyN) <> MyWW.SpLJ(I).R(MyN) Then If MyWW.SpLJ(I).R(MyN) > 0 Then _
                   g.DrawString(Math.Round(MyWW.SpLJ(I).R(MyN), MyDec) & " " & myT, font, myBrush, X - 55, Y + 2)
                        Xo2 = X
                        Yo2 = Y
                    Next
                    ' Right Side
                Catch ex As Exception
                End Try
                ' The right face is drawn in its own Try block, so an exception on the left face
                ' does not stop it. Its start point is recomputed at the wall top on the baseline.
                iYo = CInt(Yo + (.Ymax - MyWW.Top) * YMyscl)
                iXo = CInt(Xo + (MyWW.X - .Xmin) * XMyScl)
                Try
                    Xo2 = iXo
                    Yo2 = iYo
                    For I = 0 To MyWW.Nd
                        Y = CInt(Yo + (.Ymax - MyWW.EL(I)) * YMyscl)
                        ' The sign is reversed here, so a positive right-face pressure moves the
                        ' point right of the wall line. Its labels are placed 10 px right of the
                        ' point.
                        X = CInt(iXo + MyWW.SpRI(I).R(MyN) * SCLDraw)
                        g.DrawLine(IMyDp, Xo2, Yo2, X, Y)
                        If Show_MinMax Then If MyWW.SpRI(I).R(MyN) <> MyWW.SpRJ(I).R(MyN) Then If MyWW.SpRI(I).R(MyN) > 0 Then _
                   g.DrawString(Round(MyWW.SpRI(I).R(MyN), MyDec) & " " & myT, font, myBrush, X + 10, Y - 12)
                        Xo2 = X
                        X = CInt(iXo + MyWW.SpRJ(I).R(MyN) * SCLDraw)
                        g.DrawLine(IMyDp, Xo2, Y, X, Y)
                        If Show_MinMax Then If MyWW.SpRI(I).R(MyN) <> MyWW.SpRJ(I).R(MyN) Then If MyWW.SpRJ(I).R(MyN) > 0 Then _
                   g.DrawString(Math.Round(MyWW.SpRJ(I).R(MyN), MyDec) & " " & myT, font, myBrush, X + 10, Y + 2)
                        Xo2 = X
                        Yo2 = Y
                    Next
                Catch ex As Exception
                End Try
            End If
        End With
        IMyDp.Dispose() : font.Dispose() : myBrush.Dispose() : myBrush2.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the shear diagram in dark blue, with VI/VJ divided by the wall's S value. It then
    ''' draws the ultimate left and right capacities (VultL/VultR) as dotted orange-red lines on
    ''' either side of the wall line.
    ''' </summary>
    Public Sub Draw_ShearP(ByRef target As Printing.PrintPageEventArgs, ByVal MyN As Integer, ByRef MyWW As Wall, MyG As MODgraphs.GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, MyHeight As Integer, MyWidth As Integer)
        Dim g As Graphics = target.Graphics
        Dim IMyDp As New System.Drawing.Pen(Color.DarkBlue)
        IMyDp.Width = 2
        Dim X As Integer, Xo2 As Integer
        Dim Y As Integer, Yo2 As Integer
        Dim iX As Integer, iXo As Integer
        Dim iY As Integer, iYo As Integer, iWidth As Integer, iHeight As Integer
        Dim jX As Integer, jXo As Integer
        Dim jY As Integer, jYo As Integer
        Dim I As Integer
        ' Draw pressures
        Dim font As New Font("Arial", 8, FontStyle.Regular)
        Dim IMyBrush As New SolidBrush(Color.Black)
        Dim myBrush2 As New SolidBrush(Color.Black)
        With MyG
            Dim XMyScl As Double = .ScaleX
            Dim YMyscl As Double = .ScaleY
            If .UseAutoScale Then
                XMyScl = (MyWidth - 40) / Abs(.Xmax - .Xmin)
                YMyscl = (MyHeight - 50) / Abs(.Ymax - .Ymin)
            End If
            If .ReverseY Then
                Dim myT As String
                Dim MyDec As Integer
                Dim myMin As Double, myMax As Double, myMaxZ As Integer, myMinZ As Integer
                If Show_MinMax Then
                    myMax = 0
                    myMin = 0
                    myMinZ = 0 : myMaxZ = 0
                    For I = 0 To MyWW.Nd
                        If MyWW.VI(I, MyN) > myMax Then myMax = MyWW.VI(I, MyN) : myMaxZ = I
                        If MyWW.VJ(I, MyN) > myMax Then myMax = MyWW.VJ(I, MyN) : myMaxZ = I
                        If MyWW.VI(I, MyN) < myMin Then myMin = MyWW.VI(I, MyN) : myMinZ = I
                        If MyWW.VJ(I, MyN) < myMin Then myMin = MyWW.VJ(I, MyN) : myMinZ = I
                    Next
                End If
                iYo = CInt(Yo + (.Ymax - MyWW.Top) * YMyscl)
                iXo = CInt(Xo + (MyWW.X - .Xmin) * XMyScl)
                iY = CInt(Yo + (.Ymax - MyWW.L) * YMyscl)
                iWidth = CInt(MyWW.W * XMyScl)
                iHeight = CInt(MyWW.L * YMyscl)
                iWidth = Max(5, iWidth)
                Try
                    Xo2 = iXo
                    Yo2 = iYo
                    For I = 0 To MyWW.Nd
                        Y = CInt(Yo + (.Ymax - MyWW.EL(I)) * YMyscl)
                        ' The double negation gives X = iXo + (V/S)·SCLDraw, so positive shear
                        ' plots to the right. For example, V = 12, S = 4 and SCLDraw = 10 put the
                        ' point 30 px right of the baseline.
                        X = CInt(iXo - (-MyWW.VI(I, MyN) / MyWW.S) * SCLDraw)
                        g.DrawLine(IMyDp, Xo2, Yo2, X, Y)
                        Xo2 = X
                        X = CInt(iXo - (-MyWW.VJ(I, MyN) / MyWW.S) * SCLDraw)
                        g.DrawLine(IMyDp, Xo2, Y, X, Y)
                        Xo2 = X
                        Yo2 = Y
                    Next
                Catch ex As Exception
                End Try
                If Show_MinMax Then
                    ' The label shows V/S rounded to 1 decimal. UnitSystem 1 uses "k/ft", and
                    ' other systems combine UnitF and UnitL.
                    If MODprojectInfo.GeneralInfo.UnitSystem = 1 Then myT = "k/ft" : Else myT = MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL
                    ' draw max Positive pressure
                    If (myMax > 0) Then
                        Y = CInt(Yo + (.Ymax - MyWW.EL(myMaxZ)) * YMyscl)
                        X = CInt(iXo - (-myMax / MyWW.S) * SCLDraw)
                        ' The positive peak sits to the right of the wall, so its label goes 10 px
                        ' further right. The negative peak's label goes 60 px to its left.
                        g.DrawString(Round(myMax / MyWW.S, 1) & " " & myT, font, IMyBrush, X + 10, Y - 7)
                    End If
                    If (myMin < 0) Then
                        Y = CInt(Yo + (.Ymax - MyWW.EL(myMinZ)) * YMyscl)
                        X = CInt(iXo - (-myMin / MyWW.S) * SCLDraw)
                        g.DrawString(Round(myMin / MyWW.S, 1) & " " & myT, font, IMyBrush, X - 60, Y - 7)
                    End If
                End If
                ' Draw Ultimate passive
                If Show_MinMax Then
                    ' myMax and myMin are reused here to hold the smallest VultR and the smallest
                    ' VultL. Each search is seeded with 1E10, so any smaller value replaces the
                    ' seed.
                    myMax = 1.0E+10 : myMin = 1.0E+10
                    myMaxZ = 0 : myMinZ = 0
                    For I = 0 To MyWW.Nd
                        If MyWW.VultR(I, MyN) < myMax Then myMax = MyWW.VultR(I, MyN) : myMaxZ = I
                        If MyWW.VultL(I, MyN) < myMin Then myMin = MyWW.VultL(I, MyN) : myMinZ = I
                    Next
                End If
                ' This pen change also applies to everything drawn after it in this routine.
                IMyDp.Color = Color.OrangeRed
                IMyDp.DashStyle = DashStyle.Dot
                iXo = CInt(Xo + (MyWW.X - .Xmin) * XMyScl)
                Xo2 = iXo
                Yo2 = CInt(Yo + (.Ymax - MyWW.Top) * YMyscl)
                Try
                    ' The first loop pass draws from the node-0 values at the wall-top height down
                    ' to node 0's elevation. The ultimate lines then use one value per node with
                    ' no horizontal step.
                    X = CInt(iXo - (MyWW.VultL(0, MyN) / MyWW.S) * SCLDraw)
                    iX = CInt(iXo + (MyWW.VultR(0, MyN) / MyWW.S) * SCLDraw)
                    For I = 0 To MyWW.Nd
                        Y = CInt(Yo + (.Ymax - MyWW.EL(I)) * YMyscl)
                        ' iXo is overwritten with the left-curve point on each pass, so Xo2 keeps
                        ' the fixed baseline. VultL is plotted leftward and VultR rightward.
                        iXo = CInt(Xo2 - (MyWW.VultL(I, MyN) / MyWW.S) * SCLDraw)
                        jX = CInt(Xo2 + (MyWW.VultR(I, MyN) / MyWW.S) * SCLDraw)
                        g.DrawLine(IMyDp, X, Yo2, iXo, Y)
                        g.DrawLine(IMyDp, iX, Yo2, jX, Y)
                        Yo2 = Y : X = iXo : iX = jX
                    Next
                Catch ex As Exception
                End Try
                If Show_MinMax Then
                    ' The labels are written only when the smallest capacity is positive. The
                    ' right-side minimum is labelled 10 px right of its point, and the left-side
                    ' minimum 60 px left of its point.
                    iX = CInt(Xo + (MyWW.X - .Xmin) * XMyScl)
                    If MODprojectInfo.GeneralInfo.UnitSystem = 1 Then myT = "k/ft" : Else myT = MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL
                    ' draw max Positive pressure
                    If (myMax > 0) Then
                        Y = CInt(Yo + (.Ymax - MyWW.EL(myMaxZ)) * YMyscl)
                        jX = CInt(iX - (-myMax / MyWW.S) * SCLDraw)
                        g.DrawString(Round(myMax / MyWW.S, 1) & " " & myT, font, IMyBrush, jX + 10, Y - 7)
                    End If
                    If (myMin > 0) Then
                        Y = CInt(Yo + (.Ymax - MyWW.EL(myMinZ)) * YMyscl)
                        jX = CInt(iX - (myMin / MyWW.S) * SCLDraw)
                        g.DrawString(Round(myMin / MyWW.S, 1) & " " & myT, font, IMyBrush, jX - 60, Y - 7)
                    End If
                End If
            End If
        End With
        IMyDp.Dispose() : font.Dispose() : IMyBrush.Dispose() : myBrush2.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the bending moment M/S as a black polyline with one point per node, with no J step. It
    ''' then draws the ultimate moments MultL/MultR in solid red on both sides of the wall line. MyG
    ''' is passed ByRef so the auto-scale written here reaches the caller.
    ''' </summary>
    Public Sub Draw_MomentP(ByRef target As Printing.PrintPageEventArgs, ByVal MyN As Integer, ByRef MyWW As Wall, ByRef MyG As MODgraphs.GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, MyHeight As Integer, MyWidth As Integer)
        Dim g As Graphics = target.Graphics
        Dim IMyDp As New System.Drawing.Pen(Color.Black)
        IMyDp.Width = 2
        Dim X As Integer, Xo2 As Integer
        Dim Y As Integer, Yo2 As Integer
        Dim iX As Integer, iXo As Integer
        Dim iY As Integer, iYo As Integer, iWidth As Integer, iHeight As Integer
        Dim jX As Integer, jXo As Integer
        Dim jY As Integer, jYo As Integer
        Dim I As Integer
        ' Draw pressures
        Dim font As New Font("Arial", 8, FontStyle.Regular)
        Dim myBrush As New SolidBrush(Color.Black)
        Dim myBrush2 As New SolidBrush(Color.Black)
        With MyG
            Dim XMyScl As Double = .ScaleX
            Dim YMyscl As Double = .ScaleY
            If .UseAutoScale Then
                XMyScl = (MyWidth - 40) / Abs(.Xmax - .Xmin)
                YMyscl = (MyHeight - 50) / Abs(.Ymax - .Ymin)
                ' NEED TO SAdjust screen scale
                .ScaleX = XMyScl
                .ScaleY = YMyscl
            End If

            If .ReverseY Then
                ' if Max momnent Positive find max positive 
                Dim myT As String
                Dim MyMinindex As Integer, MyMaxindex As Integer
                Dim MyMinValue As Double, MyMaxValue As Double
                If Show_MinMax Then
                    MyMaxValue = 0
                    MyMinValue = 0
                    MyMinindex = 0 : MyMaxindex = 0
                    For I = 0 To MyWW.Nd
                        If MyWW.M(I, MyN) > MyMaxValue Then MyMaxValue = MyWW.M(I, MyN) : MyMaxindex = I
                        If MyWW.M(I, MyN) < MyMinValue Then MyMinValue = MyWW.M(I, MyN) : MyMinindex = I
                    Next
                End If
                iYo = CInt(Yo + (.Ymax - MyWW.Top) * YMyscl)
                iXo = CInt(Xo + (MyWW.X - .Xmin) * XMyScl)
                iY = CInt(Yo + (.Ymax - MyWW.L) * YMyscl)
                iWidth = CInt(MyWW.W * XMyScl)
                iHeight = CInt(MyWW.L * YMyscl)
                iWidth = Max(5, iWidth)
                Try
                    Xo2 = iXo
                    Yo2 = iYo
                    For I = 0 To MyWW.Nd
                        Y = CInt(Yo + (.Ymax - MyWW.EL(I)) * YMyscl)
                        ' Positive moment plots to the left: X = iXo − (M/S)·SCLDraw. With M = 50,
                        ' S = 5 and SCLDraw = 4, the point is 40 px left of the baseline.
                        X = CInt(iXo - MyWW.M(I, MyN) / MyWW.S * SCLDraw)
                        g.DrawLine(IMyDp, Xo2, Yo2, X, Y)
                        Xo2 = X : Yo2 = Y
                    Next
                    If Show_MinMax Then
                        ' These labels are inside the same Try block as the curve, so an exception
                        ' in the loop also skips them. Each label shows −M/S rounded to 1 decimal.
                        If MODprojectInfo.GeneralInfo.UnitSystem = 1 Then myT = "k-ft/ft" Else myT = MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL
                        Y = CInt(Yo + (.Ymax - MyWW.EL(MyMinindex)) * YMyscl)
                        X = CInt(iXo - MyWW.M(MyMinindex, MyN) / MyWW.S * SCLDraw)
                        If MyWW.M(MyMinindex, MyN) < 0 Then
                            g.DrawString(Round(-MyWW.M(MyMinindex, MyN) / MyWW.S, 1) & " " & myT, font, myBrush, X + 10, Y - 7)
                        End If
                        Y = CInt(Yo + (.Ymax - MyWW.EL(MyMaxindex)) * YMyscl)
                        X = CInt(iXo - MyWW.M(MyMaxindex, MyN) / MyWW.S * SCLDraw)
                        If MyWW.M(MyMaxindex, MyN) > 0 Then
                            g.DrawString(Round(-MyWW.M(MyMaxindex, MyN) / MyWW.S, 1) & " " & myT, font, myBrush, X - 40, Y - 7)
                        End If
                    End If

                Catch ex As Exception
                End Try
                ' Draw Ultimate moment
                If Show_MinMax Then
                    ' The smallest MultR and the smallest MultL are searched for, each seeded with
                    ' 1E9, reusing the extreme-value variables.
                    MyMaxValue = 1.0E+9 : MyMinValue = 1.0E+9
                    MyMaxindex = 0 : MyMinindex = 0
                    For I = 0 To MyWW.Nd
                        If MyWW.MultR(I, MyN) < MyMaxValue Then MyMaxValue = MyWW.MultR(I, MyN) : MyMaxindex = I
                        If MyWW.MultL(I, MyN) < MyMinValue Then MyMinValue = MyWW.MultL(I, MyN) : MyMinindex = I
                    Next
                End If
                ' Only the colour changes, so the ultimate moment lines stay solid. The starting X
                ' values for both sides are taken from node 0 before the loop.
                IMyDp.Color = Color.Red
                iXo = CInt(Xo + (MyWW.X - .Xmin) * XMyScl)
                Xo2 = iXo
                Yo2 = CInt(Yo + (.Ymax - MyWW.Top) * YMyscl)
                X = CInt(iXo - MyWW.MultL(0, MyN) / MyWW.S * SCLDraw)
                iX = CInt(iXo + MyWW.MultR(0, MyN) / MyWW.S * SCLDraw)
                Try
                    For I = 0 To MyWW.Nd
                        Y = CInt(Yo + (.Ymax - MyWW.EL(I)) * YMyscl)
                        iXo = CInt(Xo2 - MyWW.MultL(I, MyN) / MyWW.S * SCLDraw)
                        jX = CInt(Xo2 + MyWW.MultR(I, MyN) / MyWW.S * SCLDraw)
                        g.DrawLine(IMyDp, X, Yo2, iXo, Y)
                        g.DrawLine(IMyDp, iX, Yo2, jX, Y)
                        Yo2 = Y : X = iXo : iX = jX
                    Next
                Catch ex As Exception
                End Try
                If Show_MinMax Then
                    iX = CInt(Xo + (MyWW.X - .Xmin) * XMyScl)
                    If MODprojectInfo.GeneralInfo.UnitSystem = 1 Then myT = "k ft/ft" Else myT = MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL
                    ' The ultimate-moment labels are printed in red to match their lines. A label
                    ' appears only when its minimum capacity is positive.
                    myBrush.Color = Color.Red
                    ' draw max Positive Moment
                    If (MyMaxValue > 0) Then
                        Y = CInt(Yo + (.Ymax - MyWW.EL(MyMaxindex)) * YMyscl)
                        jX = CInt(iX - (-MyMaxValue / MyWW.S) * SCLDraw)
                        g.DrawString(Round(MyMaxValue / MyWW.S, 1) & " " & myT, font, myBrush, jX + 10, Y - 7)
                    End If
                    ' draw max negative moment
                    If (MyMinValue > 0) Then
                        ' The left-side minimum MultL is labelled 60 px left of its point on the
                        ' left curve.
                        Y = CInt(Yo + (.Ymax - MyWW.EL(MyMinindex)) * YMyscl)
                        jX = CInt(iX - (MyMinValue / MyWW.S) * SCLDraw)
                        g.DrawString(Round(MyMinValue / MyWW.S, 1) & " " & myT, font, myBrush, jX - 60, Y - 7)
                    End If
                End If
            End If
        End With
        IMyDp.Dispose() : font.Dispose() : myBrush.Dispose() : myBrush2.Dispose()
    End Sub
End Module
