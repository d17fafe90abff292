' Draws the printed page's wall-result graphics onto a PrintPageEventArgs surface. SetXaxisLIMSP
' fills one GraphSetting from one wall's results for a stage: limits rounded to grid steps, grid
' spacing, titles, and UseAutoScale set to True. The drawing routines then convert model
' coordinates to pixels. When UseAutoScale is set they derive the scale from the page width and
' height; otherwise they use ScaleX and ScaleY. Draw_DeflectionsP plots a wall's deflected shape.
' Draw_MyXaxisP builds one extra horizontal axis per selected result type and stacks them above
' the first wall. Draw_SeismicAccelP prints the stage's accelerations. The module-level flags
' DrawMyResults, Show_MinMax and Show_Envelopes choose what is drawn.
Imports System.Drawing.Printing
Imports NORNETO.MODprojectInfo
Imports NORNETO.MODgraphs
Imports System.Xml.XPath

Partial Module ModMain

    ''' <summary>
    ''' Draws wall MyWW's deflected shape for stage MyN as a polyline, optionally labelling its
    ''' extreme values, and only when MyG.ReverseY is True. Vertical pixels come from node
    ''' elevations through the graph's Y scale. Horizontal pixels are the wall's undeflected pixel
    ''' column plus dx times SCLDraw, a magnification separate from the axis scale, so deflections
    ''' stay visible however the axis is scaled.
    ''' </summary>
    Public Sub Draw_DeflectionsP(ByRef target As System.Drawing.Printing.PrintPageEventArgs, ByVal MyN As Integer, ByRef MyWW As Wall, ByVal MyG As MODgraphs.GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByVal MyHeight As Integer, ByVal MyWidth As Integer)
        Dim i As Integer, gr As Graphics = target.Graphics
        Dim myPen As New Pen(Color.DarkGray)
        myPen.Width = 3
        Dim x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, X3 As Integer, Y3 As Integer, X4 As Integer, Y4 As Integer
        Dim CDSC_WIDTH1 As Integer
        Dim Nstr As String, mytab() As String, myfont As New Font("Arial", 8, FontStyle.Regular), a1 As Integer, X5 As Integer
        Dim dmaxL As Double, n1 As Integer, n2 As Integer, mysolid As New SolidBrush(Color.Black)
        Dim xscale As Double, yscale As Double, FACT1 As Double, FACT2 As Double, mysolid2 As New SolidBrush(Color.Black)
        Dim I1 As Integer
        Dim xmaxR As Double, xdiff As Double, xdiffN As Double, xdiffP As Double
        Dim UnitsH As String = " "
        ' Auto-scale leaves a 40 px horizontal and 50 px vertical margin. Abs keeps the scale
        ' positive even if the limits are reversed. For example, a 840 px width with Xmax - Xmin =
        ' 80 gives 800 / 80 = 10 px per unit.
        xscale = MyG.ScaleX
        yscale = MyG.ScaleY
        If MyG.UseAutoScale = True Then
            xscale = (MyWidth - 40) / Math.Abs(MyG.Xmax - MyG.Xmin)
            yscale = (MyHeight - 50) / Math.Abs(MyG.Ymax - MyG.Ymin)
        End If
        Dim RN As Integer
        Dim TPMAX As Double, TPMIN As Double, NMAX As Integer, NMI As Integer
        ' With ReverseY False nothing is drawn; the method only disposes its pens, fonts and
        ' brushes below.
        If MyG.ReverseY = True Then
            Dim myu As String, x11 As Integer, y11 As Integer
            ' The search starts both extremes at 0, so TPMAX is never negative and TPMIN never
            ' positive, and NMAX or NMI stay at node 0 when no value beats 0. Strict comparisons
            ' keep the first node on ties. For example, dx = 0.2, -0.5, 1.1, 0.4 gives TPMAX 1.1
            ' at node 2 and TPMIN -0.5 at node 1.
            If Show_MinMax = True Then
                TPMAX = 0
                TPMIN = 0
                RN = 0
                NMAX = 0
                NMI = 0
                For I1 = 0 To MyWW.Nd
                    If MyWW.dx(I1, MyN) > TPMAX Then
                        TPMAX = MyWW.dx(I1, MyN)
                        NMAX = I1
                    End If
                    If MyWW.dx(I1, MyN) < TPMIN Then
                        TPMIN = MyWW.dx(I1, MyN)
                        NMI = I1
                    End If
                Next I1
            End If
            ' Visual Basic names ignore case, so y3/Y3, X2/x2, y2/Y2 and X3/x3 are each one
            ' variable. Y3 is the pixel row of the wall top and X2 the pixel column of the
            ' undeflected wall. For example, Yo=50, Ymax=40, Top=35 and yscale=10 give Y3 = 50 + 5
            ' * 10 = 100.
            y3 = CInt(Yo + (MyG.Ymax - MyWW.Top) * yscale)
            X2 = CInt(Xo + (MyWW.X - MyG.Xmin) * xscale)
            y2 = CInt(Yo + (MyG.Ymax - MyWW.L) * yscale)
            x11 = CInt(MyWW.W * xscale)
            y11 = CInt(MyWW.L * yscale)
            ' x11 is the wall width in pixels, held to at least 5 px so a thin wall still has a
            ' visible width.
            x11 = Math.Max(5, x11)
            ' Any exception inside the plotting loop ends the curve at the last segment already
            ' drawn and is not passed to the caller.
            Try
                ' The curve starts on the wall-top row at node 0's deflection, so the first
                ' segment runs straight down from the top to EL(0). x3 and x1 carry the previous
                ' point's column and row into each iteration.
                x3 = CInt(X2 + MyWW.dx(0, MyN) * SCLDraw)
                x1 = Y3
                For i = 0 To MyWW.Nd
                    Y4 = CInt(Yo + (MyG.Ymax - MyWW.EL(i)) * yscale)
                    ' y2 is reused here as the pixel column of node i, which is X2 plus that
                    ' node's deflection times SCLDraw. The next line joins the previous point to
                    ' it.
                    y2 = CInt(X2 + MyWW.dx(i, MyN) * SCLDraw)
                    gr.DrawLine(myPen, x3, x1, y2, Y4)
                    x3 = y2 : x1 = Y4
                Next i
            Catch ex As Exception

            End Try
            ' X2 is recomputed from the wall position so that labels are offset from the
            ' undeflected column, not from the last plotted point.
            If Show_MinMax = True Then
                X2 = CInt(Xo + (MyWW.X - MyG.Xmin) * xscale)

                ' English projects label in inches. Any other unit system uses the project's UnitD
                ' string.
                If MODprojectInfo.GeneralInfo.UnitSystem = MODprojectInfo.UnitSystemType.English Then
                    myu = "in"
                Else
                    myu = MODprojectInfo.GeneralInfo.UnitD
                End If
                mysolid.Color = Color.Red
                ' X5 = X2 - (-TPMAX * SCLDraw), which is X2 + TPMAX * SCLDraw, the column of the
                ' extreme point. X3 is reused as its pixel row. For example, X2=100, SCLDraw=20
                ' and TPMAX=1.5 give X5=130, so the text is drawn at column 140, 7 px above the
                ' point. A zero extreme gets no label.
                If Math.Abs(TPMAX) > 0.0 Then
                    X3 = CInt(Yo + (MyG.Ymax - MyWW.EL(NMAX)) * yscale)
                    X5 = CInt(X2 - (-TPMAX * SCLDraw))
                    gr.DrawString(CStr(System.Math.Round(TPMAX, 2)) + " " + myu, myfont, mysolid, X5 + 10, X3 - 7)
                End If
                ' The minimum label is placed 60 px left of its point so it sits on the side the
                ' wall deflects towards when the value is negative. The value is rounded to 2
                ' decimals like the others.
                If Math.Abs(TPMIN) > 0.0 Then
                    X3 = CInt(Yo + (MyG.Ymax - MyWW.EL(NMI)) * yscale)
                    X5 = CInt(X2 - (-TPMIN * SCLDraw))
                    gr.DrawString(CStr(System.Math.Round(TPMIN, 2)) + " " + myu, myfont, mysolid, X5 - 60, X3 - 7)
                End If
                ' The bottom node's deflection is labelled separately, also 60 px to the left. It
                ' is drawn even when that node is also the maximum or minimum.
                If Math.Abs(MyWW.dx(MyWW.Nd, MyN)) > 0.0 Then
                    X3 = CInt(Yo + (MyG.Ymax - MyWW.EL(MyWW.Nd)) * yscale)
                    X5 = CInt(X2 - (-MyWW.dx(MyWW.Nd, MyN) * SCLDraw))
                    gr.DrawString(CStr(System.Math.Round(MyWW.dx(MyWW.Nd, MyN), 2)) + " " + myu, myfont, mysolid, X5 - 60, X3 - 7)
                End If
            End If
        End If
        ' The pen, font and both brushes are created per call and released here. mysolid was
        ' recoloured red for the labels.
        myPen.Dispose() : myfont.Dispose() : mysolid.Dispose() : mysolid2.Dispose()
    End Sub
    ''' <summary>
    ''' Builds one GraphSetting in MyG for each selected result type and records each axis type in
    ''' AxType. Both arrays are ByRef and are resized here. Each axis's limits come from the results
    ''' of one wall (Windex) or of all walls (CheckAll). The axes are then drawn stacked above the
    ''' first wall's top, with each axis's zero aligned on that wall.
    ''' </summary>
    Public Sub Draw_MyXaxisP(ByRef target As System.Drawing.Printing.PrintPageEventArgs, ByVal MyN As Integer, ByRef MyW() As Wall, ByRef MyG() As MODgraphs.GraphSetting, ByRef MyGS As GraphSetting, ByRef AxType() As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByVal MyHeight As Integer, ByVal MyWidth As Integer, ByRef CheckAll As Boolean, ByVal Windex As Integer, ByRef MyInfo As MODprojectInfo.ProjectInformation, ByRef DS As NORNETO.MOD_DesignSections.DesignSection)
        Dim i As Integer, I1 As Integer, I2 As Integer, FACT1 As Double, FACT2 As Double, xmin As Double, xmax As Double, xmaxP As Double
        Dim xdiff As Double, Nwall As Integer, xdiffN As Double, NLEG As Integer, xdiffP As Double, Y5 As Integer
        Dim SKIP As Boolean = False, UnitsH As String = " ", Xsum As Double
        Dim xscale As Double = MyGS.ScaleX
        Dim yscale As Double = MyGS.ScaleY
        Dim X1 As Integer, x2 As Integer, Y2 As Integer, X3 As Integer
        Dim myfont As New Font("Arial", 12, FontStyle.Bold), mysolid As New SolidBrush(Color.Black)
        ' The auto-scale values are written back into MyGS, so the caller's setting keeps the
        ' page-derived scale after this call.
        If MyGS.UseAutoScale = True Then
            xscale = (MyWidth - 40) / Math.Abs(MyGS.Xmax - MyGS.Xmin)
            yscale = (MyHeight - 50) / Math.Abs(MyGS.Ymax - MyGS.Ymin)
            MyGS.ScaleX = xscale
            MyGS.ScaleY = yscale

        End If
        If CheckAll = True Then
            If MyW.GetUpperBound(0) > 0 Then
                Select Case Windex
                    Case 0
                        X2 = CInt(System.Math.Min(x2, Xo + (MyW(0).X + (MyW(1).X - MyW(0).X) * 2 / 3 - MyGS.Xmin) * xscale))
                    Case 1
                End Select
            End If
        End If
        ' X1 is the pixel column of the first wall; every axis puts its zero there. Y2 is the
        ' pixel row of that wall's top. x2 is the graph's right edge. The pixel widths X1 - Xo and
        ' x2 - X1 are the room each axis gets on either side of the wall when ScaleX is fitted
        ' below.
        X1 = CInt(Xo + (MyW(0).X - MyGS.Xmin) * xscale)
        Y2 = CInt(Yo + (MyGS.Ymax - MyW(0).Top) * yscale)
        x2 = CInt(Xo + (MyGS.Xmax - MyGS.Xmin) * xscale)
        ' Nwall is the index of the last axis to build, and -1 means none. Flags 0, 1, 2, 6 and 7
        ' all share a single axis of type 0, so several of them still add only one entry.
        Nwall = -1
        If DrawMyResults(0) = True Then Nwall = 0
        If DrawMyResults(1) = True Then Nwall = 0
        If DrawMyResults(2) = True Then Nwall = 0
        If DrawMyResults(6) = True Then Nwall = 0
        If DrawMyResults(7) = True Then Nwall = 0
        If Nwall >= 0 Then ReDim Preserve AxType(Nwall) : AxType(Nwall) = 0
        ' Every other set flag from 8 upward, except 23, gets its own axis of type i - 7: flag 8
        ' gives type 1, 9 gives 2 and 10 gives 3. For example, flags 0, 8 and 10 give AxType = {0,
        ' 1, 3} and Nwall = 2. Flag 9 alone gives Nwall = 0 and AxType = {2}. Flag 23 only widens
        ' the type-0 range.
        For i = 8 To DrawMyResults.GetUpperBound(0)
            If DrawMyResults(i) = True And i <> 23 Then
                Nwall = Nwall + 1
                ReDim Preserve AxType(Nwall)
                AxType(Nwall) = i - 7
            End If
        Next i
        ' IDone(i) marks that axis i already received its unit defaults. When several walls are
        ' scanned, later walls then extend the range already found instead of reseeding it.
        Dim IDone() As Boolean
        ReDim IDone(Nwall)
        For i = 0 To Nwall : IDone(i) = False : Next i
        Dim I1S As Integer, I1E As Integer
        ' CheckAll scans every wall in MyW. Otherwise only wall Windex contributes to the limits.
        If CheckAll = True Then
            I1S = 0
            I1E = MyW.GetUpperBound(0)
        Else
            I1S = Windex
            I1E = Windex
        End If

        ' ReDim Preserve keeps any GraphSetting values already in MyG and only adds or drops
        ' entries at the end.
        If Nwall >= 0 Then
            ReDim Preserve MyG(Nwall)
            For i = 0 To Nwall
                For I1 = I1S To I1E
                    Select Case AxType(i)
                        Case 0
                            ' Type 0 seeds the range with a small unit-dependent value and grid,
                            ' so an axis with tiny results still spans at least one grid step each
                            ' side.
                            If IDone(i) = False Then
                                Select Case MyInfo.UnitSystem
                                    Case MODprojectInfo.UnitSystemType.English
                                        xmin = 1
                                        xmax = 1
                                        MyG(i).MajorGridX = 1
                                        MyG(i).MinorGridX = 0.25
                                        UnitsH = "(ksf)"
                                    Case MODprojectInfo.UnitSystemType.SI
                                        xmin = 10
                                        xmax = 10
                                        MyG(i).MajorGridX = 50
                                        MyG(i).MinorGridX = 10
                                        UnitsH = "(kPa)"
                                End Select
                            End If
                            ' For type 0, xmin holds the left-side magnitude as a positive number.
                            ' After an earlier wall, xmin has been negated and rounded below, so
                            ' Abs turns it back into a magnitude before more values are compared
                            ' with Max.
                            xmin = System.Math.Abs(xmin)
                            For I2 = 0 To MyW(I1).Nd
                                ' Left-side values (SpLI, SpLJ) raise the positive magnitude in
                                ' xmin and right-side values (SpRI, SpRJ) raise xmax. The left
                                ' side is later plotted to the negative side of zero.
                                If DrawMyResults(0) = True Then
                                    xdiff = MyW(I1).SpLI(I2).R(MyN)
                                    xmin = System.Math.Max(xdiff, xmin)
                                    xdiff = MyW(I1).SpLJ(I2).R(MyN)
                                    xmin = System.Math.Max(xdiff, xmin)
                                    xdiffP = MyW(I1).SpRI(I2).R(MyN)
                                    xmax = System.Math.Max(xdiffP, xmax)
                                    xdiffP = MyW(I1).SpRJ(I2).R(MyN)
                                    xmax = System.Math.Max(xdiffP, xmax)
                                End If
                                If DrawMyResults(1) = True Then
                                    xdiff = MyW(I1).SvTL(I2, MyN)
                                    xmin = System.Math.Max(xdiff, xmin)
                                    xdiffP = MyW(I1).SvTR(I2, MyN)
                                    xmax = System.Math.Max(xdiffP, xmax)
                                End If
                                If DrawMyResults(2) = True Then
                                    xdiff = MyW(I1).SvL(I2, MyN)
                                    xmin = System.Math.Max(xdiff, xmin)
                                    xdiffP = MyW(I1).SvR(I2, MyN)
                                    xmax = System.Math.Max(xdiffP, xmax)
                                End If
                                If DrawMyResults(6) = True Then
                                    xdiff = MyW(I1).WpresL(I2, MyN)
                                    xmin = System.Math.Max(xdiff, xmin)
                                    xdiffP = MyW(I1).WpresR(I2, MyN)
                                    xmax = System.Math.Max(xdiffP, xmax)
                                End If
                                ' Values applied at both ends (QpresI/QpresJ, and EQI/EQJ for flag
                                ' 23) add their magnitude to the left extent and their signed
                                ' value to the right extent, so the axis covers them on either
                                ' side.
                                If DrawMyResults(7) = True Then
                                    xdiff = MyW(I1).QpresI(I2, MyN)
                                    xdiffP = MyW(I1).QpresJ(I2, MyN)
                                    xmin = System.Math.Max(System.Math.Abs(-xdiff), xmin)
                                    xmin = System.Math.Max(System.Math.Abs(-xdiffP), xmin)
                                    xmax = System.Math.Max(xdiff, xmax)
                                    xmax = System.Math.Max(xdiffP, xmax)
                                End If
                                If DrawMyResults(23) = True Then
                                    xdiff = MyW(I1).EQI(I2, MyN)
                                    xdiffP = MyW(I1).EQJ(I2, MyN)
                                    xmin = System.Math.Max(System.Math.Abs(-xdiff), xmin)
                                    xmin = System.Math.Max(System.Math.Abs(-xdiffP), xmin)
                                    xmax = System.Math.Max(xdiff, xmax)
                                    xmax = System.Math.Max(xdiffP, xmax)
                                End If
                            Next I2

                        ' Type 1 has its own unit defaults and grid spacing. The SI seeds differ
                        ' between the two sides, 100 to the left and 25 to the right.
                        Case 1
                            If IDone(i) = False Then
                                Select Case MyInfo.UnitSystem
                                    Case MODprojectInfo.UnitSystemType.English
                                        xmin = 10
                                        xmax = 10
                                        UnitsH = "(k-ft/ft)"
                                        MyG(i).MajorGridX = 50
                                        MyG(i).MinorGridX = 10
                                    Case MODprojectInfo.UnitSystemType.SI
                                        xmin = 100
                                        xmax = 25
                                        UnitsH = "(kN-m/m)"
                                        MyG(i).MajorGridX = 50
                                        MyG(i).MinorGridX = 10
                                End Select
                            End If
                            MyG(i).UseMinorGridX = True
                            For I2 = 0 To MyW(I1).Nd
                                ' The moment is divided by S and its sign flipped before plotting.
                                ' For example, M = -120 and S = 8 give xdiffN = 15. MultL is also
                                ' negated and MultR is not, so the two limits fall on opposite
                                ' sides of zero.
                                xdiffN = -(MyW(I1).M(I2, MyN) / MyW(I1).S)
                                xmin = System.Math.Min(xdiffN, xmin)
                                xmin = System.Math.Min(xmin, -MyW(I1).MultL(I2, MyN) / MyW(I1).S)
                                xmax = System.Math.Max(xdiffN, xmax)
                                xmax = System.Math.Max(xmax, MyW(I1).MultR(I2, MyN) / MyW(I1).S)
                            Next I2
                            ' With envelopes shown, the range is replaced outright by the wall's
                            ' envelope moments, both divided by S and sign-flipped. The range
                            ' found from nodes and the seeded defaults are discarded.
                            If Show_Envelopes = True Then
                                xmin = -MyW(I1).MmaxP / MyW(I1).S
                                xmax = -MyW(I1).MmaxN / MyW(I1).S
                            End If
                        Case 2
                            If IDone(i) = False Then
                                Select Case MyInfo.UnitSystem
                                    Case MODprojectInfo.UnitSystemType.English
                                        xmin = 10
                                        xmax = 10
                                        UnitsH = "(k/ft)"
                                        MyG(i).MajorGridX = 10
                                        MyG(i).MinorGridX = 5
                                    Case MODprojectInfo.UnitSystemType.SI
                                        xmin = 50
                                        xmax = 10
                                        UnitsH = "(kN/m)"
                                        MyG(i).MajorGridX = 50
                                        MyG(i).MinorGridX = 10
                                End Select
                            End If
                            ' Both end shears of each node, VJ and VI, are divided by S and widen
                            ' the range on whichever side they fall.
                            For I2 = 0 To MyW(I1).Nd
                                xdiffN = MyW(I1).VJ(I2, MyN) / MyW(I1).S
                                xmin = System.Math.Min(xdiffN, xmin)
                                xmax = System.Math.Max(xdiffN, xmax)
                                xdiffP = MyW(I1).VI(I2, MyN) / MyW(I1).S
                                xmin = System.Math.Min(xdiffP, xmin)
                                xmax = System.Math.Max(xdiffP, xmax)
                            Next I2
                        Case 3
                            If IDone(i) = False Then
                                Select Case MyInfo.UnitSystem
                                    Case MODprojectInfo.UnitSystemType.English
                                        xmin = 1
                                        xmax = 1
                                        UnitsH = "(inch)"
                                        MyG(i).MajorGridX = 1
                                        MyG(i).MinorGridX = 0.25
                                    Case MODprojectInfo.UnitSystemType.SI
                                        xmin = 2
                                        xmax = 0.5
                                        UnitsH = "(cm)"
                                        MyG(i).MajorGridX = 2
                                        MyG(i).MinorGridX = 0.5
                                End Select
                            End If
                            ' Type 3 takes deflections unscaled, starting from the seeds, so the
                            ' range always covers at least -1 to 1 in English units.
                            For I2 = 0 To MyW(I1).Nd
                                xdiffN = MyW(I1).dx(I2, MyN)
                                xmin = System.Math.Min(xdiffN, xmin)
                                xmax = System.Math.Max(xdiffN, xmax)
                            Next I2
                            ' Large deflections get a coarser grid: above 10 in magnitude the
                            ' major step becomes 10 and the minor 1, and above 30 it becomes 30
                            ' and 5. The second check overrides the first.
                            If System.Math.Abs(xmin) > 10 Or System.Math.Abs(xmax) > 10 Then
                                MyG(i).MajorGridX = 10
                                MyG(i).MinorGridX = 1
                            End If
                            If System.Math.Abs(xmin) > 30 Or System.Math.Abs(xmax) > 30 Then
                                MyG(i).MajorGridX = 30
                                MyG(i).MinorGridX = 5
                            End If
                    End Select
                    ' xmin is forced to zero or below. It is kept when it is already a multiple of
                    ' the major step; otherwise it is pushed one step further out than the
                    ' truncated multiple. xmax is treated the same way upward. For example, with a
                    ' step of 1, xmin = -2.3 becomes -3 and xmax = 2.3 becomes 3.
                    If xmin > 0 Then xmin = -xmin
                    If -Int(System.Math.Abs(xmin / MyG(i).MajorGridX)) * MyG(i).MajorGridX = xmin Then
                        xmin = -Int(System.Math.Abs(xmin / MyG(i).MajorGridX)) * MyG(i).MajorGridX
                    Else
                        xmin = -Int(System.Math.Abs(xmin / MyG(i).MajorGridX)) * MyG(i).MajorGridX - MyG(i).MajorGridX
                    End If
                    If Int(xmax / MyG(i).MajorGridX) * MyG(i).MajorGridX = xmax Then
                        xmax = Int(xmax / MyG(i).MajorGridX) * MyG(i).MajorGridX
                    Else
                        xmax = Int(xmax / MyG(i).MajorGridX) * MyG(i).MajorGridX + MyG(i).MajorGridX
                    End If
                    ' The step is doubled, and both limits re-rounded, until at most 10 major
                    ' intervals remain. For example, xmin=-3, xmax=25 and step 1 give 28
                    ' intervals. At step 2 the limits become -4 and 26, or 15 intervals. At step 4
                    ' they become -4 and 28, or 8 intervals, and the loop stops.
                    If (xmax - xmin) / MyG(i).MajorGridX > 10 Then
                        Do Until (xmax - xmin) / MyG(i).MajorGridX <= 10
                            MyG(i).MajorGridX = MyG(i).MajorGridX * 2
                            MyG(i).MinorGridX = MyG(i).MinorGridX * 2
                            If -Int(System.Math.Abs(xmin / MyG(i).MajorGridX)) * MyG(i).MajorGridX = xmin Then
                                xmin = -Int(System.Math.Abs(xmin / MyG(i).MajorGridX)) * MyG(i).MajorGridX
                            Else
                                xmin = -Int(System.Math.Abs(xmin / MyG(i).MajorGridX)) * MyG(i).MajorGridX - MyG(i).MajorGridX
                            End If
                            If Int(xmax / MyG(i).MajorGridX) * MyG(i).MajorGridX = xmax Then
                                xmax = Int(xmax / MyG(i).MajorGridX) * MyG(i).MajorGridX
                            Else
                                xmax = Int(xmax / MyG(i).MajorGridX) * MyG(i).MajorGridX + MyG(i).MajorGridX
                            End If

                        Loop
                    End If
                    MyG(i).Xmax = xmax
                    MyG(i).Xmin = xmin
                    ' The vertical grid and Z title depend only on the unit system and are the
                    ' same for every axis.
                    Select Case MyInfo.UnitSystem
                        Case MODprojectInfo.UnitSystemType.English
                            MyG(i).MajorGridY = 10
                            MyG(i).MinorGridY = 2
                            MyG(i).Ytitle = "Z(ft)"
                        Case MODprojectInfo.UnitSystemType.SI
                            MyG(i).MajorGridY = 2
                            MyG(i).MinorGridY = 0.5
                            MyG(i).Ytitle = "Z(m)"
                    End Select
                    MyG(i).XaxisPen = New Pen(Color.Black)
                    MyG(i).XaxisPen.Width = 1
                    MyG(i).UseAutoScale = False
                    MyG(i).MajorGridPenX = New Pen(Color.DarkGray)
                    MyG(i).MajorGridPenX.Width = 1
                    MyG(i).MajorGridPenY = New Pen(Color.LightGray)
                    MyG(i).MajorGridPenY.Width = 1
                    MyG(i).MinorGridPenX = New Pen(Color.LightGray)
                    MyG(i).MinorGridPenX.Width = 1
                    MyG(i).MinorGridPenY = New Pen(Color.DarkGray)
                    MyG(i).MinorGridPenY.Width = 1
                    MyG(i).LegendLocate = 3
                    MyG(i).ShowLegend = True
                    MyG(i).TickSizeX = 8
                    MyG(i).TickSizeY = 10
                    MyG(i).UseMajorGridX = True
                    MyG(i).UseMajorGridY = True
                    MyG(i).UseMajorTickX = True
                    MyG(i).UseMajorTickY = True
                    MyG(i).UseMinorGridX = False
                    MyG(i).UseMinorGridY = False
                    MyG(i).UseMinorTickX = True
                    MyG(i).UseMinorTickY = False
                    MyG(i).Xtitle = UnitsH
                    MyG(i).ScaleY = yscale
                    MyG(i).UseAutoScale = False
                    MyG(i).ReverseX = False
                    ' The vertical limits come from the design section's global extents, so every
                    ' axis shares the same vertical span.
                    MyG(i).Ymax = DS.GlobalXY.Ymax
                    MyG(i).Ymin = DS.GlobalXY.Ymin


                    ' FACT1 and FACT2 are the pixels per unit that would fill the room left and
                    ' right of the wall. The smaller one, times 0.75, fits both sides with a
                    ' margin. For example, X1 - Xo = 250 with xmin = -4 gives 62.5, and x2 - X1 =
                    ' 400 with xmax = 28 gives about 14.3, so ScaleX is about 10.7.
                    Try
                        FACT1 = (X1 - Xo) / Math.Abs(xmin)
                        FACT2 = (x2 - X1) / Math.Abs(xmax)
                    Catch ex As Exception
                        FACT1 = 10
                        FACT2 = 10
                    End Try
                    MyG(i).ScaleX = Math.Min(FACT1, FACT2) * 0.75
                    IDone(i) = True
                Next I1
                ' The limits are reset between axes so one result type's range does not carry into
                ' the next.
                xmin = 0
                xmax = 0
            Next i
        End If
        ' The first axis is drawn 20 px above the wall top and each further axis 50 px higher. X3
        ' is the axis's left end, chosen so that its zero falls on X1. For example, Xmin = -4 and
        ' ScaleX = 10.7 put X3 about 43 px left of the wall.
        Y2 = Y2 - 20
        For i = 0 To Nwall
            X3 = CInt(X1 - Math.Abs(MyG(i).Xmin) * MyG(i).ScaleX)
            DrawXAxisP(target, X3, Y2, MyG(i), MyWidth, MyHeight)
            Y2 = Y2 - 50
        Next i
    End Sub
    ''' <summary>
    ''' Prints one line with the stage's horizontal and vertical seismic accelerations in g, rounded
    ''' to 3 decimals, 40 px above Yo. The line is roughly right-aligned to MyWidth by estimating 5
    ''' px per character plus a 20 px margin. For example, a 28-character string starts at MyWidth -
    ''' 160.
    ''' </summary>
    Sub Draw_SeismicAccelP(ByRef target As System.Drawing.Printing.PrintPageEventArgs, ByVal MyN As Integer, ByRef ST As Stage, ByVal MyG As MODgraphs.GraphSetting, ByVal Xo As Double, ByVal Yo As Double, ByVal MyWidth As Integer)
        Dim gr As Graphics = target.Graphics
        Dim x1 As Integer, y1 As Integer, mystr As String, mytab() As String
        Dim myfont As New Font("Arial", 8, FontStyle.Regular), mysolid As New SolidBrush(Color.Black)
        x1 = MyWidth
        y1 = CInt(Yo - 40)
        mystr = "aX= " + CStr(System.Math.Round(ST.EQ_ax, 3)) + "g, aZ= " + CStr(System.Math.Round(ST.EQ_ay, 3)) + "g"
        x1 = CInt(x1 - (mystr.Length * 5) - 20)
        gr.DrawString(mystr, myfont, mysolid, x1, y1)
    End Sub
    ''' <summary>
    ''' Prepares a single GraphSetting for one wall and stage, with the X range covering every
    ''' result type listed in DRS. The vertical limits come from the wall top and length, rounded
    ''' outward to the grid.
    ''' </summary>
    Public Sub SetXaxisLIMSP(ByRef MyW As Wall, ByVal MyN As Integer, ByVal DRS() As Integer, ByRef GS As GraphSetting, ByRef DS As NORNETO.MOD_DesignSections.DesignSection, ByRef MyInfo As MODprojectInfo.ProjectInformation)
        If DS.MyInfo.UnitSystem = MODprojectInfo.UnitSystemType.English Then
            GS.MajorGridY = 20
            GS.MinorGridY = 5
        Else
            GS.MajorGridY = 4
            GS.MinorGridY = 1
        End If
        ' Ymax is the truncated multiple of the step plus one step. Ymin uses Int, which rounds
        ' down, so a negative base goes one further step out. For example, Top=37 with step 20
        ' gives Ymax=40, and a base of 37 - 45 = -8 gives Int(-0.4) = -1, so Ymin = -20 - 20 =
        ' -40.
        GS.Ymax = Int(MyW.Top / GS.MajorGridY) * GS.MajorGridY + GS.MajorGridY
        GS.Ymin = Int((MyW.Top - MyW.L) / GS.MajorGridY) * GS.MajorGridY - GS.MajorGridY
        Dim i As Integer, I1 As Integer
        Dim xmin As Double = 0, xmax As Double = 0, xmaxP As Double, xdiff As Double, UnitsH As String, xdiffN As Double, NLEG As Integer, xdiffP As Double
        ' All DRS entries share xmin and xmax, which start at 0. The range therefore merges every
        ' requested type and always includes zero. The grid spacing and UnitsH of the last entry
        ' are the ones kept.
        For I1 = 0 To DRS.GetUpperBound(0)
            Select Case DRS(I1)
                Case 0 'Lateral Soil Pressure
                    Select Case MyInfo.UnitSystem
                        Case MODprojectInfo.UnitSystemType.English
                            UnitsH = "Pressure (ksf)"
                            GS.MajorGridX = 2
                            GS.MinorGridX = 0.5
                        Case MODprojectInfo.UnitSystemType.SI
                            UnitsH = "Pressure (kPa)"
                            GS.MajorGridX = 100
                            GS.MinorGridX = 25
                    End Select
                    ' Soil and water pressure are added for each side. The left-side total raises
                    ' a positive magnitude held in xmin, which is negated after the loop.
                    For i = 0 To MyW.Nd
                        xdiff = MyW.SpLI(i).R(MyN) + MyW.WpresL(i, MyN)
                        xmin = System.Math.Max(xdiff, xmin)
                        xdiff = MyW.SpLJ(i).R(MyN) + MyW.WpresL(i, MyN)
                        xmin = System.Math.Max(xdiff, xmin)
                        xdiffP = MyW.SpRI(i).R(MyN) + MyW.WpresR(i, MyN)
                        xmax = System.Math.Max(xdiffP, xmax)
                        xdiffP = MyW.SpRJ(i).R(MyN) + MyW.WpresR(i, MyN)
                        xmax = System.Math.Max(xdiffP, xmax)
                    Next i
                    xmax = xmax
                Case 1
                    Select Case MyInfo.UnitSystem
                        Case MODprojectInfo.UnitSystemType.English
                            UnitsH = "Pressure (ksf)"
                            GS.MajorGridX = 2
                            GS.MinorGridX = 0.5
                        Case MODprojectInfo.UnitSystemType.SI
                            UnitsH = "Pressure (kPa)"
                            GS.MajorGridX = 100
                            GS.MinorGridX = 25
                    End Select
                    ' Soil pressure alone, with the left side kept as a positive magnitude in xmin
                    ' and the right side in xmax.
                    For i = 0 To MyW.Nd
                        xdiffN = MyW.SpLI(i).R(MyN)
                        xmin = System.Math.Max(xdiffN, xmin)
                        xdiffN = MyW.SpLJ(i).R(MyN)
                        xmin = System.Math.Max(xdiffN, xmin)
                        xdiffP = MyW.SpRI(i).R(MyN)
                        xmax = System.Math.Max(xdiffP, xmax)
                        xdiffP = MyW.SpRJ(i).R(MyN)
                        xmax = System.Math.Max(xdiffP, xmax)
                    Next i
                    xmax = xmax
                Case 2
                    Select Case MyInfo.UnitSystem
                        Case MODprojectInfo.UnitSystemType.English
                            UnitsH = "Pressure (ksf)"
                            GS.MajorGridX = 2
                            GS.MinorGridX = 0.5
                        Case MODprojectInfo.UnitSystemType.SI
                            UnitsH = "Pressure (kPa)"
                            GS.MajorGridX = 100
                            GS.MinorGridX = 25
                    End Select
                    ' Values at both ends add their magnitude to the left extent and their signed
                    ' value to the right.
                    For i = 0 To MyW.Nd
                        xdiffN = MyW.QpresI(i, MyN)
                        xdiffP = MyW.QpresJ(i, MyN)
                        xmin = System.Math.Max(System.Math.Abs(-xdiffN), xmin)
                        xmin = System.Math.Max(System.Math.Abs(-xdiffP), xmin)
                        xmax = System.Math.Max(xdiffN, xmax)
                        xmax = System.Math.Max(xdiffP, xmax)
                    Next i
                    xmax = xmax
                Case 3
                    Select Case MyInfo.UnitSystem
                        Case MODprojectInfo.UnitSystemType.English
                            UnitsH = "Pressure (ksf)"
                            GS.MajorGridX = 2
                            GS.MinorGridX = 0.5
                        Case MODprojectInfo.UnitSystemType.SI
                            UnitsH = "Pressure (kPa)"
                            GS.MajorGridX = 100
                            GS.MinorGridX = 25
                    End Select
                    ' Water pressure only: the left side goes to the xmin magnitude and the right
                    ' side to xmax.
                    For i = 0 To MyW.Nd
                        xdiffN = MyW.WpresL(i, MyN)
                        xmin = System.Math.Max(xdiffN, xmin)
                        xdiffP = MyW.WpresR(i, MyN)
                        xmax = System.Math.Max(xdiffP, xmax)
                    Next i
                    xmax = xmax
                Case 4
                    Select Case MyInfo.UnitSystem
                        Case MODprojectInfo.UnitSystemType.English
                            UnitsH = "Wall Bending Moment (k-ft/ft)"
                            GS.MajorGridX = 50
                            GS.MinorGridX = 10
                        Case MODprojectInfo.UnitSystemType.SI
                            UnitsH = "Wall Bending Moment (kN-m/m)"
                            GS.MajorGridX = 200
                            GS.MinorGridX = 50
                    End Select
                    GS.UseMinorGridX = True
                    ' The moment per unit width is M divided by S with its sign kept, and it
                    ' widens whichever side it falls on.
                    For i = 0 To MyW.Nd
                        xdiffN = MyW.M(i, MyN) / MyW.S
                        xmin = System.Math.Min(xdiffN, xmin)
                        xmax = System.Math.Max(xdiffN, xmax)
                    Next i
                    xmax = xmax
                Case 5
                    Select Case MyInfo.UnitSystem
                        Case MODprojectInfo.UnitSystemType.English
                            UnitsH = "Wall Shear (k/ft)"
                            GS.MajorGridX = 10
                            GS.MinorGridX = 5
                        Case MODprojectInfo.UnitSystemType.SI
                            UnitsH = "Wall Shear (kN/m)"
                            GS.MajorGridX = 100
                            GS.MinorGridX = 25
                    End Select
                    ' Both end shears of each node, divided by S, widen the range on either side.
                    For i = 0 To MyW.Nd
                        xdiffN = MyW.VJ(i, MyN) / MyW.S
                        xmin = System.Math.Min(xdiffN, xmin)
                        xmax = System.Math.Max(xdiffN, xmax)
                        xdiffP = MyW.VI(i, MyN) / MyW.S
                        xmin = System.Math.Min(xdiffP, xmin)
                        xmax = System.Math.Max(xdiffP, xmax)
                    Next i
                    xmax = xmax
                Case 6
                    Select Case MyInfo.UnitSystem
                        Case MODprojectInfo.UnitSystemType.English
                            UnitsH = "Lateral Wall Deflection (inch)"
                            GS.MajorGridX = 1
                            GS.MinorGridX = 0.25
                        Case MODprojectInfo.UnitSystemType.SI
                            UnitsH = "Lateral Wall Deflection (cm)"
                            GS.MajorGridX = 2
                            GS.MinorGridX = 0.5
                    End Select
                    ' Raw deflections widen the range on either side.
                    For i = 0 To MyW.Nd
                        xdiffN = MyW.dx(i, MyN)
                        xmin = System.Math.Min(xdiffN, xmin)
                        xmax = System.Math.Max(xdiffN, xmax)
                    Next i
                    xmax = xmax
            End Select
        Next I1
        ' Unlike Draw_MyXaxisP, each limit is always pushed one full step past the truncated
        ' multiple, even when it already lies on the grid. For example, with step 2, xmin = 3.2
        ' becomes -3.2 and then -4, and xmax = 4 becomes 6.
        If xmin > 0 Then xmin = -xmin
        xmin = -Int(System.Math.Abs(xmin / GS.MajorGridX)) * GS.MajorGridX - GS.MajorGridX
        xmax = Int(xmax / GS.MajorGridX) * GS.MajorGridX + GS.MajorGridX
        GS.Xmax = xmax
        GS.Xmin = xmin
        ' The vertical grid is set again here from MyInfo, which replaces the values chosen from
        ' DS.MyInfo at the start.
        Select Case MyInfo.UnitSystem
            Case MODprojectInfo.UnitSystemType.English
                GS.MajorGridY = 20
                GS.MinorGridY = 5
                GS.Ytitle = "Z(ft)"
            Case MODprojectInfo.UnitSystemType.SI
                GS.MajorGridY = 4
                GS.MinorGridY = 1
                GS.Ytitle = "Z(m)"
        End Select
        ' With auto-scale on, the drawing routines derive pixel scales from the page size and
        ' these limits rather than from ScaleX and ScaleY.
        GS.UseAutoScale = True
        GS.MajorGridPenX = New Pen(Color.DarkGray)
        GS.MajorGridPenX.Width = 1
        GS.MajorGridPenY = New Pen(Color.LightGray)
        GS.MajorGridPenY.Width = 1
        GS.MinorGridPenX = New Pen(Color.LightGray)
        GS.MinorGridPenX.Width = 1
        GS.MinorGridPenY = New Pen(Color.DarkGray)
        GS.MinorGridPenY.Width = 1
        GS.LegendLocate = 3
        GS.ShowLegend = True
        GS.TickSizeX = 10
        GS.TickSizeY = 10
        GS.UseMajorGridX = True
        GS.UseMajorGridY = True
        GS.UseMajorTickX = True
        GS.UseMajorTickY = True
        GS.UseMinorGridX = False
        GS.UseMinorGridY = False
        GS.UseMinorTickX = False
        GS.UseMinorTickY = False
        ' The X title is prefixed with the stage number, for example "Stage 3: Wall Shear (k/ft)".
        GS.Xtitle = "Stage " + CStr(MyN) + ": " + UnitsH
    End Sub


End Module
