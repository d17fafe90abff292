' Draws an excavation cross-section onto a GDI+ canvas: soil layer bands, the excavated region
' measured against a reference surface, and the supports of each stage. Each routine maps world
' x/z to pixels the same way. It takes the origin MyXo/MyYo and scale ScaleX/ScaleY, or an
' auto-scale from the target size. A Reverse flag flips the sign and measures from the max instead
' of the min. DrawSupports walks a support array and dispatches on Type, and DrawSupport does the
' same for one support; both reach DrawTieback and module-level arrays such as Tiebacks, Struts,
' Slabs and Soils. Option Strict Off is what allows the late-bound target.Width/Height and the
' silent Double-to-Integer pixel rounding.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Drawing.Graphics
Imports NORNETO.clsExcavations

Partial Module ModMain

    Public Sub DrawLayerSurface(ByRef target As Object, ByRef MyS As Surface, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef Ds As DesignSection, ByRef MyFont As Font)

        Dim I As Integer
        Dim MyStage As Integer
        MyStage = Ds.StageCur
        Dim C As Integer
        ' C is an upper bound, not a count, and Pz is read with the same bound, so it must have at
        ' least as many points as Px.
        C = MyS.Px.GetUpperBound(0)
        Dim MyPx(C) As Double
        Dim MyPz(C) As Double

        For I = 0 To C
            MyPx(I) = MyS.Px(I)
            MyPz(I) = MyS.Pz(I)
        Next I

        ' The point count is passed as the upper bound C, and styling always comes from
        ' SurfaceSettings(0).
        DrawDataSeries(target, MyXo, MyYo, Ds.SurfaceSettings(0), Ds.GlobalXY, MyPx, MyPz, C, MyFont)


    End Sub

    ''' <summary>
    ''' Fills each soil band as a closed polygon. The band runs forward along surface I, then back
    ''' along surface I+1 in reverse order, so the outline never crosses itself. The fill is drawn
    ''' first and the outline over it.
    ''' </summary>
    Public Sub DrawFillArea(ByRef g As Graphics, ByRef target As Object, ByVal MyS() As Surface, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByVal MyXo As Integer, ByVal MyYo As Integer, ByVal MyB As Boring, ByRef Ds As DesignSection, ByRef MyFont As Font)

        Dim I As Integer
        Dim J As Integer
        Dim MyStage As Integer
        MyStage = Ds.StageCur
        Dim CU0 As Integer
        Dim CU1 As Integer
        Dim CUTot As Integer
        Dim MyPx(0) As Double
        Dim MyPz(0) As Double
        For I = 1 To Ds.Surfaces.GetUpperBound(0) - 1
            CU0 = MyS(I).Px.GetUpperBound(0)
            CU1 = MyS(I + 1).Px.GetUpperBound(0)
            ' Example: CU0=2 and CU1=3 give CUTot=6. Slots 0..2 hold surface I, and slots 3..6
            ' hold surface I+1 from its point 3 down to its point 0.
            CUTot = CU0 + CU1 + 1
            ReDim MyPx(CUTot)
            ReDim MyPz(CUTot)

            For J = 0 To CU0
                MyPx(J) = MyS(I).Px(J)
                MyPz(J) = MyS(I).Pz(J)
            Next J
            For J = 0 To CU1
                MyPx(CU0 + 1 + J) = MyS(I + 1).Px(CU1 - J)
                MyPz(CU0 + 1 + J) = MyS(I + 1).Pz(CU1 - J)
            Next J

            FillDataSeries(g, target, MyXo, MyYo, Ds.SurfaceSettings(0), Ds.GlobalXY, MyPx, MyPz, CUTot, Soils(MyB.Layers(I)).Color)
            DrawDataSeries(target, MyXo, MyYo, Ds.SurfaceSettings(0), Ds.GlobalXY, MyPx, MyPz, CUTot, MyFont)
        Next I

    End Sub

    ''' <summary>
    ''' Merges the stage's left and right excavation profiles into one x-sorted polyline. It adds
    ''' the reference surface's vertices to it, then finds the reference z (B) under every vertex.
    ''' Each segment is then filled: with MyBackFillColor where the profile lies at or above the
    ''' reference, white where below, and split at the crossing point.
    ''' </summary>
    Public Sub DrawExcavationSurface(ByRef g As Graphics, ByRef target As Object, ByVal MyST As Stage, ByVal MyS As Surface, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByVal MyXo As Integer, ByVal MyYo As Integer, ByVal MyBackFillColor As System.Drawing.Color)
        Dim I As Integer
        Dim J As Integer

        Dim C, D, N As Integer
        Dim TempX, TempZ As Double
        Dim CompX As Double = -1000110000.1

        Dim CS, CD As Integer
        CS = MyST.SurfaceL.GetUpperBound(0)
        CD = MyST.SurfaceR.GetUpperBound(0)
        C = MyS.Px.GetUpperBound(0)
        ' B keeps this size while PX/PZ grow below. Each reference vertex adds at most one point,
        ' so N can reach at most CS+CD+C+2, which is B's upper bound.
        Dim PX(CS + CD + 2 + C) As Double
        Dim PZ(CS + CD + 2 + C) As Double
        Dim B(CS + CD + 2 + C) As Double

        Dim Str As String
        For I = 0 To CS
            PX(I) = MyST.SurfaceL(I).X
            PZ(I) = MyST.SurfaceL(I).Y
        Next I

        For I = 0 To CD
            PX(CS + 1 + I) = MyST.SurfaceR(I).X
            PZ(CS + 1 + I) = MyST.SurfaceR(I).Y
        Next I

        ' N is the upper bound of the merged profile; D keeps its starting value for the sort.
        N = CD + CS + 1
        D = N
        For I = 0 To N
            Str = Str & PX(I) & " , " & PZ(I) & " , " & B(I) & vbCrLf
        Next I
        Str = ""


        ' Exchange sort into ascending x. Each swap moves the z value with its x so that points
        ' stay paired.
        For I = 0 To D - 1
            For J = I + 1 To D
                If PX(J) < PX(I) Then
                    TempX = PX(I)
                    TempZ = PZ(I)
                    PX(I) = PX(J)
                    PZ(I) = PZ(J)
                    PX(J) = TempX
                    PZ(J) = TempZ
                End If
            Next J
        Next I
        ' Only reference vertices strictly between two profile x values are inserted. Vertices at
        ' an existing x, or outside the profile's span, add nothing.
        For I = 0 To C
            TempX = MyS.Px(I)

            For J = 0 To N - 1
                If TempX > PX(J) And TempX < PX(J + 1) Then
                    N = N + 1
                    ReDim Preserve PX(N)
                    ReDim Preserve PZ(N)
                    For D = N To J + 1 Step -1
                        PX(D) = PX(D - 1)
                        PZ(D) = PZ(D - 1)
                    Next D
                    PX(J + 1) = TempX
                    Try
                        ' After the shift, PX(J+2) is the old right neighbour, so this slope is
                        ' taken across the original segment. Example: neighbours (0,0) and (10,-5)
                        ' with TempX=4 give slope -0.5 and z=-2.
                        TempZ = (PZ(J + 2) - PZ(J)) / (PX(J + 2) - PX(J))
                    Catch
                        TempZ = 0
                    End Try
                    PZ(J + 1) = PZ(J) + TempZ * (TempX - PX(J))
                    ' The For bound was fixed when the inner loop began, so the loop stops after
                    ' one insertion rather than scanning the shifted arrays with the old N.
                    Exit For
                End If
            Next J

        Next I

        For I = 0 To N
            Str = Str & PX(I) & " , " & PZ(I) & " , " & B(I) & vbCrLf
        Next I
        Str = ""

        ' Reference z at each profile x. Beyond either end it is clamped to the end point's z; in
        ' between it is interpolated linearly. Example: reference points (5,-2) and (10,-2) give
        ' B=-2 at x=7.
        For I = 0 To N
            If PX(I) <= MyS.Px(0) Then
                B(I) = MyS.Pz(0)
            ElseIf PX(I) >= MyS.Px(C) Then
                B(I) = MyS.Pz(C)
            Else
                For J = 0 To C - 1
                    If PX(I) >= MyS.Px(J) And PX(I) < MyS.Px(J + 1) Then
                        Try
                            TempZ = (MyS.Pz(J + 1) - MyS.Pz(J)) / (MyS.Px(J + 1) - MyS.Px(J))
                        Catch
                            TempZ = 0
                        End Try
                        B(I) = MyS.Pz(J) + TempZ * (PX(I) - MyS.Px(J))
                    End If
                Next J
            End If

        Next I
        For I = 0 To N
            Str = Str & PX(I) & " , " & PZ(I) & " , " & B(I) & vbCrLf
        Next I
        Str = Str
        Dim GP As New System.Drawing.Drawing2D.GraphicsPath
        Dim FS_XScale As Double = MyG.ScaleX
        Dim FS_YScale As Double = MyG.ScaleY
        Dim MyBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim MyPen As New System.Drawing.Pen(System.Drawing.Color.Red)
        MyPen.Width = 3
        ' Auto-scale fits the range into the target, leaving 40 px on the right and 50 px at the
        ' bottom. Example: a width of 840, MyXo of 40 and an x range of 20 give 38 px per unit.
        If MyG.UseAutoScale = True Then
            FS_XScale = (target.Width - MyXo - 40) / Abs(MyG.Xmax - MyG.Xmin)
            FS_YScale = (target.Height - MyYo - 50) / Abs(MyG.Ymax - MyG.Ymin)
        End If
        Dim X_Sign As Integer
        Dim MyXmin As Double
        Dim Y_Sign As Integer
        Dim MyYmin As Double
        ' With a reversed axis, the max value maps to the origin and values grow in the opposite
        ' pixel direction.
        If MyG.ReverseX = False Then X_Sign = 1 Else X_Sign = -1
        If MyG.ReverseY = False Then Y_Sign = 1 Else Y_Sign = -1
        If MyG.ReverseX = False Then MyXmin = MyG.Xmin Else MyXmin = MyG.Xmax
        If MyG.ReverseY = False Then MyYmin = MyG.Ymin Else MyYmin = MyG.Ymax
        Dim XA1 As Integer
        Dim XA2 As Integer
        Dim XB1 As Integer
        Dim XB2 As Integer
        Dim YA1 As Integer
        Dim YA2 As Integer
        Dim YB1 As Integer
        Dim YB2 As Integer
        Dim TA As Double ' angular coefficient
        Dim TB As Double 'angular coefficient
        Dim XC As Integer
        Dim YC As Integer

        GP.AddLine(0, 0, 1, 1)
        For I = 0 To N - 1
            ' Each profile segment becomes a vertical-sided quad: A is the profile edge and B is
            ' the reference edge at the same pixel x values.
            XA1 = MyXo + (PX(I) - MyXmin) * X_Sign * FS_XScale
            YA1 = MyYo + (PZ(I) - MyYmin) * Y_Sign * FS_YScale

            XA2 = MyXo + (PX(I + 1) - MyXmin) * X_Sign * FS_XScale
            YA2 = MyYo + (PZ(I + 1) - MyYmin) * Y_Sign * FS_YScale

            XB2 = XA2
            YB2 = MyYo + (B(I + 1) - MyYmin) * Y_Sign * FS_YScale

            XB1 = XA1
            YB1 = MyYo + (B(I) - MyYmin) * Y_Sign * FS_YScale

            GP.Reset()

            ' Both ends lie at or above the reference, so the whole quad is filled with the
            ' backfill colour. Ties at both ends land here.
            If PZ(I) >= B(I) And PZ(I + 1) >= B(I + 1) Then
                MyBrush.Color = MyBackFillColor
                GP.AddLine(XA1, YA1, XA2, YA2)
                GP.AddLine(XA2, YA2, XB2, YB2)
                GP.AddLine(XB2, YB2, XB1, YB1)
                GP.AddLine(XB1, YB1, XA1, YA1)
                g.FillPath(MyBrush, GP)
            ElseIf PZ(I) <= B(I) And PZ(I + 1) <= B(I + 1) Then
                MyBrush.Color = System.Drawing.Color.White
                GP.AddLine(XA1, YA1, XA2, YA2)
                GP.AddLine(XA2, YA2, XB2, YB2)
                GP.AddLine(XB2, YB2, XB1, YB1)
                GP.AddLine(XB1, YB1, XA1, YA1)
                g.FillPath(MyBrush, GP)
            Else
                ' The profile and reference cross inside this segment. Both edges are written as
                ' pixel-space lines so that their intersection can be found.
                Try
                    TA = (YA2 - YA1) / (XA2 - XA1)
                Catch
                    TA = 0
                End Try
                Try
                    TB = (YB2 - YB1) / (XB2 - XB1)
                Catch
                    TB = 0
                End Try


                Try
                    ' Because XB1 equals XA1, this reduces to XA1 + (YA1-YB1)/(TB-TA). Example: A
                    ' from (0,0) to (10,10) and B from (0,10) to (10,0) meet at (5,5). If the
                    ' slopes are equal, the result cannot convert to Integer, and the midpoint of
                    ' the profile edge is used instead.
                    XC = (YA1 - YB1 - XA1 * TA + XB1 * TB) / (TB - TA)
                    YC = YA1 + TA * (XC - XA1)
                Catch
                    XC = (XA1 + XA2) / 2
                    YC = (YA1 + YA2) / 2
                End Try

                ' The profile starts above and ends below: the triangle before the crossing gets
                ' backfill and the triangle after it gets white.
                If PZ(I) >= B(I) And PZ(I + 1) < B(I + 1) Then
                    MyBrush.Color = MyBackFillColor
                    GP.AddLine(XA1, YA1, XC, YC)
                    GP.AddLine(XC, YC, XB1, YB1)
                    GP.AddLine(XB1, YB1, XA1, YA1)
                    g.FillPath(MyBrush, GP)

                    GP.Reset()
                    GP.AddLine(XC, YC, XA2, YA2)
                    GP.AddLine(XA2, YA2, XB2, YB2)
                    GP.AddLine(XB2, YB2, XC, YC)
                    MyBrush.Color = System.Drawing.Color.White
                    g.FillPath(MyBrush, GP)
                ElseIf PZ(I) < B(I) And PZ(I + 1) >= B(I + 1) Then

                    MyBrush.Color = System.Drawing.Color.White
                    GP.AddLine(XA1, YA1, XC, YC)
                    GP.AddLine(XC, YC, XB1, YB1)
                    GP.AddLine(XB1, YB1, XA1, YA1)
                    g.FillPath(MyBrush, GP)


                    MyBrush.Color = MyBackFillColor
                    GP.Reset()
                    GP.AddLine(XC, YC, XA2, YA2)
                    GP.AddLine(XA2, YA2, XB2, YB2)
                    GP.AddLine(XB2, YB2, XC, YC)
                    g.FillPath(MyBrush, GP)
                Else

                End If
            End If
        Next I
        GP.Dispose()
        MyBrush.Dispose()
        MyPen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws every support in the array for the current stage. The transparency is never lower than
    ''' ShowTransparentMinSupports.
    ''' </summary>
    Public Sub DrawSupports(ByRef g As Graphics, ByVal MySP() As Support, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByVal MyXo As Integer, ByVal MyYo As Integer, ByVal SCLLOAD As Double, ByRef StageCur As Integer, ByRef ShowTransparentB As Boolean, ByRef TranLevel1 As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer, ByRef MyFont As Font, ByRef Ds As DesignSection)

        Dim N As Integer
        Dim I As Integer
        Dim Tran1 As Double
        N = MySP.GetUpperBound(0)
        Tran1 = Math.Max(ShowTransparentMinSupports, TranLevel1)
        For I = 0 To N
            ' Paper style fixes the alpha at 150 and skips supports that are inactive in this
            ' stage. Otherwise inactive supports are still drawn, in their own inactive style.
            If OptionDrawPaperStyle = True Then
                Tran1 = 150
                If MySP(I).IsActive(StageCur) = False Then GoTo Fine
            End If
            ' Type 0 is a tieback, or a helical anchor when both flags are set; types 1 and 2 both
            ' read the Struts array; a type outside 0–5 draws nothing.
            Select Case MySP(I).Type
                Case 0
                    If MySP(I).IsHelicalAnchor And EnableHelicalAnchors Then
                        ' The helical anchor is drawn through entry 0's Draw method, which is
                        ' given the entry selected by the support's Index.
                        HelicalAnchors(0).Draw(g, MySP(I), HelicalAnchors(MySP(I).Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, Tran1, ShowStressCheckB, ResultOptionB, MyFont)

                    Else
                        DrawTieback(g, MySP(I), Tiebacks(MySP(I).Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, Tran1, ShowStressCheckB, ResultOptionB, MyFont)

                    End If
                Case 1
                    DrawStrut(g, MySP(I), Struts(MySP(I).Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, Tran1, ShowStressCheckB, ResultOptionB, MyFont, Ds)
                Case 2
                    DrawRaker(g, MySP(I), Struts(MySP(I).Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, Tran1, ShowStressCheckB, ResultOptionB, MyFont, Ds)
                Case 3
                    DrawFloorSlab(g, MySP(I), Slabs(MySP(I).Index), StageCur, MyXo, MyYo, MyG, MyI, SCLLOAD, ShowTransparentB, Tran1, ShowStressCheckB, ResultOptionB, MyFont)
                Case 4
                    DrawFixedSupport(g, MySP(I), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, Tran1)
                Case 5
                    DrawSpringSupport(g, MySP(I), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, Tran1)
            End Select
Fine:

        Next
    End Sub
    ''' <summary>
    ''' Draws a single support with the same dispatch as DrawSupports. It has no paper-style skip,
    ''' and the transparency level is passed in unchanged.
    ''' </summary>
    Public Sub DrawSupport(ByRef g As Graphics, ByVal MySP As Support, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByVal MyXo As Integer, ByVal MyYo As Integer, ByVal SCLLOAD As Double, ByRef StageCur As Integer, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer, ByRef MyFont As Font, ByRef Ds As DesignSection)
        Select Case MySP.Type
            Case 0
                If MySP.IsHelicalAnchor And EnableHelicalAnchors Then
                    HelicalAnchors(0).Draw(g, MySP, HelicalAnchors(MySP.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, TranLevel, ShowStressCheckB, ResultOptionB, MyFont)
                Else
                    DrawTieback(g, MySP, Tiebacks(MySP.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, TranLevel, ShowStressCheckB, ResultOptionB, MyFont)
                End If
            Case 1
                DrawStrut(g, MySP, Struts(MySP.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, TranLevel, ShowStressCheckB, ResultOptionB, MyFont, Ds)
            Case 2
                DrawRaker(g, MySP, Struts(MySP.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, TranLevel, ShowStressCheckB, ResultOptionB, MyFont, Ds)
            Case 3
                DrawFloorSlab(g, MySP, Slabs(MySP.Index), StageCur, MyXo, MyYo, MyG, MyI, SCLLOAD, ShowTransparentB, TranLevel, ShowStressCheckB, ResultOptionB, MyFont)
            Case 4
                DrawFixedSupport(g, MySP, StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, TranLevel)
            Case 5
                DrawSpringSupport(g, MySP, StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, TranLevel)
        End Select
    End Sub
    ''' <summary>
    ''' Draws one tieback. The head is at (X,Z); the free length runs back along Angle, and the bond
    ''' zone covers a further Lfix beyond it. The bond zone is drawn as a thick bar and the strand
    ''' as a thin line from the bond end to the head. The prestress and GEO/STR check labels are
    ''' added when they apply.
    ''' </summary>
    Public Sub DrawTieback(ByRef g As Graphics, ByVal MySP As Support, ByVal MyTB As Tieback, ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer, ByRef MyFont As Font)

        Dim MyPen As New System.Drawing.Pen(System.Drawing.Color.DimGray)
        Dim Ty As Single
        Dim Tx As Single
        Dim J_STR As String
        Dim J_STR1 As String
        Dim MyBrushs As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim FS_XScale As Double = MyG.ScaleX
        Dim FS_YScale As Double = MyG.ScaleY
        Dim X_Sign As Integer
        Dim MyXmin As Double
        Dim Y_SIgn As Integer
        Dim MyYmin As Double
        If MyG.ReverseX = False Then X_Sign = 1 Else X_Sign = -1
        If MyG.ReverseY = False Then Y_SIgn = 1 Else Y_SIgn = -1
        If MyG.ReverseX = False Then MyXmin = MyG.Xmin Else MyXmin = MyG.Xmax
        If MyG.ReverseY = False Then MyYmin = MyG.Ymin Else MyYmin = MyG.Ymax
        Dim XOrg As Integer
        Dim XF As Integer
        Dim YOrg As Integer
        Dim YF As Integer
        XOrg = Xo + (MySP.X - MyXmin) * X_Sign * FS_XScale
        YOrg = Yo + (MySP.Z - MyYmin) * Y_SIgn * FS_YScale

        ' Example: Angle 30°, Lfree 10 and Lfix 5 put the free-length end at X-8.66, Z-5 and the
        ' bond end at X-12.99, Z-7.5 in world units before scaling.
        XF = Xo + (MySP.X - MySP.Lfree * Cos(MySP.Angle * Math.PI / 180) - MyXmin) * X_Sign * FS_XScale
        YF = Yo + (MySP.Z - MySP.Lfree * Sin(MySP.Angle * Math.PI / 180) - MyYmin) * Y_SIgn * FS_YScale

        Dim XFZ As Integer
        Dim YFZ As Integer


        XFZ = Xo + (MySP.X - (MySP.Lfree + MySP.Lfix) * Cos(MySP.Angle * Math.PI / 180) - MyXmin) * X_Sign * FS_XScale
        YFZ = Yo + (MySP.Z - (MySP.Lfree + MySP.Lfix) * Sin(MySP.Angle * Math.PI / 180) - MyYmin) * Y_SIgn * FS_YScale

        MyPen.Color = System.Drawing.Color.DimGray
        MyPen.DashStyle = Drawing2D.DashStyle.Dash



        ' An inactive tieback's bond zone stays a 6 px dashed gray bar.
        MyPen.Width = 6
        If MySP.IsActive(MyStage) = True Then
            MyPen.DashStyle = Drawing2D.DashStyle.Solid
            MyPen.Color = System.Drawing.Color.Black
            MyPen.Width = 8
            If OptionDrawPaperStyle = True Then MyPen.Width = 4
            ' The bar is at least as wide as the bond diameter scaled to pixels.
            MyPen.Width = MAX(MyPen.Width, (MyTB.Dfix * MyI.ConvDX * FS_XScale))
            If ShowTransparentB = True Then
                ' FromArgb needs the alpha to be within 0–255, so TranLevel must stay in that
                ' range.
                MyPen.Color = System.Drawing.Color.FromArgb(TranLevel, MyPen.Color.R, MyPen.Color.G, MyPen.Color.B)
            End If
            ' This black bar is drawn first. The coloured bar drawn over it is 2 px narrower,
            ' which leaves a 1 px black border on each side.
            g.DrawLine(MyPen, XFZ, YFZ, XF, YF)

            MyPen.Color = MyTB.FixColor
            MyPen.Width = MyPen.Width - 2
        End If

        If ShowTransparentB = True Then MyPen.Color = System.Drawing.Color.FromArgb(TranLevel, MyPen.Color.R, MyPen.Color.G, MyPen.Color.B)

        ' If the stress colour lookup throws here, the bar keeps its previous colour.
        Try
            If ShowStressCheckB = True And MySP.IsActive(MyStage) = True Then
                MyPen.Color = SupportStressColor(MySP, MyStage, 2, ResultOptionB)

            End If
        Catch ex As Exception

        End Try

        g.DrawLine(MyPen, XFZ, YFZ, XF, YF)
        MyPen.Width = 2
        MyPen.Color = System.Drawing.Color.DimGray
        ' The strand is drawn from the bond end to the head, so it overlaps the bond bar, and it
        ' is 2 px wide. Its colour is StrandColor when the tieback is active, or else DimGray, and
        ' the stress check can override it.
        If MySP.IsActive(MyStage) = True Then
            MyPen.Color = MyTB.StrandColor

        End If
        If ShowTransparentB = True Then
            MyPen.Color = System.Drawing.Color.FromArgb(TranLevel, MyPen.Color.R, MyPen.Color.G, MyPen.Color.B)
        End If
        If MySP.IsActive(MyStage) = True And ShowStressCheckB = True Then
            MyPen.Color = SupportStressColor(MySP, MyStage, 1, ResultOptionB)

        End If
        g.DrawLine(MyPen, XFZ, YFZ, XOrg, YOrg)
        If MySP.IsPrestressed(MyStage) = True And MySP.IsActive(MyStage) = True Then
            ' The label shows the stage prestress divided by S, rounded, with force-per-length
            ' units. It is centred on the bond zone by moving it left about 5 px per character.
            J_STR = "p " & Round(MySP.Prestress(MyStage) / MySP.S) & " " & MyI.UnitF & "/" & MyI.UnitL
            Tx = (XFZ + XF) / 2 - J_STR.Length * 5
            Ty = (YFZ + YF) / 2 - 6
            g.DrawString(J_STR, MyFont, MyBrushs, Tx, Ty)
        End If
        If MySP.IsActive(MyStage) = True And ShowStressCheckB = True And Show_MinMax = True Then
            ' The label shows the stage value by default. Show_Envelopes replaces it with the
            ' stage envelope, and Show_GlobalEnvelopes wins if set, because it is checked last.
            J_STR1 = Math.Round(MySP.StressCheckGEO(MyStage), 3)
            If Show_Envelopes = True Then J_STR1 = Math.Round(MySP.StressCheckMaxGEO, 3)
            If Show_GlobalEnvelopes = True Then J_STR1 = Math.Round(MySP.StressCheckMaxGEOGlobal, 3)
            J_STR1 = "GEO= " & J_STR1

            Dim ANGFACT As Double
            ' ANGFACT is 1 when the cosine is positive and 0 when it is negative. The text block
            ' then ends at the bond end, or starts there, keeping it on the outer side of the
            ' anchor.
            ANGFACT = Cos(MySP.Angle * Math.PI / 180) / Abs(Cos(MySP.Angle * Math.PI / 180))
            If ANGFACT < 0 Then ANGFACT = 0

            Dim J_STR2 As String
            J_STR2 = Math.Round(MySP.StressCheckSTR(MyStage), 3)
            If Show_Envelopes = True Then J_STR2 = Math.Round(MySP.StressCheckMaxSTR, 3)
            If Show_GlobalEnvelopes = True Then J_STR2 = Math.Round(MySP.StressCheckMaxSTRGlobal, 3)
            J_STR2 = "STR= " & J_STR2

            J_STR = J_STR1 & vbCrLf & J_STR2

            ' The text is measured with a 200 px wrap width and centred vertically on the bond
            ' end.
            Tx = XFZ - g.MeasureString(J_STR, MyFont, 200).ToSize.Width * ANGFACT
            Ty = YFZ - 0.5 * g.MeasureString(J_STR, MyFont, 200).ToSize.Height
            g.DrawString(J_STR, MyFont, MyBrushs, Tx, Ty)

        End If
        MyPen.Dispose()
        MyBrushs.Dispose()
    End Sub

End Module
