' Draws point-load arrows on a printed page and prints two tables, one of per-stage analysis
' assumptions and one of support forces. DrawLineLoadsP sends each load to DrawLineLoadP.
' DrawLineLoadP turns the load's model position into page pixels and its components into a
' direction and a length, then calls DrawLeaderP to draw the shaft, the barbs and the value label.
' PrintStageAssumptions and PrintSupportReactions work the same way: they first fill a string grid
' indexed by column and row, then draw it as boxed cells whose left edges come from adding up the
' column widths. Both return an estimated table height so the caller can place what follows.
Imports System.Drawing.Printing
Imports System.Math

Imports System.Drawing.Drawing2D

Imports DEEPEXCLOUD.DEEPEX_FEmesh

Imports DEEPEXCLOUD.DEEPEX_LOG

Partial Module ModMain


    '----------------------------------------------------------------------

    '--------------------------------------------------------------------------------------------------------------------------

    Public Sub DrawLineLoadsP(ByRef target As System.Drawing.Printing.PrintPageEventArgs, ByVal MyL() As LineLoad, ByVal MyStage As Integer, _
                              ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, _
                              ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByVal SCLLOAD As Double)
    Dim I As Integer
        ' Each load is drawn inside its own Try, so a load that throws is skipped and the loop
        ' goes on to the next one. An empty array has an upper bound of -1, so nothing is drawn.
        For i = 0 To MyL.GetUpperBound(0)
            Try

            call DrawLineLoadP(target, MyL(i), mystage, xo, yo, myg, myi, mywidth, myheight, SCLLOAD)

            catch ex as exception

            end try

        next


        end sub

    ''' <summary>
    ''' Draws one load for one stage as an arrow that ends at the load point, followed by a marker
    ''' at that point. Position, components and active state are all read at index MyStage.
    ''' </summary>
    Public Sub DrawLineLoadP(ByRef target As System.Drawing.Printing.PrintPageEventArgs, ByVal MyL As LineLoad, ByVal MyStage As Integer, _
                            ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, _
                            ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByVal SCLLOAD As Double)


        Dim tx1, tx2, tz1, tz2, TX3, TZ3, TX4, TZ4 As Integer
        Dim LoadScale As Double = SCLLOAD
        Dim Lentick As Integer = 8
        Dim MyPen As New Pen(Color.DimGray)
        Dim fillred As New SolidBrush(Color.Red)

        Dim scalex As Double = MyG.ScaleX
        Dim scaley As Double = MyG.ScaleY


        Dim id As Integer = 0

        ' Auto scale fits the X and Y range into the page less fixed margins. For example, width
        ' 840 and X from 0 to 40 give 800 / 40 = 20 pixels per unit.
        If MyG.UseAutoScale = True Then
            scalex = (MyWidth - 40) / Math.Abs(MyG.Xmax - MyG.Xmin)
            scaley = (MyHeight - 50) / Math.Abs(MyG.Ymax - MyG.Ymin)
        End If

        Dim dirx As Integer
        Dim dirz As Integer
        Dim MinX As Double
        Dim MinZ As Double

        ' A reversed axis measures from the maximum and flips the sign, so the maximum lands at
        ' the origin pixel.
        If MyG.ReverseX = False Then
            dirx = 1
            MinX = MyG.Xmin
        Else
            dirx = -1
            MinX = MyG.Xmax
        End If


        If MyG.ReverseY = False Then
            dirz = 1
            MinZ = MyG.Ymin
        Else
            dirz = -1
            MinZ = MyG.Ymax
        End If

        MyPen.Width = 1
        ' Worked example with Xo 20, X 10, Xmin 0 and scale 20: the load maps to pixel 220.
        ' Reversed with Xmax 40, (10 - 40) * -1 * 20 + 20 gives 620. The Double result is rounded
        ' when it is stored in the Integer.
        tx1 = Xo + (MyL.X - MinX) * dirx * scalex
        Tz1 = Yo + (MyL.Z(MyStage) - MinZ) * dirz * scaley


        MyPen.Color = Color.Red

        Dim angle As Double

        Try
            ' Atan2 keeps the signs of both components. The block below still replaces the angle
            ' whenever pz is zero.
            angle = Math.Atan2(MyL.pX(MyStage), MyL.pz(MyStage))
        Catch

        End Try

        ' When both components are zero this gives PI/2, so a zero load still has a defined
        ' direction, and it is drawn with zero length.
        If MyL.pz(MyStage) = 0 Then
            If MyL.pX(MyStage) >= 0 Then
                angle = Math.PI / 2
            Else
                angle = -Math.PI / 2
            End If
        End If

        Dim MySet As DataSeriesSettings
        MySet.MarkSize = 3

        ' An active load is drawn as a solid red pen of width 2 with a white-backed marker. An
        ' inactive load uses a dashed dim grey pen of width 1 and no back colour.
        If MyL.IsActive(MyStage) = True Then
            MyPen.Width = 2
            MyPen.Color = Color.Red
            MyPen.DashStyle = Drawing2D.DashStyle.Solid
            MySet.ForeColor = Color.Red
            MySet.BackColor = Color.White
            MySet.UseBackColor = True

            MySet.MarkSize = 4
            MySet.MarkStyle = 4
        Else
            MyPen.Width = 1
            MyPen.Color = Color.DimGray
            MyPen.DashStyle = Drawing2D.DashStyle.Dash
            MySet.ForeColor = Color.DimGray
            MySet.BackColor = Color.White
            MySet.UseBackColor = False

            MySet.MarkSize = 4
            MySet.MarkStyle = 4
        End If

        ' The label is the resultant magnitude rounded to 3 decimals. For example, pX 3 and pz 4
        ' give 5. The arrow's pixel length is this value times SCLLOAD.
        Dim myvalue As Double = Math.Round((MyL.pX(MyStage) ^ 2 + MyL.pz(MyStage) ^ 2) ^ 0.5, 3)

        ' PI/2 - angle turns the angle measured from z into an angle measured from x, so (cos,
        ' sin) of the result points along (pX, pz) in page pixels. For example, pX 0 and pz 5 give
        ' PI/2, an arrow pointing down the page. pX 3 and pz 0 give 0, an arrow pointing right.
        ' The offset of 0 puts the arrow head exactly on the load point.
        call DrawLeaderP(target, tx1, tz1, myvalue * LoadScale, Math.PI / 2 - angle, Lentick, 0, myvalue, mypen, mywidth, myheight)

        ' The marker is printed after the leader so that it sits on top of the arrow head.
        Call PrintMark(True, tx1, tz1, MyWidth, MyHeight, MySet, target)
        MyPen.Dispose()
        fillred.Dispose()

    End Sub

    ''' <summary>
    ''' Draws an arrow whose head is at (x1, y1), moved back by MyOffset along THETA1, and whose
    ''' tail lies MyLength pixels behind the head, against THETA1. Two barbs go back from the head,
    ''' and MyText is printed beside the tail. Any exception inside the Try silently ends the
    ''' drawing for this call.
    ''' </summary>
    Public Sub DrawLeaderP(ByVal Target As System.Drawing.Printing.PrintPageEventArgs, ByVal x1 As Double, ByVal y1 As Double, ByVal MyLength As Double, _
                        ByVal THETA1 As Double, ByVal MyTick As Double, ByVal MyOffset As Double, ByVal MyText As String, ByVal MyPen As Pen, _
                        ByVal MyWidth As Integer, ByVal MyHeight As Integer)

        Dim Myg As Graphics = Target.Graphics
        Dim XO, YO, X2, Y2, XO1, Y01, X3, Y3, X4, Y4, Xt1, Yt1, Xt2, Yt2, dx, dy As Double
        Dim NewP, NewP2, NewP3, NewP4, NewP5, NewP6 As Point
        Dim HalfTick As Double
        Dim Ptop1, Ptop2 As PointF : Ptop1 = New PointF : Ptop2 = New PointF

        ' DashSize:
        Dim tlen As Integer = 8
        ' tick size;
        ' New Font:
        Dim MAF As New Font("Arial", CSng(tlen))
        ' tick voor data:
        HalfTick = MyTick / 2
        ' text: ****************************
        Try
            ' soms voordeficination error skip vanbeetje data voor dat rotating prop.

            ' line between 2 points: ************************
            ' point1:
            XO = x1 - MyOffset * Math.Cos(THETA1)
            ' A positive offset pulls the head back toward the tail along the shaft direction.
            YO = y1 - MyOffset * Math.Sin(THETA1)
            ' point2:
            X2 = XO + HalfTick * Math.Cos(Math.PI / 2 - THETA1)
            ' Point 2 and point 3 lie half a tick either side of the head, across the shaft. For
            ' example, MyTick 8 gives HalfTick 4.
            Y2 = YO - HalfTick * Math.Sin(Math.PI / 2 - THETA1)
            ' point3:
            X4 = XO - HalfTick * Math.Cos(Math.PI / 2 - THETA1)
            Y4 = YO + HalfTick * Math.Sin(Math.PI / 2 - THETA1)

            ' dwars punten: *************************************
            ' Point3':
            Xt1 = X2 - HalfTick * Math.Cos(THETA1)
            ' Each barb end is the side point moved back by another half tick along the shaft, so
            ' the barbs form 45-degree lines of length HalfTick * sqrt(2). For THETA1 = PI/2 and a
            ' tick of 8, the ends are at (XO + 4, YO - 4) and (XO - 4, YO - 4).
            Yt1 = Y2 - HalfTick * Math.Sin(THETA1)
            ' Point4':
            Xt2 = X4 - HalfTick * Math.Cos(THETA1)
            Yt2 = Y4 - HalfTick * Math.Sin(THETA1)

            ' top anchor point: *********************************
            ' point5:
            X3 = XO - MyLength * Math.Cos(THETA1)
            ' The tail lies opposite the load direction, so the arrow points from the tail toward
            ' the load point.
            Y3 = YO - MyLength * Math.Sin(THETA1)

            ' set to points: ***********************************
            ' StartPoint:
            NewP.X = XO
            ' The Point fields are integers, so each Double coordinate is rounded to a whole pixel
            ' when it is assigned.
            NewP.Y = YO
            ' Point2:
            NewP3.X = X2
            NewP3.Y = Y2
            ' Point4:
            NewP5.X = Xt1
            NewP5.Y = Yt1
            ' point3:
            NewP2.X = X4
            NewP2.Y = Y4
            ' Point3':
            NewP6.X = Xt2
            NewP6.Y = Yt2
            ' Point to draw line to:
            NewP4.X = X3
            NewP4.Y = Y3

            ' tekenen van lijn die aangeeft wat tot welke afmeiting verwijst: ******************************
            Myg.DrawLine(MyPen, NewP, NewP5)
            Myg.DrawLine(MyPen, NewP, NewP6)
            ' The two barbs come first, then the shaft from the head to the tail.
            Myg.DrawLine(MyPen, NewP, NewP4)


            Dim textleft As Double
            Dim mytop As Double

            Dim bx, by As Double
            ' The label width is estimated at half the font size per character, which is 4 pixels
            ' each. For example, "12.5" is taken as 16 pixels wide.
            Dim txtlenght As Double = 0.5 * tlen * MyText.Length
            Dim mytextheight As Double

            mytextheight = tlen

            If XO <> X3 Then
                Dim yh As Double = (YO - Y3) / (XO - X3)
                ' A slope under 0.1 in size counts as a horizontal shaft. The label then sits
                ' beside the tail, vertically centred on it, one tick beyond the tail on the side
                ' away from the head. A tail to the left of the head puts the text to the left of
                ' the tail.
                If yh < 0.1 And yh > -0.1 Then
                    If XO > X3 Then
                        textleft = X3 - MyTick - txtlenght
                        mytop = Y3 - mytextheight / 2
                        bx = X3 + txtlenght
                        by = Y3 + mytextheight * 2
                    Else
                        textleft = X3 + MyTick
                        mytop = Y3 - mytextheight / 2
                        bx = X3 + txtlenght
                        by = Y3 + mytextheight * 2
                    End If
                End If
                ' On a sloped shaft the label is centred on the tail and placed above it,
                ' whichever side the head is on.
                If Math.Abs(yh) >= 0.1 Then
                    If YO >= Y3 Then
                        textleft = X3 - txtlenght / 2
                        mytop = Y3 - HalfTick - mytextheight
                        bx = textleft + txtlenght
                        by = dy + mytextheight * 2
                    Else
                        textleft = X3 - txtlenght / 2
                        mytop = Y3 - HalfTick - mytextheight
                        bx = textleft + txtlenght
                        by = dy + mytextheight * 2
                    End If
                End If
            End If
            ' A shaft that is vertical after rounding to 2 decimals overrides the cases above.
            ' When the tail is above the head, the label goes above the tail. When the tail is
            ' below, the label starts half a tick under it.
            If Math.Round(XO, 2) = Math.Round(X3, 2) Then ' no skew
                If YO >= Y3 Then
                    textleft = X3 - txtlenght / 2
                    mytop = Y3 - HalfTick - mytextheight
                    bx = textleft + txtlenght
                    by = dy + mytextheight * 2
                Else
                    textleft = X3 - txtlenght / 2
                    mytop = Y3 + HalfTick
                    bx = textleft + txtlenght
                    by = dy + mytextheight * 2
                End If
            End If
            Ptop1.X = textleft
            Ptop1.Y = mytop

            Ptop2.X = bx
            Ptop2.Y = by
            ' Both gradient stops use the pen colour, so the text is printed in that single
            ' colour, red for active loads and grey for inactive ones.
            Dim myfillbrush As New LinearGradientBrush(Ptop1, Ptop2, MyPen.Color, MyPen.Color)

            ' bx and by are passed as the width and height of the layout rectangle, not as its far
            ' corner.
            Target.Graphics.DrawString(MyText, MAF, myfillbrush, New RectangleF(textleft, mytop, bx, by))
            myfillbrush.Dispose()

        Catch ex As Exception

        End Try
        ' The font is created before the Try and disposed after it, so it is released even when
        ' the drawing fails.
        MAF.Dispose()

    End Sub

    ''' <summary>
    ''' Builds a 14-column grid with one row per stage, prints it under a title, then prints a
    ''' legend, optional statistics lines and a seismic section below it. Returns an estimated
    ''' height in pixels.
    ''' </summary>
    Public Function PrintStageAssumptions(ByVal MyST() As Stage, ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef ev As PrintPageEventArgs, ByVal ADDtext As String, ByRef DS As DesignSection) As Integer
        Dim i As Integer
        ' Rows 0 and 1 hold the two header lines, and stage i goes in row i + 2. For example, 3
        ' stages (upper bound 2) give n2 = 4, which uses rows 2 to 4.
        Dim n2 As Integer = MyST.GetUpperBound(0) + 2

        Dim myio As Integer
        Dim TopF As Single


        Dim Top1, Top2 As PointF : Top1 = New PointF : Top2 = New PointF

        Dim MySF As Integer = 14
        Dim MY_Y As Double = MyYo
        Dim MY_x As Double = Myxo

        Dim f As New Font("Arial", MySF, FontStyle.Bold)
        Dim p As New Pen(Color.Black)
        Dim MyRect As Rectangle

        Dim mywidth, myx, myy, mytop, myleft As Single
        Dim myfont As Font
        Dim mytext As String
        Dim mymid As Integer
        Dim mycolwidth As Single
        Dim mycol, myrow As Integer
        Dim tmpstring, myblank, mycolumnleft, mycolumnright As String
        Dim Mybrush As SolidBrush = New SolidBrush(Color.Black)
        Dim MyFontSize As Integer = 14

        ' DATAS is indexed as (column, row). Column 0 and row 15 are not used.
        Dim DATAS(15, n2) As String
        Dim ICON(15) As Integer

        DATAS(1, 0) = "Name"
        DATAS(2, 0) = "Analysis"
        DATAS(3, 0) = "Drive"
        DATAS(4, 0) = "ka-Mult"
        DATAS(5, 0) = "Htr T/B"
        DATAS(6, 0) = "Resist"
        DATAS(7, 0) = "Res."
        DATAS(8, 0) = "Cantilever"
        DATAS(9, 0) = "Support"
        DATAS(10, 0) = "Axial"

        DATAS(11, 0) = "Used"
        DATAS(12, 0) = "Min Toe"
        DATAS(13, 0) = "Toe"
        DATAS(14, 0) = "Toe"

        DATAS(1, 1) = "  "
        DATAS(2, 1) = "Method"
        DATAS(3, 1) = "Press."
        DATAS(4, 1) = " - "
        DATAS(5, 1) = "(%)"
        DATAS(6, 1) = "Press."
        DATAS(7, 1) = "Mult"
        DATAS(8, 1) = "Method"
        DATAS(9, 1) = "Model"
        DATAS(10, 1) = "Incl"

        DATAS(11, 1) = "FSwall"
        DATAS(12, 1) = "FStoe"
        DATAS(13, 1) = "FSrot"
        DATAS(14, 1) = "FSpas"

        Dim myKA, myhtr As String


        ' tmpstring is shared by every cell. A cell whose flags all fail to match is given
        ' whatever tmpstring held last.
        For S As Integer = 2 To N2
            i = S - 2

            tmpstring = "Stage " & S - 2
            If myst(i).UseMultipleCodes = True Then tmpstring = tmpstring & " MC"

            DATAS(1, S) = tmpstring

            ' ANALYSIS METHOD
            If myst(i).useconventional = True Then
                tmpstring = "Conventional"
                Select Case myst(i).UndrainedAnalysis
                    Case 0
                        tmpstring = tmpstring & "-DR"
                    Case 1
                        tmpstring = tmpstring & "-U"
                    Case 2
                        tmpstring = tmpstring & "-Up"
                End Select

            End If

            ' The method flags are tested in order, so when several are set the later one wins:
            ' Finite Elements over Springs over Conventional. An UndrainedAnalysis value other
            ' than 0, 1 or 2 adds no suffix.
            If myst(i).usesprings = True Then
                tmpstring = "Springs"
                Select Case myst(i).UndrainedAnalysis
                    Case 0
                        tmpstring = tmpstring & "-DR"
                    Case 1
                        tmpstring = tmpstring & "-U"
                    Case 2
                        tmpstring = tmpstring & "-Up"
                End Select

            End If

            If myst(i).UseFE = True Then
                tmpstring = "Finite Elements"

            End If

            DATAS(2, S) = tmpstring
            ' DRIVE PRESSRE:

            If myst(i).Drive_Ka = True Then
                tmpstring = "Ka"
                myKA = "N/A"
                myhtr = "N/A"
            End If
            If myst(i).Drive_KaTrapezoid = True Then
                tmpstring = "Ka-Trap"
                myKA = round(myst(i).Drive_Ka_Mult, 3)
                ' For example, a top of 25.4 and a bottom of 10 print as "25/10", because both are
                ' rounded to whole numbers.
                myhtr = round(myst(i).Drive_Ka_Htri, 0) & "/" & round(myst(i).Drive_Ka_HtriBot, 0)
            End If

            If myst(i).Drive_FHWA = True Then
                tmpstring = "FHWA"
                myKA = round(myst(i).Drive_Ka_Mult, 3)
                myhtr = "m= " & round(myst(i).mClay, 3)
            End If

            If myst(i).Drive_Ko = True Then
                tmpstring = "Ko"
                myKA = "N/A"
                myhtr = "N/A"
            End If

            If myst(i).Drive_Peck = True Then
                tmpstring = "Peck 1969"
                myKA = "N/A"
                myhtr = "m= " & round(myst(i).mClay, 3)
            End If

            If myst(i).Drive_TwoStep_Rect = True Then
                tmpstring = "2 Step Rect"
                myKA = round(myst(i).Drive_TwoStep_RM1, 3) & "x H"
                myhtr = round(myst(i).Drive_TwoStep_RM2, 3) & "x H"
            End If

            If myst(i).Drive_Custom = True Then
                tmpstring = "User Def."
                myKA = "N/A"
                myhtr = "N/A"
            End If

            If myst(i).UseWallFRA = True Then
                tmpstring = tmpstring & "+ d"

            End If


            ' Column 3 takes the last drive flag matched above. myKA and myhtr are declared
            ' outside the loop, so if no drive flag matches, a stage shows the values from the
            ' previous stage.
            DATAS(3, S) = tmpstring
            ' KA mult htri;
            DATAS(4, S) = myKA
            DATAS(5, S) = myhtr


            ' RESISTANCE PRESSURE;

            If myst(i).Resist_Ko = True Then
                tmpstring = "Ko"
                myKA = "N/A"
            End If
            If myst(i).Resist_Ko_Custom = True Then
                tmpstring = "Ko x M"
                ' myKA is reused here for the resisting multiplier in column 7. Kp/M takes
                ' precedence over Kp, Ko x M and Ko because it is tested last.
                myKA = round(myst(i).Resist_Ko_M, 3)
            End If

            If myst(i).Resist_Kp = True Then
                tmpstring = "Kp"
                myKA = "N/A"
            End If

            If myst(i).Resist_KpMult = True Then
                tmpstring = "Kp/M"
                myKA = round(myst(i).Resist_KpDIV, 3)
            End If

            If myst(i).UseWallFRP = True Then
                tmpstring = tmpstring & "+ d"
            End If

            DATAS(6, S) = tmpstring
            DATAS(7, S) = myKA

            ' CANTILEVER METHOD:
            If myst(i).UseConventional = True Then
                ' The cantilever method applies only to conventional analysis, and Fixed Earth
                ' wins when both flags are set.
                If myst(i).FreeEarth = True Then
                    tmpstring = "Free Earth"
                End If
                If myst(i).FixedEarth = True Then
                    tmpstring = "Fixed Earth"
                End If
            Else
                tmpstring = "N/A"
            End If
            DATAS(8, S) = tmpstring

            ' SPRING
            If myst(i).Multi_Auto = True Then
                tmpstring = "Auto"
            End If
            If myst(i).Multi_Fixed = True Then
                tmpstring = "Fixed"
            End If
            DATAS(9, S) = tmpstring


            ' AXIAL INCLUDE
            If myst(i).UseWallAxial = True Then
                ' The Boolean is converted to its string form, so an included axial load prints as
                ' "True".
                tmpstring = myst(i).UseWallAxial
            Else
                tmpstring = "N/A"
            End If
            DATAS(10, S) = tmpstring

            ' factor of safety: 
            ' STR: WALL;

            If myst(i).UseWallFS = True Then
                tmpstring = myst(i).FS_STR_Wall
            Else
                tmpstring = "N/A"
            End If
            DATAS(11, S) = tmpstring
            ' The minimum toe factor always prints. The rotation and passive factors print "N/C"
            ' when they are not used.
            DATAS(12, S) = round(myst(i).ToeFS, 3)
            If myst(i).Use_FS_ROT = True Then
                DATAS(13, S) = round(myst(i).ToeFSrot, 3)
            Else
                DATAS(13, S) = "N/C"
            End If
            If myst(i).Use_FS_PAS = True Then
                DATAS(14, S) = round(myst(i).ToeFSpas, 3)
            Else
                DATAS(14, S) = "N/C"
            End If

        Next S

        ' COLUMNWIDTH
        ICON(1) = 70
        ' Widths are in pixels. Columns 3 to 9 are 50 wide, and columns 10 to 14 are 45.
        ICON(2) = 70
        'RESULTAT
        For C As Integer = 3 To 9


            ICON(C) = 50
        Next


        ' support
        ICON(8) = 50
        ICON(10) = 45
        ICON(11) = 45
        ICON(12) = 45
        ICON(13) = 45
        ICON(14) = 45


        f = New Font("Times New Roman", 12, FontStyle.Underline)
        tmpstring = "Table: Summary of Stage Assumptions " & ADDtext
        ev.Graphics.DrawString(tmpstring, f, Mybrush, CType(MY_x, Single), CType(MY_Y, Single))
        MY_Y = MY_Y + 25
        myx = MY_x
        myio = MY_x
        ' ICON(0) = 0 lets each column's left edge be the running sum of the widths before it. For
        ' example, column 3 starts at x + 70 + 70 = x + 140.
        ICON(0) = 0

        For C As Integer = 1 To 14


            mywidth = ICON(C)
            myy = 40
            myio = myio + ICON(C - 1)
            myx = myio
            mytop = MY_Y

            ev.Graphics.DrawRectangle(p, myx, mytop, mywidth, myy)


            ' tekst schiff;
            myfont = New Font("Times New Roman", 8, FontStyle.Italic)
            ' The text is centred using an assumed 2.5 pixels per character. For example, "Method"
            ' in a 70-pixel column starts at the column's left + 35 - 15. Data rows assume 3
            ' pixels per character.
            myleft = CType(myx + mywidth / 2 - DATAS(C, 0).Length * 2.5, Integer)
            ev.Graphics.DrawString(DATAS(C, 0), myfont, Mybrush, myleft, CType(MY_Y + 10, Single))
            myfont.Dispose()
            myfont = New Font("Times New Roman", 8, FontStyle.Regular)
            myleft = CType(myx + mywidth / 2 - DATAS(C, 1).Length * 2.5, Integer)
            ev.Graphics.DrawString(DATAS(C, 1), myfont, Mybrush, myleft, CType(MY_Y + 25, Single))


            For S As Integer = 2 To n2

                ' colimn left:
                TopF = mytop + myy + 20 * (S - 2)
                ' Data rows are 20 pixels high and start right under the 40-pixel header box.
                ' Stage row S starts at mytop + 40 + 20 * (S - 2).
                ev.Graphics.DrawRectangle(p, myx, TopF, mywidth, 20)
                myleft = CType(myx + mywidth / 2 - DATAS(C, S).Length * 3, Integer)

                ' tekst schiff;

                ev.Graphics.DrawString(DATAS(C, S), myfont, Mybrush, myleft, CType(TopF + 5, Single))

            Next
            ' The regular font is shared by the second header line and every data row of this
            ' column, so it is disposed only after the row loop ends.
            myfont.Dispose()




        Next C


        myfont = New Font("Times New Roman", 8, FontStyle.Regular)



        tmpstring = "Stage Notations: Ka= Active, Ko= At-rest, Kp= Passive, Peck= Peck 1969 method, +d= Wall friction included" & vbCrLf
        tmpstring = tmpstring & "FHWA= Federal Highway Administration Apparent Envelopes, with FHWA & Peck m= stiff clay lateral pressure multiplier" & vbCrLf
        tmpstring = tmpstring & "Ka-trap= Redistributed trapezoidal from active, Kp/M= Passive divided by M" & vbCrLf
        tmpstring = tmpstring & "Drive Two Step Rect= User defined above and below water x Hexc, Custom= User Def. Drive Soil Pressures ONLY" & vbCrLf
        tmpstring = tmpstring & "HtriT/B= Triangular %H for Ka-trapezoidal T=Top/B=Bottom, ka-Mult= acting pressure multiplier, Res. Mult= Resisting Pressure Multiplier" & vbCrLf
        tmpstring = tmpstring & "Unrained-Drained for clays: DR= Drained analysis, U= Undrained Analysis for all clays, Up= Undrained analysis for selected clays" & vbCrLf
        tmpstring = tmpstring & vbCrLf
        tmpstring = tmpstring & "Wall Results: L= Left, R= Right Side, Sht= Soil+ Water Lateral Stress, Shs= Soil Lateral Stress, q= Surcharge, u= water" & vbCrLf
        tmpstring = tmpstring & "Toe safety factors reported in spring analyses are from conventional methods with limit equilibrium pressures." & vbCrLf
        tmpstring = tmpstring & "If MC NOTATION is next to Stage Number then MULTIPLE USER SPECIFIED CODES are used. PRODUCED RESULTS derived FROM ALL SOLUTIONS."

        ' TopF is left holding the top of the last row, so the legend starts 25 pixels below the
        ' table's bottom edge.
        MY_Y = TopF + 45


        ev.Graphics.DrawString(tmpstring, myfont, Mybrush, CType(MY_x, Single), CType(MY_Y, Single))


        ' The legend is given a fixed 135 pixels rather than a measured height.
        MY_Y = MY_Y + 135


        If DS.STAT_Use = True Then

            tmpstring = "STATISTICAL ANALYSIS WITH SOIL PARAMETER VARIATION USED." & vbCrLf
            ' The statistics block is printed only when enabled. Its measured height moves MY_Y
            ' down for the seismic section.
            tmpstring = tmpstring & "Iterations: " & DS.STAT_nITER & ", Confidence Level %" & Round(DS.STAT_Confidence, 2)
            If DS.STAT_AutoSTRconfidence = True Then
                tmpstring = tmpstring & ", Design Moments Determined from Confidence Levels."
            End If
            ev.Graphics.DrawString(tmpstring, myfont, Mybrush, CType(MY_x, Single), CType(MY_Y, Single))
            MY_Y = MY_Y + ev.Graphics.MeasureString(tmpstring, myfont).Height
        End If

        ' The seismic section is placed at the running MY_Y, with the other placement values fixed
        ' at 10, 700 and 800.
        call Draw_SeismicP(ev, 10, 700, 800, myst, Myxo, MY_Y, DS.ProjectInfo)

        ' The height is estimated from the row count only, as 40 + 40 * n2 + 60. For example, n2 =
        ' 4 gives 260. It does not include the legend or statistics offsets.
        Return CType(myy + (20 * n2 * 2) + 60, Integer)

    End Function

    ''' <summary>
    ''' Prints a grid with one column per support and one row per stage from MyN1 to MyN2. Each cell
    ''' holds the support force divided by the support's S, rounded to 2 decimals. Returns 40 + 20
    ''' times the last row index.
    ''' </summary>
    Public Function PrintSupportReactions(ByVal MySP() As Support, ByVal MyN1 As Integer, ByVal MyN2 As Integer, ByVal MyXo As Integer, _
                                      ByVal MyYo As Integer, ByRef ev As PrintPageEventArgs, ByRef MyInfo As ProjectInformation) As Integer

        ' N2 is total iterations left to right in columns
        ' N1 is Vertcal depth from wall surface and down
        Dim N1 As Integer = MyN2 - MyN1 + 4
        ' Rows 0 to 3 hold support number, elevation, type and name. Stage rows run from 4 to N1.
        ' For example, MyN1 2 and MyN2 5 give N1 = 7, with rows 4 to 7 for stages 2 to 5. Support
        ' j goes in column j + 2.
        Dim N2 As Integer = MySP.GetUpperBound(0) + 2


        Dim myio As Integer
        Dim TOPf As Single


        Dim Top1, Top2 As PointF : Top1 = New PointF : Top2 = New PointF

        Dim MySF As Integer = 14
        Dim MY_Y As Double = MyYo
        Dim MY_x As Double = MyXo

        Dim f As New Font("Arial", MySF, FontStyle.Bold)
        Dim p As New Pen(Color.Black)
        Dim MyRect As Rectangle

        Dim mywidth, myx, myy, mytop, myleft As Single
        Dim myfont As Font
        Dim mytext As String
        Dim mymid As Integer
        Dim mycolwidth As Single
        Dim mycol, myrow As Integer
        Dim tmpstring, myblank, mycolumnleft, mycolumnright As String
        Dim Mybrush As SolidBrush = New SolidBrush(Color.Black)
        Dim MySupport As Integer
        Dim MyStage As Integer


#Region "get DATA "

        Dim MyFontSize As Integer = 14

        ' The column count is capped at 14, so at most 13 supports are printed, numbered 0 to 12.
        ' Any further supports are left out.
        If N2 > 14 Then
            N2 = 14

        End If


        ' As in the stage table, DATAS is indexed as (column, row). Column 1 holds the row labels.
        Dim DATAS(N2, N1) As String
        Dim ICON(N2) As Integer

        DATAS(1, 0) = "Support->"
        DATAS(1, 2) = "Type.  ->"
        DATAS(1, 3) = "Stage"
        Select Case MyInfo.UnitSystem
            Case 1
                DATAS(1, 1) = "Elev.ft->"
            Case 2
                DATAS(1, 1) = "Elev.m->"
        End Select


        ' support elevations
        For S As Integer = 2 To N2
            MySupport = S - 2
            DATAS(S, 0) = MySupport
            DATAS(S, 1) = round(MySP(MySupport).Z, 2)
            ' Tiebacks, struts and slabs look up their name through the support's Index. Springs
            ' show their stiffness instead, and rakers and fixed supports show a blank. An unknown
            ' type or unit system keeps the strings from the previous support.
            Select Case MySP(MySupport).type
                Case 0
                    tmpstring = "Tieb."
                    myblank = Tiebacks(MySP(MySupport).Index).Name

                Case 1
                    tmpstring = "Strut"
                    myblank = Struts(MySP(MySupport).Index).Name

                Case 2
                    tmpstring = "Raker"
                    myblank = " "
                Case 3
                    tmpstring = "Slab"
                    myblank = Slabs(MySP(MySupport).Index).Name

                Case 4
                    tmpstring = "Fixed"
                    myblank = " "
                Case 5
                    tmpstring = "Spring"
                    Select Case MyInfo.UnitSystem
                        Case 1
                            myblank = round(MySP(MySupport).Kx, 2) & " k/in"
                        Case 2
                            myblank = round(MySP(MySupport).Kx, 2) & " kN/cm"
                    End Select

            End Select
            DATAS(S, 2) = tmpstring
            DATAS(S, 3) = myblank
        Next S

        Dim MyString As String

        ' support reactions for each stage


        For R As Integer = 4 To N1
            ' support axial s-2 = support number;
            MyStage = MyN1 + R - 4
            ' Row R shows stage MyN1 + R - 4, and the stage number goes in the label column.
            DATAS(1, R) = MyStage

            For S As Integer = 2 To N2
                MySupport = S - 2
                If MySP(MySupport).isActive(MyStage) = True Then
                    Try
                        ' For example, Fx 120 and S 8 give 15. If computing the value throws, the
                        ' cell shows "N/A" and the table is still printed. Inactive supports also
                        ' show "N/A".
                        DATAS(S, R) = round(MySP(MySupport).Fx(MyStage) / MySP(MySupport).S, 2)
                    Catch ex As Exception
                        DATAS(S, R) = "N/A"
                    End Try
                Else
                    DATAS(S, R) = "N/A"
                End If
            Next S
        Next R

#End Region


#Region "DRAW_TABLE"
        ' The label column is 80 pixels wide and each support column is 55.
        ICON(1) = 80

        For C As Integer = 2 To N2
            ICON(C) = 55


        Next


        f = New Font("Times New Roman", 12, FontStyle.Underline)

        ' The title units come from the module-level project information, not from the MyInfo
        ' parameter. Unit system 1 prints klf, and unit systems 2 and above print their force
        ' unit.
        If MODprojectInfo.GeneralInfo.UnitSystem = 1 Then
            tmpstring = "Table: Summary of Support Forces (klf)"
        End If
        If MODprojectInfo.GeneralInfo.UnitSystem >= 2 Then
            tmpstring = "Table: Summary of Support Forces (" & ModprojectInfo.GeneralInfo.UNITF & ")"
        End If
        ev.Graphics.DrawString(tmpstring, f, Mybrush, CType(MY_x, Single), CType(MY_Y, Single))
        MY_Y = MY_Y + 25
        myx = MY_x
        myio = MY_x
        ICON(0) = 0

        For C As Integer = 1 To N2


            mywidth = ICON(C)
            myy = 40
            myio = myio + ICON(C - 1)
            myx = myio
            mytop = MY_Y

            ev.Graphics.DrawRectangle(p, myx, mytop, mywidth, myy)

            ' tekst schiff;
            myfont = New Font("Times New Roman", 8, FontStyle.Italic)
            myleft = CType(myx + mywidth / 2 - DATAS(C, 0).Length * 2.5, Integer)
            ev.Graphics.DrawString(DATAS(C, 0), myfont, Mybrush, myleft, CType(MY_Y + 10, Single))

            ' tekst schiff;
            myfont = New Font("Times New Roman", 8, FontStyle.Regular)
            myleft = CType(myx + mywidth / 2 - DATAS(C, 1).Length * 2.5, Integer)
            ev.Graphics.DrawString(DATAS(C, 1), myfont, Mybrush, myleft, CType(MY_Y + 25, Single))


            For S As Integer = 2 To N1

                ' colimn left:
                TOPf = mytop + myy + 20 * (S - 2)
                ' The loop starts at row 2, so type and name print as the first 20-pixel rows
                ' under the 40-pixel box that holds rows 0 and 1. The stage rows follow.
                ev.Graphics.DrawRectangle(p, myx, TOPf, mywidth, 20)
                myleft = CType(myx + mywidth / 2 - DATAS(C, S).Length * 3, Integer)

                ' tekst schiff;

                ev.Graphics.DrawString(DATAS(C, S), myfont, Mybrush, myleft, CType(TOPf + 5, Single))

            Next




        Next C


        ' For example, N1 = 7 gives 40 + 140 = 180. The 25-pixel title offset is not included in
        ' this figure.
        Return CType(myy + 20 * N1, Integer)


#End Region

    End Function

End Module
