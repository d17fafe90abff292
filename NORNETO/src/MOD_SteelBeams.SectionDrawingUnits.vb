' Draws and builds outlines of steel sections, converts beam load and check values between unit
' systems, and reads one section's properties from a tab-separated text database.
' Draw_SteelBeamSection and GeneratePath_SteelBeamSection share one geometry. Corner points are
' set in section units, with X along the depth and Y along the flange width. They are optionally
' rotated about the origin, then scaled by SCL and shifted to Xo,Yo, with Y flipped for screen
' coordinates. The database reader fills the SteelBeam dimensions and type flags that both drawing
' routines use, then converts units unless MyU matches the file read.
Imports System.Drawing.Color
Imports DEEPEX
Imports Microsoft.Office.Interop

Partial Module MOD_SteelBeams

    ''' <summary>
    ''' Fills the section with FILLcol and outlines it with a MyPenC pen, dashed when UseDashB is
    ''' set; pipes get two filled discs and no outline. Only the first set flag among IsBeam, IsPipe
    ''' and IsChannel is drawn, and with none set nothing is drawn. The pen and brushes are created
    ''' on each call and disposed at the end.
    ''' </summary>
    Public Sub Draw_SteelBeamSection(ByRef S As SteelBeam, ByRef THETA As Double,
       ByRef g As Drawing.Graphics, ByRef SCL As Double, ByRef Xo As Integer, ByRef Yo As Integer,
       ByRef FILLcol As Drawing.Color, ByRef IntFillColor As Drawing.Color,
                                     ByRef UseDoubleChannelB As Boolean, ByRef ChannelOffset As Double,
                                    ByRef UseDashB As Boolean, ByRef MyPenC As Drawing.Color)
        Dim MyPen As New Drawing.Pen(MyPenC)
        Dim MyBr As New Drawing.SolidBrush(FILLcol)
        Dim MyBr2 As New Drawing.SolidBrush(IntFillColor)

        If UseDashB Then MyPen.DashStyle = Drawing2D.DashStyle.Dash
        If S.IsBeam Then
            Dim n As Integer = 12
            ' The outline has 12 corners, and index 12 repeats index 0 so the loop also draws the
            ' last edge. XO2 and YO2 are Integer, so each scaled coordinate is rounded to a whole
            ' pixel when assigned.
            Dim X(n), Y(n) As Double, XO2(n), YO2(n) As Integer
            Dim Ho As New Drawing2D.GraphicsPath

            Dim H As Double, B As Double
            ' X runs along the depth: H is the inner edge of each flange band and B the outer
            ' face. For example, D=300 and tf=20 give H=140 and B=150, so the flanges span ±140 to
            ' ±150.
            H = 0.5 * (S.D - S.tf)
            B = 0.5 * S.D

            X(0) = -H : X(1) = -H
            X(2) = -B : X(3) = -B
            X(4) = -H : X(5) = -H
            X(6) = H : X(7) = H
            X(8) = B : X(9) = B
            X(10) = H : X(11) = H
            X(12) = X(0)    ' closing the shape

            ' The corners go from the web edge at −tw/2 around the flange at negative X, along the
            ' web edge at +tw/2, around the flange at positive X and back.
            H = S.tw / 2
            B = S.bf / 2
            Y(0) = -H : Y(1) = -B
            Y(2) = -B : Y(3) = B
            Y(4) = B : Y(5) = H
            Y(6) = H : Y(7) = B
            Y(8) = B : Y(9) = -B
            Y(10) = -B : Y(11) = -H
            Y(12) = Y(0)

            If THETA <> 0 Then
                ' THETA is in degrees. The rotation is about the section's own origin and happens
                ' before scaling, so the shape turns in place around Xo,Yo.
                Dim TH As Double = THETA * Math.PI / 180, Xc As Double, Yc As Double
                Xc = 0
                Yc = 0
                Rotate_CoordinatesMult(X, Y, Xc, Yc, TH)
            End If
            Dim I As Integer = 0
            H = Math.Sqrt(X(I) ^ 2 + Y(I) ^ 2)
            XO2(I) = X(I) * SCL + Xo
            ' Y is negated because screen Y grows downward: Y=10, SCL=2 and Yo=100 give 80, which
            ' is above the centre.
            YO2(I) = -Y(I) * SCL + Yo
            For I = 1 To 12
                XO2(I) = X(I) * SCL + Xo
                YO2(I) = -Y(I) * SCL + Yo
                Ho.AddLine(XO2(I - 1), YO2(I - 1), XO2(I), YO2(I))
            Next
            Ho.AddLine(XO2(12), YO2(12), XO2(0), YO2(0))    'Closing
            ' The fill comes before the outline so the outline stays visible on top.
            g.FillPath(MyBr, Ho)
            g.DrawPath(MyPen, Ho)
            Ho.Dispose()
        ElseIf S.IsPipe Then
            Dim n As Integer = 0
            Dim X(n), Y(n) As Double
            Dim XO2(2) As Single, YO2(2) As Single
            Dim Ho As New Drawing2D.GraphicsPath

            Dim R, D As Double
            ' R is the inner radius and D the outer radius, so the ring drawn is D−R = tw/2 wide.
            ' For example, D=100 and tw=10 give R=45 and an outer radius of 50.
            R = 0.5 * (S.D - S.tw)
            D = 0.5 * S.D

            X(n) = Xo - R * SCL
            Y(n) = Yo - R * SCL
            XO2(0) = X(n)
            YO2(0) = Y(n)

            ' XO2(1) holds the inner diameter and YO2(1) the outer diameter in pixels. Index 0 and
            ' index 2 hold the top-left corners of bounding squares centred on Xo,Yo. These arrays
            ' are Single, so no rounding occurs, and THETA plays no part for a circle.
            XO2(1) = R * 2 * SCL
            YO2(1) = D * 2 * SCL

            XO2(2) = Xo - D * SCL
            YO2(2) = Yo - D * SCL

            g.FillEllipse(MyBr, XO2(2), YO2(2), YO2(1), YO2(1))
            ' The inner disc is painted after the outer one in IntFillColor, which leaves a ring
            ' of FILLcol; in the reverse order the inner disc would be hidden.
            g.FillEllipse(MyBr2, XO2(0), YO2(0), XO2(1), XO2(1))
            Ho.Dispose()

        ElseIf S.IsChannel Then
            Dim n As Integer = 8
            Dim X(n), Y(n) As Double, XO2(n), YO2(n) As Integer
            Dim Ho As New Drawing2D.GraphicsPath

            Dim H As Double, B As Double
            H = 0.5 * (S.D - S.tf)
            B = 0.5 * S.D

            X(0) = -H : X(1) = -H
            X(2) = -B : X(3) = -B
            X(4) = B : X(5) = B
            X(6) = H : X(7) = H
            X(8) = X(0)    ' closing the shape

            H = S.tw / 2

            B = S.bf / 2
            ' OffsetH moves the channel off the X axis by half of ChannelOffset, and a single
            ' channel sits at Y=0. With the mirrored copy at −OffsetH, ChannelOffset=20 places the
            ' two channels at ±10, a gap of 20.
            Dim OffsetH As Double = ChannelOffset / 2
            If Not UseDoubleChannelB Then OffsetH = 0
            ' The corners move between the base line Y=OffsetH, the level OffsetH+tw/2 and the tip
            ' OffsetH+bf/2, so this channel lies entirely on the positive Y side.
            Y(0) = OffsetH : Y(1) = OffsetH + B
            Y(2) = Y(1)
            Y(3) = H + OffsetH
            Y(4) = Y(3)
            Y(5) = Y(1)
            Y(6) = Y(1)
            Y(7) = OffsetH
            Y(8) = OffsetH

            If THETA <> 0 Then
                Dim TH As Double = THETA * Math.PI / 180, Xc As Double, Yc As Double
                Xc = 0
                Yc = 0
                Rotate_CoordinatesMult(X, Y, Xc, Yc, TH)
            End If
            Dim I As Integer = 0
            H = Math.Sqrt(X(I) ^ 2 + Y(I) ^ 2)
            XO2(I) = X(I) * SCL + Xo
            YO2(I) = -Y(I) * SCL + Yo
            For I = 1 To 8
                XO2(I) = X(I) * SCL + Xo
                YO2(I) = -Y(I) * SCL + Yo
                Ho.AddLine(XO2(I - 1), YO2(I - 1), XO2(I), YO2(I))
            Next
            Ho.AddLine(XO2(8), YO2(8), XO2(0), YO2(0))    'Closing
            g.FillPath(MyBr, Ho)
            g.DrawPath(MyPen, Ho)



            ' The second channel uses the same X corners with every Y negated, which mirrors it
            ' across the X axis.
            If UseDoubleChannelB Then
                H = 0.5 * (S.D - S.tf)
                B = 0.5 * S.D

                X(0) = -H : X(1) = -H
                X(2) = -B : X(3) = -B
                X(4) = B : X(5) = B
                X(6) = H : X(7) = H
                X(8) = X(0)    ' closing the shape

                H = S.tw / 2

                B = S.bf / 2
                OffsetH = ChannelOffset / 2
                If Not UseDoubleChannelB Then OffsetH = 0
                Y(0) = -OffsetH : Y(1) = -OffsetH - B
                Y(2) = Y(1)
                Y(3) = -H - OffsetH
                Y(4) = Y(3)
                Y(5) = Y(1)
                Y(6) = Y(1)
                Y(7) = -OffsetH
                Y(8) = -OffsetH

                If THETA <> 0 Then
                    Dim TH As Double = THETA * Math.PI / 180, Xc As Double, Yc As Double
                    Xc = 0
                    Yc = 0
                    Rotate_CoordinatesMult(X, Y, Xc, Yc, TH)
                End If
                ' Reset removes the first channel's lines. Without it, FillPath would repaint the
                ' first channel and the new lines would join the old open figure through a
                ' connecting segment.
                Ho.Reset()
                I = 0
                H = Math.Sqrt(X(I) ^ 2 + Y(I) ^ 2)
                XO2(I) = X(I) * SCL + Xo
                YO2(I) = -Y(I) * SCL + Yo
                For I = 1 To 8
                    XO2(I) = X(I) * SCL + Xo
                    YO2(I) = -Y(I) * SCL + Yo
                    Ho.AddLine(XO2(I - 1), YO2(I - 1), XO2(I), YO2(I))
                Next
                Ho.AddLine(XO2(8), YO2(8), XO2(0), YO2(0))    'Closing
                g.FillPath(MyBr, Ho)
                g.DrawPath(MyPen, Ho)

            End If
            Ho.Dispose()

        End If
        MyPen.Dispose()
        MyBr.Dispose()
        MyBr2.Dispose()

    End Sub

    ''' <summary>
    ''' Appends the same outlines to the caller's GRP without drawing anything. GRP is never reset
    ''' here, so earlier content stays, and the caller owns the path. Unlike the drawing routine,
    ''' this one widens thin beam parts to a minimum pixel size and adds a pipe as a single solid
    ''' disc.
    ''' </summary>
    Public Sub GeneratePath_SteelBeamSection(ByRef GRP As Drawing2D.GraphicsPath, ByRef S As SteelBeam, ByRef THETA As Double,
         ByRef SCL As Double, ByRef Xo As Integer, ByRef Yo As Integer,
                                  ByRef UseDoubleChannelB As Boolean, ByRef ChannelOffset As Double)
        If S.IsBeam Then
            Dim n As Integer = 12
            Dim X(n), Y(n) As Double, XO2(n), YO2(n) As Integer

            Dim H As Double, B As Double
            H = 0.5 * (S.D - S.tf)
            B = 0.5 * S.D
            ' Keeps the flange band at least 2 pixels deep after rounding. For example, D=300,
            ' tf=2 and SCL=0.1 give H=149 and B=150; since 15+2 > 15, H becomes 130, and the band
            ' is 20 units, or 2 px.
            If Math.Round(H * SCL, 0) + 2 > Math.Round(B * SCL, 0) Then H = (B * SCL - 2) / SCL

            X(0) = -H : X(1) = -H
            X(2) = -B : X(3) = -B
            X(4) = -H : X(5) = -H
            X(6) = H : X(7) = H
            X(8) = B : X(9) = B
            X(10) = H : X(11) = H
            X(12) = X(0)    ' closing the shape

            H = S.tw / 2
            ' A half-web that rounds below 1 pixel gets 2 pixels added. For example, tw=6 and
            ' SCL=0.1 give 0.3, which rounds to 0, so H=(0.3+2)/0.1=23, or 2.3 px.
            If Math.Round(H * SCL, 0) < 1 Then H = (H * SCL + 2) / SCL
            B = S.bf / 2
            Y(0) = -H : Y(1) = -B
            Y(2) = -B : Y(3) = B
            Y(4) = B : Y(5) = H
            Y(6) = H : Y(7) = B
            Y(8) = B : Y(9) = -B
            Y(10) = -B : Y(11) = -H
            Y(12) = Y(0)

            If THETA <> 0 Then
                Dim TH As Double = THETA * Math.PI / 180, Xc As Double, Yc As Double
                Xc = 0
                Yc = 0
                Rotate_CoordinatesMult(X, Y, Xc, Yc, TH)
            End If
            Dim I As Integer = 0
            H = Math.Sqrt(X(I) ^ 2 + Y(I) ^ 2)
            XO2(I) = X(I) * SCL + Xo
            YO2(I) = -Y(I) * SCL + Yo
            For I = 1 To 12
                XO2(I) = X(I) * SCL + Xo
                YO2(I) = -Y(I) * SCL + Yo
                GRP.AddLine(XO2(I - 1), YO2(I - 1), XO2(I), YO2(I))
            Next
            GRP.AddLine(XO2(12), YO2(12), XO2(0), YO2(0))    'Closing

        ElseIf S.IsPipe Then
            Dim n As Integer = 0
            Dim X(n), Y(n) As Double
            Dim XO2(2) As Single, YO2(2) As Single

            Dim R, D As Double
            R = 0.5 * (S.D - S.tw)
            D = 0.5 * S.D
            X(n) = Xo - R * SCL
            Y(n) = Yo - R * SCL
            XO2(0) = X(n)
            YO2(0) = Y(n)

            XO2(1) = R * 2 * SCL
            YO2(1) = D * 2 * SCL

            XO2(2) = Xo - D * SCL
            YO2(2) = Yo - D * SCL
            ' Only the outer ellipse is added, with the outer diameter as both width and height,
            ' so the path is a full disc with no hole.
            GRP.AddEllipse(XO2(2), YO2(2), YO2(1), YO2(1))
        ElseIf S.IsChannel Then
            Dim n As Integer = 8
            Dim X(n), Y(n) As Double, XO2(n), YO2(n) As Integer

            Dim H As Double, B As Double
            H = 0.5 * (S.D - S.tf)
            B = 0.5 * S.D

            X(0) = -H : X(1) = -H
            X(2) = -B : X(3) = -B
            X(4) = B : X(5) = B
            X(6) = H : X(7) = H
            X(8) = X(0)    ' closing the shape
            H = S.tw / 2
            B = S.bf / 2

            Dim OffsetH As Double = ChannelOffset / 2
            If Not UseDoubleChannelB Then OffsetH = 0
            Y(0) = OffsetH : Y(1) = OffsetH + B
            Y(2) = Y(1)
            Y(3) = H + OffsetH
            Y(4) = Y(3)
            Y(5) = Y(1)
            Y(6) = Y(1)
            Y(7) = OffsetH
            Y(8) = OffsetH

            If THETA <> 0 Then
                Dim TH As Double = THETA * Math.PI / 180, Xc As Double, Yc As Double
                Xc = 0
                Yc = 0
                Rotate_CoordinatesMult(X, Y, Xc, Yc, TH)
            End If
            Dim I As Integer = 0
            H = Math.Sqrt(X(I) ^ 2 + Y(I) ^ 2)
            XO2(I) = X(I) * SCL + Xo
            YO2(I) = -Y(I) * SCL + Yo
            For I = 1 To 8
                XO2(I) = X(I) * SCL + Xo
                YO2(I) = -Y(I) * SCL + Yo
                GRP.AddLine(XO2(I - 1), YO2(I - 1), XO2(I), YO2(I))
            Next
            GRP.AddLine(XO2(8), YO2(8), XO2(0), YO2(0))    'Closing

            ' The mirrored second channel is appended to the same GRP, after the first channel's
            ' lines.
            If UseDoubleChannelB Then
                H = 0.5 * (S.D - S.tf)
                B = 0.5 * S.D

                X(0) = -H : X(1) = -H
                X(2) = -B : X(3) = -B
                X(4) = B : X(5) = B
                X(6) = H : X(7) = H
                X(8) = X(0)    ' closing the shape
                H = S.tw / 2
                B = S.bf / 2

                OffsetH = ChannelOffset / 2
                If Not UseDoubleChannelB Then OffsetH = 0
                Y(0) = -OffsetH : Y(1) = -OffsetH - B
                Y(2) = Y(1)
                Y(3) = -H - OffsetH
                Y(4) = Y(3)
                Y(5) = Y(1)
                Y(6) = Y(1)
                Y(7) = -OffsetH
                Y(8) = -OffsetH

                If THETA <> 0 Then
                    Dim TH As Double = THETA * Math.PI / 180, Xc As Double, Yc As Double
                    Xc = 0
                    Yc = 0
                    Rotate_CoordinatesMult(X, Y, Xc, Yc, TH)
                End If
                I = 0
                H = Math.Sqrt(X(I) ^ 2 + Y(I) ^ 2)
                XO2(I) = X(I) * SCL + Xo
                YO2(I) = -Y(I) * SCL + Yo
                For I = 1 To 8
                    XO2(I) = X(I) * SCL + Xo
                    YO2(I) = -Y(I) * SCL + Yo
                    GRP.AddLine(XO2(I - 1), YO2(I - 1), XO2(I), YO2(I))
                Next
                GRP.AddLine(XO2(8), YO2(8), XO2(0), YO2(0))    'Closing

            End If


        End If

    End Sub

    ''' <summary>
    ''' Scales the load in place: Mx, MxDL, My, MyDL and T by U.M, and P, Vx and Vy by U.F. A second
    ''' call would scale the values again, so call it once per conversion.
    ''' </summary>
    Public Sub ModifyUnits_BeamLoad(ByRef MyL As BeamLoad,
       ByRef U As UnitConversion, ByRef DoRound As Boolean)
        MyL.Mx *= U.M
        MyL.MxDL *= U.M
        MyL.My *= U.M
        MyL.MyDL *= U.M
        MyL.P *= U.F
        MyL.T *= U.M
        MyL.Vx *= U.F
        MyL.Vy *= U.F

        ' Math.Round rounds midpoints to even by default, so 2.5 with 0 digits gives 2. A digit
        ' count outside 0 to 15 throws.
        If DoRound Then
            MyL.Mx = Math.Round(MyL.Mx, U.rM)
            MyL.MxDL = Math.Round(MyL.MxDL, U.rM)
            MyL.My = Math.Round(MyL.My, U.rM)
            MyL.MyDL = Math.Round(MyL.MyDL, U.rM)
            MyL.P = Math.Round(MyL.P, U.rF)
            MyL.T = Math.Round(MyL.T, U.rM)
            MyL.Vx = Math.Round(MyL.Vx, U.rF)
            MyL.Vy = Math.Round(MyL.Vy, U.rF)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same pattern for check results: stresses by U.fc, lengths by U.L, MaX and MaY by
    ''' U.M, and Pa by U.F, each rounded with its own digit count.
    ''' </summary>
    Public Sub ModifyUnits_BeamCheck(ByRef MyC As Beam_Check,
                                     ByRef U As UnitConversion, ByRef DOROund As Boolean)
        MyC.Fa *= U.fc
        MyC.Fbx *= U.fc
        MyC.Fby *= U.fc
        MyC.Lb *= U.L
        MyC.Lx *= U.L
        MyC.Ly *= U.L
        MyC.MaX *= U.M
        MyC.MaY *= U.M
        MyC.Pa *= U.F

        If DOROund Then
            MyC.Fa = Math.Round(MyC.Fa, U.rfc)
            MyC.Fbx = Math.Round(MyC.Fbx, U.rfc)
            MyC.Fby = Math.Round(MyC.Fby, U.rfc)
            MyC.Lb = Math.Round(MyC.Lb, U.rL)
            MyC.Lx = Math.Round(MyC.Lx, U.rL)
            MyC.Ly = Math.Round(MyC.Ly, U.rL)
            MyC.MaX = Math.Round(MyC.MaX, U.rM)
            MyC.MaY = Math.Round(MyC.MaY, U.rM)
            MyC.Pa = Math.Round(MyC.Pa, U.rF)
        End If
    End Sub

    ''' <summary>
    ''' Finds the row whose first field equals MyDES, ignoring case, fills MyBM from it and converts
    ''' units. Returns True only when a row matched and parsing did not throw. Fields are set one at
    ''' a time, so any column the matched row lacks keeps its earlier value.
    ''' </summary>
    Public Function GetSteelBeamFromDataBaseNew(ByVal MyDES As String, ByRef MyBM As SteelBeam,
        ByRef ReadMetricDB As Boolean, ByRef MyU As Integer,
        ByRef Utemp As UnitConversion, ByRef DoRound As Boolean) As Boolean


        Dim FoundPipeB As Boolean = False
        Dim F As String = ParentDirectory & "TXTdata\DATABASE_v3MOD.txt"
        Dim I As Integer = -1
        Dim numoflines As Integer
        Try
            Dim FILE_NAME As Integer = 1
            Dim TextLine, contents, BitOfText, OldBitOfText As String
            Dim NumOfTabs, ii As Integer, NextChar As Integer
            ' ReadMetricDB picks the file, and the initial value of F is replaced in both
            ' branches.
            If Not ReadMetricDB Then
                F = ParentDirectory
                F += "TXTdata\Database_v3MOD.txt"
            ElseIf ReadMetricDB Then
                F = ParentDirectory
                F += "TXTdata\Database_v3MODmetric.txt"
            End If
            ' The file uses number 1, and Finally closes number 1, so the two must stay in step.
            FileOpen(FILE_NAME, F, OpenMode.Input)
            I = -1
            While Not EOF(FILE_NAME)  ' Loop until end of file.
                I += 1
                TextLine = LineInput(FILE_NAME)
                If I <> 1 Then contents = contents & TextLine & vbNewLine
            End While

            Smart_DecimalStringReplace(contents, ".")
            Dim TXTbegin As Integer = contents.Length
            Dim place1 = 0
            ' Looks for the first CR from index 1 onward; adding 2 steps past the CR LF, so
            ' parsing skips the first kept line.
            Do
                place1 += 1
                Dim tab1 = contents.Substring(place1, 1)
                If tab1 = vbCr Then Exit Do
            Loop
            place1 += 2

            numoflines = 1
            BitOfText = ""
            OldBitOfText = ""
            Dim NumOfEntries As Integer = 0
            ' BitOfText runs one character behind and gets the previous character appended on each
            ' pass. A tab or CR is blanked in OldBitOfText and never enters a field, so at a
            ' separator BitOfText holds exactly the text before it. For example, "W8X10" followed
            ' by a tab yields the field "W8X10".
            For ii = place1 To TXTbegin - 1
                BitOfText = BitOfText & OldBitOfText
                OldBitOfText = contents.Substring(ii, 1)
                NextChar = Asc(OldBitOfText)
                If NextChar = 9 Or NextChar = 13 Then
                    OldBitOfText = ""
                End If
                If NextChar = 13 Then
                    ii = ii
                End If
                If NextChar = 9 Or NextChar = 13 Then
                    ' Field 0 is the designation. CompareMethod.Text makes the match ignore case,
                    ' so "w8x10" matches "W8X10", and only the matched row's later fields are
                    ' stored.
                    If NumOfTabs = 0 Then
                        If StrComp(MyDES, BitOfText, CompareMethod.Text) = 0 Then
                            FoundPipeB = True
                            MyBM.DES = MyDES
                        End If
                    End If
                    If NumOfTabs > 0 And FoundPipeB Then
                        ' Columns by tab count: 1 is W, 2 is Standard, 3 is the type, 4 to 9 are
                        ' A, D, bf, tw, tf and k, 10 to 13 are the x-axis values, 14 to 17 the
                        ' y-axis values, 18 is J and 19 is Cw. CDbl or CInt throw on non-numeric
                        ' text, which ends in Catch with False.
                        Select Case NumOfTabs
                            Case 1 : MyBM.W = CDbl(BitOfText)
                            Case 2 : MyBM.Standard = CInt(BitOfText)
                            Case 3
                                MyBM.IsBeam = True
                                MyBM.IsChannel = False
                                ' A type of C or U marks a channel and any other text marks a
                                ' beam. IsPipe is not touched here.
                                If BitOfText = "C" Then
                                    MyBM.IsChannel = True
                                    MyBM.IsBeam = False
                                End If
                                If BitOfText = "U" Then
                                    MyBM.IsBeam = False
                                    MyBM.IsChannel = True
                                End If
                            Case 4 : MyBM.A = CDbl(BitOfText)
                            Case 5 : MyBM.D = CDbl(BitOfText)
                            Case 6 : MyBM.bf = CDbl(BitOfText)
                            Case 7 : MyBM.tw = CDbl(BitOfText)
                            Case 8 : MyBM.tf = CDbl(BitOfText)
                            Case 9
                                MyBM.k = CDbl(BitOfText)
                                ' T is derived as soon as k is read: D=10 and k=1 give T=8.
                                MyBM.T = MyBM.D - 2 * MyBM.k
                            Case 10 : MyBM.Ixx = CDbl(BitOfText)
                            Case 11 : MyBM.Zxx = CDbl(BitOfText)
                            Case 12 : MyBM.Sxx = CDbl(BitOfText)
                            Case 13 : MyBM.rX = CDbl(BitOfText)

                            Case 14 : MyBM.Iyy = CDbl(BitOfText)
                            Case 15 : MyBM.Zyy = CDbl(BitOfText)
                            Case 16 : MyBM.Syy = CDbl(BitOfText)
                            Case 17
                                MyBM.rY = CDbl(BitOfText)
                                ' By the time rY is read, Iyy, A, tw, D and k have all been read
                                ' from earlier columns, so rT can be computed here; it is rounded
                                ' to 2 decimals.
                                MyBM.rT = Math.Round(rT_Beam(MyBM.Iyy, MyBM.A, MyBM.tw, MyBM.D - 2 * MyBM.k, MyBM.D, MyBM.k), 2)
                            Case 18 : MyBM.J = CDbl(BitOfText)
                            ' Once Cw is stored the row is complete, and no further rows are
                            ' scanned.
                            Case 19 : MyBM.Cw = CDbl(BitOfText) : Exit For
                        End Select
                    End If
                    NumOfTabs += 1
                    BitOfText = ""
                End If

                ' At a CR, ii += 1 skips the LF and the column count resets. If a matched row ends
                ' before column 19, the separator step has just cleared BitOfText, so Cw is set to
                ' 0 and the search stops.
                If OldBitOfText = vbCr Or NextChar = 13 Then
                    numoflines += 1
                    ii += 1
                    NumOfTabs = 0
                    NumOfEntries += 1
                    If FoundPipeB Then
                        If BitOfText <> "" Then MyBM.Cw = CDbl(BitOfText) Else MyBM.Cw = 0
                        Exit For
                    End If
                    BitOfText = ""
                    OldBitOfText = ""
                End If

            Next

        Catch ex As Exception
            ' numoflines is set to 1 only once parsing begins, so the message appears only for
            ' failures before that, such as a missing file. Later errors show nothing, and the
            ' result is False.
            FoundPipeB = False
            If numoflines = 0 Then
                If Not ReadMetricDB Then
                    MsgBox("Steel Database file Databasev3_MOD.txt not found.")
                Else
                    MsgBox("Steel Database file Databasev3_MODmetric.txt not found.")
                End If
            End If
        Finally
            FileClose(1)
        End Try

        ' Values from the standard file stay as read when MyU is 1, and values from the metric
        ' file stay as read when MyU is 2. In every other case Utemp is applied through
        ' ModifyUnits_SteelBeam with DoRound.
        If Not ReadMetricDB Then
            If MyU <> 1 Then
                Call ModifyUnits_SteelBeam(MyBM, Utemp, DoRound)
            End If
        Else
            If MyU <> 2 Then
                Call ModifyUnits_SteelBeam(MyBM, Utemp, DoRound)
            End If
        End If
        GetSteelBeamFromDataBaseNew = FoundPipeB
    End Function

End Module
