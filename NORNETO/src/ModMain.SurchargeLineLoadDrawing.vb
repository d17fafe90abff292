' Draws surcharge strips, wall surcharges and point line loads onto a chart Graphics surface for
' one construction stage. Each routine maps model X and Z to window pixels with the same rule: the
' pixel is Xo + (value − origin) × direction × scale, and a reversed axis uses Xmax or Ymax as the
' origin with direction −1. Load components are scaled by the caller's load scale and drawn as
' leaders through DrawLeader. A load that is active in the stage is drawn solid, two pixels wide
' and coloured; an inactive load is drawn dashed, one pixel wide and dim gray. When transparency
' is on, the pen's alpha is replaced by TranLevel. Each routine creates its own pen and brush and
' disposes of them at the end.
Partial Module ModMain
    Public Sub DrawSurcharge(ByRef g As System.Drawing.Graphics, ByVal MySU As Surcharge, ByVal MyStage As Integer,
                             ByVal Xo As Integer, ByVal Yo As Integer,
                             ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation,
                             ByVal SCLLoad As Double, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFont As System.Drawing.Font, ByVal MyC As System.Drawing.Color)
        'Xo, Yo = graph zero coordinates in window coordinates

        Dim i, X1, Y1, X2, Y2, X0, Y0, X_prev, Y_prev, x1_prev, y1_prev As Integer
        ' Scale factors convert model units to pixels. For example, with Xmin 0, ScaleX 10 and Xo
        ' 50, a point at x = 5 maps to 50 + 5·10 = 100, and with ReverseX the same point maps to
        ' 50 + (5 − Xmax)·(−10).
        Dim ScaleX, ScaleY As Double
        Dim ScaleLoad As Double = SCLLoad

        Dim FontSize As Integer = 8

        Dim MyPenGirder As New System.Drawing.Pen(Color.DimGray)
        Dim MyBrushCTR As New System.Drawing.SolidBrush(MyC)

        'coordinates and Factors 
        ScaleX = MyG.ScaleX
        ScaleY = MyG.ScaleY

        'define X and Y directions
        Dim DirX As Integer
        Dim DirY As Integer
        Dim OriginX As Double
        Dim OriginY As Double

        If MyG.ReverseX = False Then
            DirX = 1
            OriginX = MyG.Xmin
        Else
            DirX = -1
            OriginX = MyG.Xmax
        End If

        If MyG.ReverseY = False Then
            DirY = 1
            OriginY = MyG.Ymin
        Else
            DirY = -1
            OriginY = MyG.Ymax
        End If

        Dim I1 As Integer

        '******************************************
        'Start of the code
        '******************************************

        MyPenGirder.Width = 1
        X1 = CInt(Xo + (MySU.X(0) - OriginX) * DirX * ScaleX)
        Y1 = CInt(Yo + (MySU.Z(0, 0) - OriginY) * DirY * ScaleY)

        MyPenGirder.Color = MyC
        ' Both the pen and the brush fall back to dim gray for a stage in which this surcharge is
        ' not active. The pen is set again inside the drawing branch below.
        If MySU.IsActive(MyStage) = False Then MyPenGirder.Color = System.Drawing.Color.DimGray : MyBrushCTR.Color = System.Drawing.Color.DimGray

        If ShowTransparentB = True Then
            ' FromArgb keeps the RGB of the current colour and only swaps the alpha, so TranLevel
            ' must lie in 0–255 or FromArgb throws.
            MyPenGirder.Color = System.Drawing.Color.FromArgb(TranLevel, MyPenGirder.Color.R, MyPenGirder.Color.G, MyPenGirder.Color.B)
            MyBrushCTR.Color = System.Drawing.Color.FromArgb(TranLevel, MyBrushCTR.Color.R, MyBrushCTR.Color.G, MyBrushCTR.Color.B)
        End If

        ' Only plain strip surcharges are drawn here; surface and on-wall surcharges are skipped,
        ' and on-wall ones are handled by DrawWallSurcharge.
        If MySU.IsSurface = False And MySU.IsOnWall = False Then
            Dim myx(0 To 1) As Double
            Dim myz(0 To 1) As Double
            Dim myqx(0 To 1) As Double
            Dim myqz(0 To 1) As Double

            myx(0) = MySU.X(0)
            myz(0) = MySU.Z(0, MyStage)
            myqx(0) = MySU.qX(0, MyStage)
            myqz(0) = MySU.qZ(0, MyStage)
            myx(1) = MySU.X(1)
            myz(1) = MySU.Z(1, MyStage)
            myqz(1) = MySU.qZ(1, MyStage)
            myqx(1) = MySU.qX(1, MyStage)

            'to draw applied surcharge 
            X_prev = CInt(Xo + (myx(0) - OriginX) * DirX * ScaleX)
            Y_prev = CInt(Yo + (myz(0) - OriginY) * DirY * ScaleY)
            x1_prev = X_prev
            y1_prev = Y_prev

            If MySU.IsActive(MyStage) = True Then
                MyPenGirder.Color = MyC
                MyPenGirder.Width = 2
                MyPenGirder.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
            Else
                MyPenGirder.Color = System.Drawing.Color.DimGray
                MyPenGirder.Width = 1
                MyPenGirder.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
            End If

            If ShowTransparentB = True Then
                MyPenGirder.Color = System.Drawing.Color.FromArgb(TranLevel, MyPenGirder.Color.R, MyPenGirder.Color.G, MyPenGirder.Color.B)
            End If
            Dim Angle As Double

            ' For each of the two ends, the base is the load's application point and the tail is
            ' offset by −q·ScaleLoad. Joining the tails and joining the bases of consecutive ends
            ' outlines the load diagram.
            For I1 = 0 To 1
                X1 = CInt(Xo + (myx(I1) - OriginX) * DirX * ScaleX)
                Y1 = CInt(Yo + (myz(I1) - OriginY) * DirY * ScaleY)
                X2 = CInt(X1 - myqx(I1) * ScaleLoad)
                Y2 = CInt(Y1 - myqz(I1) * ScaleLoad)

                ' The leader direction is π/2 − atan(qx/qz). A purely vertical load (qx = 0) gives
                ' Angle 0 and a leader at π/2. If qz is 0 and qx is not, the Double division gives
                ' ±Infinity, and atan then gives ±π/2.
                Angle = System.Math.Atan(myqx(I1) / myqz(I1))
                Dim NewThickness As Double

                ' The magnitude is the vector length rounded to three decimals; for example, qx 3
                ' and qz 4 give 5. It sets both the leader length (5 × ScaleLoad) and the value
                ' passed for its label.
                NewThickness = Math.Round((myqx(I1) ^ 2 + myqz(I1) ^ 2) ^ 0.5, 3)
                DrawLeader(g, X1, Y1, NewThickness * ScaleLoad, (Math.PI / 2) - Angle, FontSize, 0, NewThickness, MyPenGirder, MyFont)

                g.DrawLine(MyPenGirder, X2, Y2, X_prev, Y_prev) 'connect two end with a line
                g.DrawLine(MyPenGirder, X1, Y1, x1_prev, y1_prev) 'connect two end with a line

                X_prev = X2
                Y_prev = Y2

                x1_prev = X1
                y1_prev = Y1
            Next

            'Add Dimension
            If myqx(0) = 0 And myqx(1) = 0 Then
                If myz(0) = myz(1) And myqz(0) = myqz(1) Then
                    I1 = 0
                    X1 = CInt(Xo + (myx(I1) - OriginX) * DirX * ScaleX)
                    Y1 = CInt(Yo + (myz(I1) - OriginY) * DirY * ScaleY)
                    Angle = System.Math.Atan(myqx(I1) / myqz(I1))
                    X0 = CInt(Xo + (myx(1) - OriginX) * DirX * ScaleX)
                    Y0 = Y1
                    Dim NewThickness As Double

                    NewThickness = Math.Round((myqx(0) ^ 2 + myqz(0) ^ 2) ^ 0.5, 3)

                    ' Arrows are placed every 50 px strictly inside the strip. For example, with
                    ' X1 = 100 and X0 = 260 they land at 150 and 200. The loop runs only if X0 −
                    ' X1 ≥ 100, so with a reversed X axis, where X0 < X1, none are drawn. An empty
                    ' string is passed where the end leaders pass the magnitude.
                    For i = X1 + 50 To X0 - 50 Step 50
                        DrawLeader(g, i, Y0, NewThickness * ScaleLoad, (Math.PI / 2) - Angle, FontSize, 0, "", MyPenGirder, MyFont)
                    Next
                End If
            End If
        End If
        MyPenGirder.Dispose()
        MyBrushCTR.Dispose()
    End Sub

    ''' <summary>
    ''' Same drawing scheme as DrawSurcharge, but only for surcharges flagged as on the wall. It
    ''' uses a fixed red colour instead of a caller-supplied one and draws no intermediate arrows.
    ''' </summary>
    Public Sub DrawWallSurcharge(ByRef g As System.Drawing.Graphics, ByVal MySU As Surcharge, ByVal MyStage As Integer,
                             ByVal Xo As Integer, ByVal Yo As Integer,
                             ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation,
                             ByVal SCLLOAD As Double, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFont As System.Drawing.Font)
        'Xo, Yo = graph zero coordinates in window coordinates

        Dim X1, Y1, X2, Y2, X_prev, Y_prev, x1_prev, y1_prev As Integer
        Dim ScaleX, ScaleY As Double
        Dim ScaleLoad As Double = SCLLOAD

        Dim FontSize As Integer = 8

        Dim MyPenBarPlate As New System.Drawing.Pen(Color.DimGray)
        Dim MyBrushCTR As New System.Drawing.SolidBrush(System.Drawing.Color.Red)

        'coordinates and Factors 
        ScaleX = MyG.ScaleX
        ScaleY = MyG.ScaleY

        'define X and Y directions
        Dim DirX As Integer
        Dim DirY As Integer
        Dim OriginX As Double
        Dim OriginY As Double
        Dim NumSeg As Integer = 0

        If MyG.ReverseX = False Then
            DirX = 1
            OriginX = MyG.Xmin
        Else
            DirX = -1
            OriginX = MyG.Xmax
        End If

        If MyG.ReverseY = False Then
            DirY = 1
            OriginY = MyG.Ymin
        Else
            DirY = -1
            OriginY = MyG.Ymax
        End If

        Dim I1 As Integer

        '******************************************
        'Start of the code
        '******************************************

        MyPenBarPlate.Width = 1
        X1 = CInt(Xo + (MySU.X(0) - OriginX) * DirX * ScaleX)
        Y1 = CInt(Yo + (MySU.Z(0, 0) - OriginY) * DirY * ScaleY)

        MyPenBarPlate.Color = Color.Red
        ' An inactive stage turns both the pen and the brush dim gray before the transparency
        ' step.
        If MySU.IsActive(MyStage) = False Then MyPenBarPlate.Color = System.Drawing.Color.DimGray : MyBrushCTR.Color = System.Drawing.Color.DimGray

        If ShowTransparentB = True Then
            MyPenBarPlate.Color = System.Drawing.Color.FromArgb(TranLevel, MyPenBarPlate.Color.R, MyPenBarPlate.Color.G, MyPenBarPlate.Color.B)
            MyBrushCTR.Color = System.Drawing.Color.FromArgb(TranLevel, MyBrushCTR.Color.R, MyBrushCTR.Color.G, MyBrushCTR.Color.B)
        End If

        If MySU.IsOnWall = True Then
            Dim myx(0 To 0) As Double
            Dim myz(0 To 0) As Double
            Dim myqx(0 To 0) As Double
            Dim myqz(0 To 0) As Double

            myx(0) = MySU.X(0)
            myz(0) = MySU.Z(0, MyStage)
            myqx(0) = MySU.qX(0, MyStage)
            myqz(0) = MySU.qZ(0, MyStage)

            ' The single-element arrays are grown to two elements. ReDim Preserve keeps element 0,
            ' and index NumSeg = 1 then receives the second end, so the loop below visits exactly
            ' ends 0 and 1.
            NumSeg = 1
            ReDim Preserve myx(0 To NumSeg)
            ReDim Preserve myz(0 To NumSeg)
            ReDim Preserve myqx(0 To NumSeg)
            ReDim Preserve myqz(0 To NumSeg)
            myx(NumSeg) = MySU.X(1)
            myz(NumSeg) = MySU.Z(1, MyStage)
            myqz(NumSeg) = MySU.qZ(1, MyStage)
            myqx(NumSeg) = MySU.qX(1, MyStage)

            'to draw applied surcharge 
            X_prev = CInt(Xo + (myx(0) - OriginX) * DirX * ScaleX)
            Y_prev = CInt(Yo + (myz(0) - OriginY) * DirY * ScaleY)
            x1_prev = X_prev
            y1_prev = Y_prev

            If MySU.IsActive(MyStage) = True Then
                MyPenBarPlate.Color = System.Drawing.Color.Red
                MyPenBarPlate.Width = 2
                MyPenBarPlate.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
            Else
                MyPenBarPlate.Color = System.Drawing.Color.DimGray
                MyPenBarPlate.Width = 1
                MyPenBarPlate.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
            End If

            If ShowTransparentB = True Then
                MyPenBarPlate.Color = System.Drawing.Color.FromArgb(TranLevel, MyPenBarPlate.Color.R, MyPenBarPlate.Color.G, MyPenBarPlate.Color.B)
            End If
            Dim Angle As Double

            For I1 = 0 To NumSeg
                X1 = CInt(Xo + (myx(I1) - OriginX) * DirX * ScaleX)
                Y1 = CInt(Yo + (myz(I1) - OriginY) * DirY * ScaleY)
                X2 = CInt(X1 - myqx(I1) * ScaleLoad)
                Y2 = CInt(Y1 - myqz(I1) * ScaleLoad)

                ' This uses the same leader angle rule as the strip surcharge: π/2 − atan(qx/qz).
                Angle = System.Math.Atan(myqx(I1) / myqz(I1))
                Dim NewThickness As Double

                NewThickness = Math.Round((myqx(I1) ^ 2 + myqz(I1) ^ 2) ^ 0.5, 3)
                DrawLeader(g, X1, Y1, NewThickness * ScaleLoad, (Math.PI / 2) - Angle, FontSize, 0, NewThickness, MyPenBarPlate, MyFont)

                ' The two lines join the tails and the bases of end 0 and end 1, forming the load
                ' outline.
                g.DrawLine(MyPenBarPlate, X2, Y2, X_prev, Y_prev) 'connect two end with a line
                g.DrawLine(MyPenBarPlate, X1, Y1, x1_prev, y1_prev) 'connect two end with a line

                X_prev = X2
                Y_prev = Y2

                x1_prev = X1
                y1_prev = Y1
            Next

        End If
        MyPenBarPlate.Dispose()
        MyBrushCTR.Dispose()
    End Sub

    Public Sub DrawLineLoads(ByRef g As System.Drawing.Graphics, ByVal MyL() As LineLoad, ByVal MyStage As Integer,
                             ByVal Xo As Integer, ByVal Yo As Integer,
                             ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation,
                             ByVal SCLLOAD As Double, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFont As System.Drawing.Font)
        Dim i As Integer
        ' Each load is drawn inside its own Try, so one load that throws is skipped and the rest
        ' are still drawn. An empty array has an upper bound of −1, and nothing is drawn.
        For i = 0 To MyL.GetUpperBound(0)
            Try
                DrawLineLoad(g, MyL(i), MyStage, Xo, Yo, MyG, MyI, SCLLOAD, ShowTransparentB, TranLevel, MyFont)
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Draws one point load at (X, Z of the stage) as a leader whose length is the load magnitude
    ''' times the load scale, and puts a marker on the application point.
    ''' </summary>
    Public Sub DrawLineLoad(ByRef g As System.Drawing.Graphics, ByVal MyL As LineLoad, ByVal MyStage As Integer,
                           ByVal Xo As Integer, ByVal Yo As Integer,
                           ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation,
                           ByVal SCLLOAD As Double, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFont As System.Drawing.Font)
        'Xo, Yo = graph zero coordinates in window coordinates

        Dim X1, Y1 As Integer
        Dim ScaleX, ScaleY As Double
        Dim ScaleLoad As Double = SCLLOAD

        Dim FontSize As Integer = 8

        Dim MyPenRakerPile As New System.Drawing.Pen(Color.DimGray)
        Dim MyBrushCTR As New System.Drawing.SolidBrush(System.Drawing.Color.Red)

        'coordinates and Factors 
        ScaleX = MyG.ScaleX
        ScaleY = MyG.ScaleY

        'define X and Y directions
        Dim DirX As Integer
        Dim DirY As Integer
        Dim OriginX As Double
        Dim OriginY As Double

        If MyG.ReverseX = False Then
            DirX = 1
            OriginX = MyG.Xmin
        Else
            DirX = -1
            OriginX = MyG.Xmax
        End If

        If MyG.ReverseY = False Then
            DirY = 1
            OriginY = MyG.Ymin
        Else
            DirY = -1
            OriginY = MyG.Ymax
        End If

        '******************************************
        'Start of the code
        '******************************************

        MyPenRakerPile.Width = 1
        X1 = CInt(Xo + (MyL.X - OriginX) * DirX * ScaleX)
        Y1 = CInt(Yo + (MyL.Z(MyStage) - OriginY) * DirY * ScaleY)

        MyPenRakerPile.Color = Color.Red

        Dim DimToX, Angle As Double

        Dim dataseriesTMP As New MODgraphs.DataSeriesSettings
        Try
            ' If FindAnglefromX throws, the exception is swallowed and Angle keeps its default of
            ' 0. This angle is passed to DrawLeader directly, without the π/2 − Angle step used
            ' for surcharges.
            Angle = Mod_Math.FindAnglefromX(MyL.Px(MyStage), MyL.Pz(MyStage), 0, 0)
        Catch ex As Exception

        End Try

        ' This size is always replaced by 4 in both branches below, because each branch sets
        ' MarkSize again.
        dataseriesTMP.MarkSize = 3

        If MyL.IsActive(MyStage) = True Then
            MyPenRakerPile.Width = 2
            MyPenRakerPile.Color = Color.Red
            MyPenRakerPile.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid

            dataseriesTMP.ForeColor = System.Drawing.Color.Red
            dataseriesTMP.BackColor = System.Drawing.Color.White
            ' An active load's marker uses a white back colour; an inactive one does not, and only
            ' its dim gray outline colour is set.
            dataseriesTMP.UseBackColor = True

            dataseriesTMP.MarkSize = 4
            dataseriesTMP.MarkStyle = 4

        Else
            MyPenRakerPile.Width = 1
            MyPenRakerPile.Color = System.Drawing.Color.DimGray
            MyPenRakerPile.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash

            dataseriesTMP.ForeColor = System.Drawing.Color.DimGray
            dataseriesTMP.BackColor = System.Drawing.Color.White
            dataseriesTMP.UseBackColor = False

            dataseriesTMP.MarkSize = 4
            dataseriesTMP.MarkStyle = 4

        End If

        ' Transparency affects the pen and the brush only. The marker colours in dataseriesTMP
        ' keep full opacity.
        If ShowTransparentB = True Then
            MyPenRakerPile.Color = System.Drawing.Color.FromArgb(TranLevel, MyPenRakerPile.Color.R, MyPenRakerPile.Color.G, MyPenRakerPile.Color.B)
            MyBrushCTR.Color = System.Drawing.Color.FromArgb(TranLevel, MyBrushCTR.Color.R, MyBrushCTR.Color.G, MyBrushCTR.Color.B)
        End If

        ' The magnitude is rounded to three decimals, as for surcharges. For example, Px 6 and Pz
        ' 8 give 10, drawn 10 × ScaleLoad long and passed as the leader's value.
        DimToX = Math.Round((MyL.Px(MyStage) ^ 2 + MyL.Pz(MyStage) ^ 2) ^ 0.5, 3)
        DrawLeader(g, X1, Y1, DimToX * ScaleLoad, Angle, FontSize, 0, DimToX, MyPenRakerPile, MyFont)
        ' The marker is drawn after the leader, so it sits on top of the leader's start point.
        DrawMark(g, X1, Y1, dataseriesTMP)
        MyPenRakerPile.Dispose()
        MyBrushCTR.Dispose()

    End Sub

End Module
