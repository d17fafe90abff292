' Keeps a wall element's per-stage data aligned and draws the element in elevation for one
' construction stage. Each element holds two parallel per-stage arrays, IsActive and WallProperty.
' The stage methods remove or duplicate entry iST in both arrays, and the array overloads apply
' that to every element so all elements keep the same stage count. Draw reads WallProperty(MyN) to
' pick a wall definition from MyWW, draws the wall body, then draws bars, ties, spirals or a steel
' section depending on the wall type, and finally draws no-tension face lines for slave elements.
' Model coordinates become pixels as Xo + (x - Xmin) * ScaleX and Yo + (Ymax - y) * ScaleY.
Imports NORNETO.MODelements
Imports NORNETO.MODgraphs
Imports NORNETO.MODprojectInfo
Imports NORNETO.MOD_Concrete
Imports System.Math
Imports NORNETO.Wall
Imports NORNETO.MOD_BaseLine
Imports NORNETO.MOD_LINKS
Imports NORNETO.mod_DiaphragmDesign
Imports NORNETO.Mod_Math
Imports NORNETO.ModMain
Imports NORNETO.MOD_Connect
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MOD_INF
Imports NORNETO.MOD_APPL
Imports NORNETO.MOD_WallSection


Partial Module MOD_WallElements
    Partial Public Class WallElement

        'WE.DeleteStage(iST)
        Public Sub DeleteStage(ByRef iST As Integer)

            ' Entries are removed only while the upper bound is above zero, so the last remaining
            ' stage entry is kept. Any exception from either removal is caught and ignored.
            Dim n As Integer
            n = IsActive.GetUpperBound(0)
            If n > 0 Then
                Try
                    Mod_Math.Array_RemoveItem(IsActive, iST)
                    Mod_Math.Array_RemoveItem(WallProperty, iST)
                Catch ex As Exception
                End Try
            End If

        End Sub

        ' WE.InsertStage(iST)
        Public Sub InsertStage(ByRef iST)

            ' Inserts the current value of stage iST back at index iST, so the new stage starts
            ' with the same active flag and wall index as stage iST. Errors, such as an
            ' out-of-range iST, are caught and ignored.
            Try
                Mod_Math.Array_InsertPoint(IsActive, IsActive(iST), iST)
                Mod_Math.Array_InsertPoint(WallProperty, WallProperty(iST), iST)
            Catch ex As Exception
            End Try

        End Sub

        'WEM.AddStage()
        Public Sub AddStage(ByRef WE() As WallElement)

            ' Calls each element's parameterless AddStage in turn, so every element gains a stage
            ' together.
            Dim i As Integer
            For i = 0 To WE.GetUpperBound(0)
                WE(i).AddStage()
            Next

        End Sub

        ''' <summary>
        ''' Removes stage iST from every element so that each element's stage arrays keep the same
        ''' length and the same stage meaning by index.
        ''' </summary>
        Public Sub DeleteStage(ByRef iST As Integer, ByRef WE() As WallElement)

            Dim i As Integer
            For i = 0 To WE.GetUpperBound(0)
                WE(i).DeleteStage(iST)
            Next

        End Sub
        ''' <summary>
        ''' Duplicates stage iST in every element, keeping stage indices aligned across the whole
        ''' element list.
        ''' </summary>
        Public Sub InsertStage(ByRef iST As Integer, ByRef WE() As WallElement)

            Dim i As Integer
            For i = 0 To WE.GetUpperBound(0)
                WE(i).InsertStage(iST)
            Next

        End Sub

        ''' <summary>
        ''' Draws this element for stage MyN. Xo and Yo are the pixel origin, and DS supplies the
        ''' no-tension option. The pens and brushes created here are disposed at the end.
        ''' </summary>
        Public Sub Draw(ByRef g As Graphics, ByRef MyN As Integer, ByRef MyWW() As Wall, ByRef MyG As GraphSetting, ByVal Xo As Double, ByVal Yo As Double, _
                         ByRef ShowTransparentB As Boolean, ByRef TranLevel1 As Integer, ByRef MyFont As Font, ByRef DS As DesignSection)


            ' The stage's wall index is clamped to the range 0 to the upper bound of MyWW, so an
            ' out-of-range value still draws with the nearest wall definition. For example, with
            ' five walls a stored 7 becomes 4 and a stored -1 becomes 0.
            Dim iD As Integer = WallProperty(MyN)
            iD = Min(iD, MyWW.GetUpperBound(0))
            iD = Max(iD, 0)

            ' Active stages use a solid black pen. Inactive stages use a dark gray dashed pen.
            Dim coul As New Pen(Color.Black)
            If Not IsActive(MyN) Then
                coul.Dispose()
                coul = New Pen(Color.DarkGray, 1)
                coul.DashStyle = Drawing2D.DashStyle.Dash
            End If
            ' The pen width is set to 1 in both cases. Later bar drawing widens it.
            coul.Width = 1

            Dim xg0, yg0, xg1, yg1 As Integer
            Dim xg0b, yg0b, xg1b, xg1c As Integer 'points for reinforcement drawing (Extended)

            Dim bb = New SolidBrush(Color.Black)
            Dim bb2 = New SolidBrush(Color.Black)

            Dim sx = MyG.ScaleX
            Dim sy = MyG.ScaleY

            ' From here on, a runtime error in any statement skips that statement and drawing
            ' continues.
            On Error Resume Next
            Dim W1, D1 As Integer
            Dim TranLevel As Double
            ' The alpha used for transparency is the larger of the global ShowTransparentMinWalls
            ' and the level passed by the caller.
            TranLevel = ShowTransparentMinWalls
            TranLevel = Max(TranLevel, TranLevel1)
            ' The wall body and all reinforcement are drawn only when ReverseY is set. Otherwise
            ' only the no-tension face lines further down can appear.
            If MyG.ReverseY Then

                ' yg0 is the pixel row of the wall top and yg1 the row of its bottom, Top - L. For
                ' example, with Ymax=0, Top=-2, L=10, sy=20 and Yo=50, yg0=90 and yg1=290.
                yg0 = Yo + (MyG.Ymax - Top) * sy
                yg1 = Yo + (MyG.Ymax - (Top - L)) * sy

                xg0 = Xo + (X - MyG.Xmin) * sx

                ' D1 is the wall width in pixels and W1 the wall length in pixels. The width is
                ' raised to at least 5 pixels so that thin walls stay visible.
                D1 = MyWW(iD).W * sx
                W1 = L * sy
                D1 = Max(5, D1)

                bb.Color = Color.LightGray

                ' Both the outline pen and the fill brush take the transparency alpha and keep
                ' their RGB colour.
                If ShowTransparentB Then
                    coul.Color = Color.FromArgb(CInt(TranLevel), coul.Color.R, coul.Color.G, coul.Color.B)
                    bb.Color = Color.FromArgb(CInt(TranLevel), bb.Color.R, bb.Color.G, bb.Color.B)
                End If

                Dim Xf As Integer
                Dim SetYreinf As Boolean
                Dim Pileoffset As Double
                'calculate slab location reacordingly to slab offset pile option

                If MyWW(iD).WallType = 0 Or MyWW(iD).WallType = 3 Then
                    ' For wall types 0 and 3 with a pile offset, a second body is drawn at X +
                    ' PileOffset. Setting Xf to 1 makes the loop below run twice.
                    If MyWW(iD).UsePileOffset Then
                        SetYreinf = True
                        Xf = 1
                        xg1b = Xo + (X + MyWW(iD).PileOffset - MyG.Xmin) * sx
                    End If
                End If

                ' Inactive stages get only the outline, with no fill.
                If Me.IsActive(MyN) Then g.FillRectangle(bb, xg0, yg0, D1, W1)
                g.DrawRectangle(coul, xg0, yg0, D1, W1)

                'Pile-diaphragm and rt-wall
                Dim Reinforced, IsDiaphragm, IsRT_Wall As Boolean
                ' Flags select the detail to draw. Reinforced means a steel beam section.
                ' IsDiaphragm alone means diaphragm bars. IsDiaphragm together with IsRT_Wall
                ' means the RT-wall bar layout.
                Reinforced = False
                IsDiaphragm = False
                IsRT_Wall = False
                ' Types 0, 2 and 3 draw a steel section, or the RT-wall layout when
                ' UseReinforcement is set. Type 4 is a diaphragm. Type 5 draws a steel section
                ' only. Types 1, 7 and any other type draw only the body.
                Select Case MyWW(iD).WallType
                    Case 0
                        Reinforced = True
                        If MyWW(iD).UseReinforcement Then
                            Reinforced = False
                            IsDiaphragm = True
                            IsRT_Wall = True
                        End If
                    Case 1
                    Case 2
                        Reinforced = True
                        If MyWW(iD).UseReinforcement Then
                            Reinforced = False
                            IsDiaphragm = True
                            IsRT_Wall = True
                        End If
                    Case 3
                        Reinforced = True
                        If MyWW(iD).UseReinforcement Then
                            Reinforced = False
                            IsDiaphragm = True
                            IsRT_Wall = True
                        End If
                    Case 4
                        IsDiaphragm = True
                        IsRT_Wall = False
                    Case 5
                        Reinforced = True
                    Case 7

                End Select
                ' Ratio turns section dimensions such as cover, bar diameter, spacing and beam
                ' depth into model length. It is 12 when UnitSystem is below 2, and otherwise
                ' 1/ConvDX. For example, ConvDX=0.01 gives Ratio=100, so a cover of 5 becomes
                ' 0.05.
                Dim Ratio As Double = 12
                If MODprojectInfo.GeneralInfo.UnitSystem >= 2 Then
                    Ratio = 1 / MODprojectInfo.GeneralInfo.ConvDX 'unit in m or in cm
                End If

                Dim db, Yr, xs, xe, x1, x2 As Double
                Dim ny As Integer

                ' These arrays hold, for each diaphragm section, its top elevation and its base
                ' elevation.
                Dim maxwsection As Integer = MyWW(iD).Diaphragm.GetUpperBound(0)
                Dim ig As Integer
                Dim xmaxwsectiondepth(maxwsection) As Double
                Dim xmaxwsectiondepthbase(maxwsection) As Double
                Dim i As Integer, ic As Integer
                ' The first pass (i=0) draws at X with Pileoffset 0. The second pass runs only for
                ' pile-offset walls.
                For i = 0 To Xf
                    ' On the second pass Pileoffset is set, so every later X + Pileoffset term
                    ' draws the detail at the offset body. Its outline is drawn here.
                    If i = 1 And SetYreinf Then
                        xg0 = xg1b
                        Pileoffset = MyWW(iD).PileOffset
                        If Me.IsActive(MyN) Then g.FillRectangle(bb, xg1b, yg0, D1, W1)
                        g.DrawRectangle(coul, xg1b, yg0, D1, W1)
                    End If


                    ' Inactive stages skip all reinforcement and steel-section detail. On the
                    ' second pass the offset outline has already been drawn by this point.
                    If Not Me.IsActive(MyN) Then Continue For


                    ' Walls that are not diaphragms jump straight to the steel-section drawing.
                    If Not IsDiaphragm Then GoTo nextelement

                    'Diaphragms or reinforced baseline
                    If Not IsRT_Wall Then 'diaphragm

                        ' Sections stack downward from Top. Each section starts where the previous
                        ' one ended and is Lslabsection(ic) long, but never goes below Top - L,
                        ' and the last section is forced to end at Top - L. For example, Top=0,
                        ' L=10 and lengths 4, 4, 4 give 0 to -4, -4 to -8, and -8 to -10.
                        If MyWW(iD).UseMultipleSlabs And MyWW(iD).Diaphragm.GetUpperBound(0) > 0 Then
                            xmaxwsectiondepth(0) = Top
                            xmaxwsectiondepthbase(0) = xmaxwsectiondepth(0) - MyWW(iD).Lslabsection(0)
                            xmaxwsectiondepthbase(0) = Max(xmaxwsectiondepthbase(0), Top - L)
                            For ic = 1 To maxwsection
                                xmaxwsectiondepth(ic) = xmaxwsectiondepthbase(ic - 1)
                                xmaxwsectiondepthbase(ic) = xmaxwsectiondepth(ic) - MyWW(iD).Lslabsection(ic)
                                xmaxwsectiondepthbase(ic) = Max(xmaxwsectiondepthbase(ic), Top - L)
                                If ic = maxwsection Then
                                    xmaxwsectiondepthbase(ic) = Top - L
                                End If
                            Next
                            For ic = 0 To maxwsection
                                ' Sections squeezed to zero height by the clamp are skipped
                                ' entirely.
                                If xmaxwsectiondepthbase(ic) = xmaxwsectiondepth(ic) Then GoTo NextDiaphragm
                                ' Top-face bars are drawn at the left face, from the section base
                                ' up to its top. The offset arguments are taken from Ctop.
                                For ny = 0 To MyWW(iD).Diaphragm(ic).RTop.GetUpperBound(0)
                                    Draw_Reinforcement(g, MyG, MyWW(iD).Diaphragm(ic).RTop(ny), _
                                                                        X + Pileoffset, X + Pileoffset, _
                                                                        xmaxwsectiondepthbase(ic), xmaxwsectiondepth(ic), _
                                                                        MyWW(iD).Diaphragm(ic).Ctop(ny), _
                                                                        -MyWW(iD).Diaphragm(ic).Ctop(0), _
                                                                        MyWW(iD).Diaphragm(ic).Ctop(0), _
                                                                        Xo, Yo, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                                Next
                                ' Bottom-face bars are drawn at the right face, X + Pileoffset +
                                ' W, from the section top down to its base. The signs of the two
                                ' Ctop(0) arguments are swapped relative to the top face.
                                For ny = 0 To MyWW(iD).Diaphragm(ic).RBot.GetUpperBound(0)
                                    Draw_Reinforcement(g, MyG, MyWW(iD).Diaphragm(ic).RBot(ny), _
                                                                        X + Pileoffset + MyWW(iD).W, X + Pileoffset + MyWW(iD).W, _
                                                                        xmaxwsectiondepth(ic), xmaxwsectiondepthbase(ic), _
                                                                        MyWW(iD).Diaphragm(ic).Cbot(ny), _
                                                                        MyWW(iD).Diaphragm(ic).Ctop(0), _
                                                                        -MyWW(iD).Diaphragm(ic).Ctop(0), _
                                                                        Xo, Yo, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                                Next
                                ' Transverse bars are drawn only when their area and both spacings
                                ' are positive.
                                If MyWW(iD).Diaphragm(ic).Rv.Ast <= 0 Or MyWW(iD).Diaphragm(ic).Sv <= 0 Or MyWW(iD).Diaphragm(ic).Sh <= 0 Then GoTo NextDiaphragm
                                ' Transverse bars span between the two faces. Each end is inset by
                                ' cover minus the face bar's diameter, converted with Ratio.
                                xs = X + Pileoffset + (MyWW(iD).Diaphragm(ic).Ctop(0) - MyWW(iD).Diaphragm(ic).RTop(0).D) / Ratio
                                xe = X + Pileoffset + MyWW(iD).W - (MyWW(iD).Diaphragm(ic).Cbot(0) - MyWW(iD).Diaphragm(ic).RBot(0).D) / Ratio
                                xg0 = Xo + (xs - MyG.Xmin) * sx
                                xg1 = Xo + (xe - MyG.Xmin) * sx


                                ' db is the bar thickness in pixels. Bars thinner than half a
                                ' pixel are not drawn, and the pen is at least 1 pixel wide.
                                db = MyWW(iD).Diaphragm(ic).Rv.D * sy / Ratio 'rebar section in cm or in in
                                If db < 0.5 Then GoTo NextDiaphragm


                                coul.Width = Max(db, 1)
                                For Yr = xmaxwsectiondepth(ic) To xmaxwsectiondepthbase(ic) Step -MyWW(iD).Diaphragm(ic).Sv / Ratio
                                    yg1 = Yo + (MyG.Ymax - Yr) * sy
                                    g.DrawLine(coul, xg0, yg1, xg1, yg1)
                                Next
NextDiaphragm:
                                ' After section ic, the pen colour becomes gray level (ic+1)*25,
                                ' capped at 255, with the same alpha. Section 0 therefore uses the
                                ' original pen colour, section 1 uses 25, section 2 uses 50, and
                                ' so on.
                                ig = (ic + 1) * 25
                                ig = Min(ig, 255)
                                coul.Color = Color.FromArgb(coul.Color.A, ig, ig, ig)
                            Next

                        Else
                            'only one section
                            For ny = 0 To MyWW(iD).Diaphragm(0).RTop.GetUpperBound(0)
                                ' A single section covers Top - L to Top. Unlike the multi-section
                                ' branch, the second offset argument uses Ctop(ny) of each bar.
                                Draw_Reinforcement(g, MyG, MyWW(iD).Diaphragm(0).RTop(ny), _
                                                X + Pileoffset, X + Pileoffset, _
                                                Top - L, Top, _
                                                MyWW(iD).Diaphragm(0).Ctop(ny), _
                                                 -MyWW(iD).Diaphragm(0).Ctop(ny), _
                                                   MyWW(iD).Diaphragm(0).Ctop(0), _
                                                   Xo, Yo, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                            Next

                            For ny = 0 To MyWW(iD).Diaphragm(0).RBot.GetUpperBound(0)
                                Draw_Reinforcement(g, MyG, MyWW(iD).Diaphragm(0).RBot(ny), _
                                                X + Pileoffset + MyWW(iD).W, X + Pileoffset + MyWW(iD).W, _
                                                  Top, Top - L, _
                                                   MyWW(iD).Diaphragm(0).Cbot(ny), _
                                                      MyWW(iD).Diaphragm(0).Ctop(0), _
                                                      -MyWW(iD).Diaphragm(0).Ctop(0), _
                                                       Xo, Yo, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)

                            Next

                            ' Skipping to nextsheet leaves the longitudinal bars drawn but omits
                            ' the transverse lines.
                            If MyWW(iD).Diaphragm(0).Rv.Ast <= 0 Or MyWW(iD).Diaphragm(0).Sv <= 0 Or MyWW(iD).Diaphragm(0).Sh <= 0 Then GoTo nextsheet
                            xs = X + Pileoffset + (MyWW(iD).Diaphragm(0).Ctop(0) - MyWW(iD).Diaphragm(0).RTop(0).D) / Ratio
                            xe = X + Pileoffset + MyWW(iD).W - (MyWW(iD).Diaphragm(0).Cbot(0) - MyWW(iD).Diaphragm(0).RBot(0).D) / Ratio
                            xg0 = Xo + (xs - MyG.Xmin) * sx
                            xg1 = Xo + (xe - MyG.Xmin) * sx


                            db = MyWW(iD).Diaphragm(0).Rv.D * sy / Ratio 'rebar section in cm or in in
                            If db < 0.5 Then GoTo nextsheet

                            coul.Width = Max(db, 1)
                            ' The first transverse line sits half a spacing below Top, then
                            ' repeats every Sv/Ratio down to Top - L. For example, Top=0, Sv=20
                            ' and Ratio=100 give lines at -0.1, -0.3, -0.5 and so on.
                            For Yr = Top - 0.5 * MyWW(iD).Diaphragm(0).Sv / Ratio To Top - L Step -MyWW(iD).Diaphragm(0).Sv / Ratio
                                yg1 = Yo + (MyG.Ymax - Yr) * sy
                                g.DrawLine(coul, xg0, yg1, xg1, yg1)
                            Next

nextsheet:

                        End If

                    Else 'rt-wall

                        'lateral steel reinforcement 
                        If MyWW(iD).UseMultipleSlabs And MyWW(iD).Diaphragm.GetUpperBound(0) > 0 Then
                            ' RT-wall sections stack the same way as diaphragm sections and are
                            ' clamped at Top - L. However, the last section is not forced down to
                            ' Top - L.
                            maxwsection = MyWW(iD).Diaphragm.GetUpperBound(0)
                            xmaxwsectiondepth(0) = Top
                            xmaxwsectiondepthbase(0) = xmaxwsectiondepth(0) - MyWW(iD).Lslabsection(0)
                            xmaxwsectiondepthbase(0) = Max(xmaxwsectiondepthbase(0), Top - L)
                            For ic = 1 To maxwsection
                                xmaxwsectiondepth(ic) = xmaxwsectiondepthbase(ic - 1)
                                xmaxwsectiondepthbase(ic) = xmaxwsectiondepth(ic) - MyWW(iD).Lslabsection(ic)
                                xmaxwsectiondepthbase(ic) = Max(xmaxwsectiondepthbase(ic), Top - L)
                            Next

                            For ic = 0 To maxwsection
                                If xmaxwsectiondepthbase(ic) = xmaxwsectiondepth(ic) Then GoTo NextDiaphragmRT
                                ' The two face bars both use RTop(0), once at the left face and
                                ' once at the right face.
                                Draw_Reinforcement(g, MyG, MyWW(iD).Diaphragm(ic).RTop(0), _
                                               X + Pileoffset, X + Pileoffset, _
                                               xmaxwsectiondepthbase(ic), xmaxwsectiondepth(ic), _
                                               MyWW(iD).Diaphragm(ic).Ctop(0), _
                                               -MyWW(iD).Diaphragm(ic).Ctop(0), _
                                               MyWW(iD).Diaphragm(ic).Ctop(0), _
                                               Xo, Yo, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)

                                Draw_Reinforcement(g, MyG, MyWW(iD).Diaphragm(ic).RTop(0), _
                                                   X + Pileoffset + MyWW(iD).W, X + Pileoffset + MyWW(iD).W, _
                                                   xmaxwsectiondepth(ic), xmaxwsectiondepthbase(ic), _
                                                   MyWW(iD).Diaphragm(ic).Ctop(0), _
                                                   MyWW(iD).Diaphragm(ic).Ctop(0), _
                                                   -MyWW(iD).Diaphragm(ic).Ctop(0), _
                                                   Xo, Yo, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)

                                ' db is reused here as the angle step 2π/NRtop(0). Intermediate
                                ' bars are placed at centre minus x1·cos(angle) for angles db
                                ' through π - db, where x1 is half the width less the cover, which
                                ' projects a ring of bars onto the elevation. For example, NRtop=8
                                ' gives angles π/4, π/2 and 3π/4, so bars sit at -0.707x1, 0 and
                                ' +0.707x1 from the centre.
                                db = 2 * PI / MyWW(iD).Diaphragm(ic).NRtop(0)
                                x2 = X + Pileoffset + MyWW(iD).W / 2
                                x1 = MyWW(iD).W / 2 - MyWW(iD).Diaphragm(ic).Ctop(0) / Ratio
                                For Yr = db To PI - db Step db
                                    xs = x2 - x1 * Cos(Yr)
                                    Draw_Reinforcement(g, MyG, MyWW(iD).Diaphragm(ic).RTop(0), _
                                                     xs, xs, _
                                                   xmaxwsectiondepthbase(ic), xmaxwsectiondepth(ic), _
                                                   MyWW(iD).Diaphragm(ic).Ctop(0), _
                                                   -MyWW(iD).Diaphragm(ic).Ctop(0), _
                                                   MyWW(iD).Diaphragm(ic).Ctop(0), _
                                                   Xo, Yo, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                                Next
                                ' Non-spiral RT walls get straight horizontal ties, like
                                ' diaphragms. Spiral RT walls get a zigzag.
                                If Not MyWW(iD).Diaphragm(ic).IsSpiral Then
                                    ' Ties need both a positive spacing and a positive bar
                                    ' diameter.
                                    If MyWW(iD).Diaphragm(ic).Sv <= 0 Or MyWW(iD).Diaphragm(ic).Rv.D <= 0 Then GoTo NextDiaphragmRT
                                    xs = X + Pileoffset + (MyWW(iD).Diaphragm(ic).Ctop(0) - MyWW(iD).Diaphragm(ic).RTop(0).D) / Ratio
                                    xe = X + Pileoffset + MyWW(iD).W - (MyWW(iD).Diaphragm(ic).Cbot(0) - MyWW(iD).Diaphragm(ic).RBot(0).D) / Ratio
                                    xg0 = Xo + (xs - MyG.Xmin) * sx
                                    xg1 = Xo + (xe - MyG.Xmin) * sx

                                    db = MyWW(iD).Diaphragm(ic).Rv.D * sy / Ratio 'rebar section in cm or in in
                                    If db < 0.5 Then GoTo NextDiaphragmRT

                                    coul.Width = Max(db, 1)
                                    For Yr = xmaxwsectiondepth(ic) To xmaxwsectiondepthbase(ic) Step -MyWW(iD).Diaphragm(ic).Sv / Ratio
                                        yg1 = Yo + (MyG.Ymax - Yr) * sy
                                        g.DrawLine(coul, xg0, yg1, xg1, yg1)
                                    Next

                                Else 'spiral
                                    ' Each spacing step draws one zigzag. The first line runs from
                                    ' the left end at Yr to the right end half a spacing lower.
                                    ' The second runs back to the left end one full spacing lower.
                                    ' xg1c holds a pixel row here.
                                    If MyWW(iD).Diaphragm(ic).Sv <= 0 Then GoTo NextDiaphragmRT 'no transv reinf.
                                    db = MyWW(iD).Diaphragm(ic).Rv.D * sy / Ratio
                                    If db < 0.5 Then GoTo NextDiaphragmRT
                                    xs = X + Pileoffset + (MyWW(iD).Diaphragm(ic).Ctop(0) - MyWW(iD).Diaphragm(ic).RTop(0).D) / Ratio
                                    xe = X + Pileoffset + MyWW(iD).W - (MyWW(iD).Diaphragm(ic).Cbot(0) - MyWW(iD).Diaphragm(ic).RBot(0).D) / Ratio
                                    xg0 = Xo + (xs - MyG.Xmin) * sx
                                    xg1 = Xo + (xe - MyG.Xmin) * sx
                                    Dim Sv As Double = 0.5 * MyWW(iD).Diaphragm(ic).Sv / Ratio
                                    For Yr = xmaxwsectiondepth(ic) To xmaxwsectiondepthbase(ic) Step -MyWW(iD).Diaphragm(ic).Sv / Ratio
                                        yg1 = Yo + (MyG.Ymax - Yr) * sy
                                        yg0b = Yo + (MyG.Ymax - Yr + Sv) * sy
                                        xg1c = Yo + (MyG.Ymax - Yr + 2 * Sv) * sy
                                        g.DrawLine(coul, xg0, yg1, xg1, yg0b)
                                        g.DrawLine(coul, xg1, yg0b, xg0, xg1c)
                                    Next
                                End If
NextDiaphragmRT:
                                ' The pen's current ARGB is applied unchanged, so RT-wall sections
                                ' keep one colour rather than shading by section.
                                coul.Color = Color.FromArgb(coul.Color.A, coul.Color.R, coul.Color.G, coul.Color.B)
                            Next

                        Else

                            ' A single RT section uses the full height Top - L to Top for the face
                            ' bars and the projected ring bars.
                            Draw_Reinforcement(g, MyG, MyWW(iD).Diaphragm(0).RTop(0), _
                                                      X + Pileoffset, X + Pileoffset, _
                                                      Top - L, Top, _
                                                      MyWW(iD).Diaphragm(0).Ctop(0), _
                                                       -MyWW(iD).Diaphragm(0).Ctop(0), _
                                                         MyWW(iD).Diaphragm(0).Ctop(0), _
                                                         Xo, Yo, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)

                            Draw_Reinforcement(g, MyG, MyWW(iD).Diaphragm(0).RTop(0), _
                                                        X + Pileoffset + MyWW(iD).W, X + Pileoffset + MyWW(iD).W, _
                                                          Top, Top - L, _
                                                           MyWW(iD).Diaphragm(0).Ctop(0), _
                                                           MyWW(iD).Diaphragm(0).Ctop(0), _
                                                           -MyWW(iD).Diaphragm(0).Ctop(0), _
                                                           Xo, Yo, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)

                            ' This uses the same angle step and projection as the multi-section
                            ' case, over the full wall height.
                            db = 2 * PI / MyWW(iD).Diaphragm(0).NRtop(0)
                            x2 = X + Pileoffset + MyWW(iD).W / 2
                            x1 = MyWW(iD).W / 2 - MyWW(iD).Diaphragm(0).Ctop(0) / Ratio
                            For Yr = db To PI - db Step db
                                xs = x2 - x1 * Cos(Yr)
                                Draw_Reinforcement(g, MyG, MyWW(iD).Diaphragm(0).RTop(0), _
                                                   xs, xs, _
                                                     Top - L, Top, _
                                                     MyWW(iD).Diaphragm(0).Ctop(0), _
                                                      -MyWW(iD).Diaphragm(0).Ctop(0), _
                                                      MyWW(iD).Diaphragm(0).Ctop(0), _
                                                      Xo, Yo, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                            Next
                            ' Non-spiral walls need a positive spacing and bar diameter before
                            ' drawing straight ties.
                            If Not MyWW(iD).Diaphragm(0).IsSpiral Then
                                If MyWW(iD).Diaphragm(0).Sv <= 0 Or MyWW(iD).Diaphragm(0).Rv.D <= 0 Then GoTo nextsheetb
                                xs = X + Pileoffset + (MyWW(iD).Diaphragm(0).Ctop(0) - MyWW(iD).Diaphragm(0).RTop(0).D) / Ratio
                                xe = X + Pileoffset + MyWW(iD).W - (MyWW(iD).Diaphragm(0).Cbot(0) - MyWW(iD).Diaphragm(0).RBot(0).D) / Ratio
                                xg0 = Xo + (xs - MyG.Xmin) * sx
                                xg1 = Xo + (xe - MyG.Xmin) * sx


                                db = MyWW(iD).Diaphragm(0).Rv.D * sy / Ratio 'rebar section in cm or in in
                                If db < 0.5 Then GoTo nextsheetb

                                coul.Width = Max(db, 1)
                                ' Ties start half a spacing below Top and repeat every Sv/Ratio
                                ' down to Top - L.
                                For Yr = Top - 0.5 * MyWW(iD).Diaphragm(0).Sv / Ratio To Top - L Step -MyWW(iD).Diaphragm(0).Sv / Ratio
                                    yg1 = Yo + (MyG.Ymax - Yr) * sy
                                    g.DrawLine(coul, xg0, yg1, xg1, yg1)
                                Next

                            Else 'spiral
                                ' Without a positive spacing there is no transverse reinforcement
                                ' to draw.
                                If MyWW(iD).Diaphragm(0).Sv <= 0 Then GoTo nextsheetb 'no transv reinf.
                                db = MyWW(iD).Diaphragm(0).Rv.D * sy / Ratio
                                If db < 0.5 Then GoTo nextsheetb
                                xs = X + Pileoffset + (MyWW(iD).Diaphragm(0).Ctop(0) - MyWW(iD).Diaphragm(0).RTop(0).D) / Ratio
                                xe = X + Pileoffset + MyWW(iD).W - (MyWW(iD).Diaphragm(0).Cbot(0) - MyWW(iD).Diaphragm(0).RBot(0).D) / Ratio
                                xg0 = Xo + (xs - MyG.Xmin) * sx
                                xg1 = Xo + (xe - MyG.Xmin) * sx
                                Dim Sv As Double = 0.5 * MyWW(iD).Diaphragm(0).Sv / Ratio
                                ' Zigzag steps start half a spacing below Top. Each step descends
                                ' one full spacing across the two drawn lines.
                                For Yr = Top - 0.5 * MyWW(iD).Diaphragm(0).Sv / Ratio To Top - L Step -MyWW(iD).Diaphragm(0).Sv / Ratio
                                    yg1 = Yo + (MyG.Ymax - Yr) * sy
                                    yg0b = Yo + (MyG.Ymax - Yr + Sv) * sy
                                    xg1c = Yo + (MyG.Ymax - Yr + 2 * Sv) * sy
                                    g.DrawLine(coul, xg0, yg1, xg1, yg0b)
                                    g.DrawLine(coul, xg1, yg0b, xg0, xg1c)
                                Next
                            End If
nextsheetb:
                        End If

                    End If
nextelement:
                    ' Only types flagged Reinforced reach the steel-section drawing.
                    If Not Reinforced Then Continue For

                    ' xs is the wall centreline and xe is the left edge of the section, half the
                    ' beam depth left of centre. Yr is reused as the x position one flange
                    ' thickness right of that edge. For example, X=0, W=1, D=24, tf=1 and Ratio=12
                    ' give xs=0.5, xe=-0.5 and Yr≈-0.417.
                    xs = X + Pileoffset + MyWW(iD).W / 2
                    xe = xs - MyWW(iD).Beam.D * 0.5 / Ratio
                    Yr = xs - (MyWW(iD).Beam.D * 0.5 - MyWW(iD).Beam.tf) / Ratio

                    ' D1 is reused as the full section depth in pixels. The crimson fill over the
                    ' whole wall height is drawn only when it is wider than 2 pixels.
                    D1 = MyWW(iD).Beam.D * sx / Ratio
                    xg0 = Xo + (xe - MyG.Xmin) * sx
                    bb.Color = Color.Crimson
                    If ShowTransparentB Then
                        bb.Color = Color.FromArgb(CInt(TranLevel), bb.Color.R, bb.Color.G, bb.Color.B)
                    End If

                    If D1 > 2 Then
                        g.FillRectangle(bb, xg0, yg0, D1, W1)  ' file the all component
                    End If

                    ' The inner chocolate band spans D - 2·tf and starts one flange thickness in.
                    ' It is drawn only when it starts right of the outer edge in pixels and is
                    ' wider than 2 pixels. With D=24, tf=1 and Ratio=12, the band is about 1.83
                    ' wide.
                    xg1 = Xo + (Yr - MyG.Xmin) * sx
                    D1 = (MyWW(iD).Beam.D - 2 * MyWW(iD).Beam.tf) * sx / Ratio

                    If xg1 > xg0 And D1 > 2 Then

                        bb.Color = Color.Chocolate
                        If ShowTransparentB Then
                            bb.Color = Color.FromArgb(CInt(TranLevel), bb.Color.R, bb.Color.G, bb.Color.B)
                        End If
                        ' the sub component (flang and web)
                        g.FillRectangle(bb, xg1, yg0, D1, W1)
                    End If
                Next 'For i = 0 To Xf
            End If


            ' In no-tension mode, active slave elements get light green dashed face lines. The
            ' geometry is recomputed because the reinforcement drawing reuses xg0, yg0 and D1.
            ' This block runs whether or not ReverseY is set.
            If DS.OptionNoTension Then
                If Me.IsSlave And Me.IsActive(MyN) Then

                    ' Setting a named colour makes this pen opaque, whatever transparency it had
                    ' before.
                    coul.Color = Color.LightGreen
                    coul.DashStyle = Drawing2D.DashStyle.Dash

                    yg0 = Yo + (MyG.Ymax - Top) * sy
                    yg1 = Yo + (MyG.Ymax - (Top - L)) * sy

                    xg0 = Xo + (X - MyG.Xmin) * sx

                    D1 = MyWW(iD).W * sx
                    W1 = L * sy
                    D1 = Max(5, D1)

                    xg1 = xg0 + D1
                    ' PositionOption -1 draws the right face, 1 draws the left face, and 0, 2 and
                    ' 3 draw both faces. Any other value draws nothing.
                    Select Case Me.PositionOption
                        Case -1
                            g.DrawLine(coul, xg1, yg0, xg1, yg1)
                        Case 1
                            g.DrawLine(coul, xg0, yg0, xg0, yg1)
                        Case 0, 2, 3
                            g.DrawLine(coul, xg0, yg0, xg0, yg1)
                            g.DrawLine(coul, xg1, yg0, xg1, yg1)
                    End Select


                End If
            End If

            ' Both pens and brushes created by this method are disposed. This includes bb2, which
            ' is never drawn with.
            coul.Dispose()
            bb.Dispose()
            bb2.Dispose()

        End Sub



    End Class


End Module
