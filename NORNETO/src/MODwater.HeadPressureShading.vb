' Draws groundwater results from a grid of GroundWaterPoint nodes onto a Graphics surface supplied
' by the caller. Model coordinates map to pixels through the GraphSetting scales, the Xo/Yo origin
' and the optional X reversal. One routine marks every node with a cross and an "i, j=value"
' label, and another marks a single node with a value the caller supplies. Two shading routines
' fill the grid with bands of head H or of u, then draw a legend. Each shading routine finds the
' value range over active nodes, splits it into bands of fixed width and finds the grid columns
' and starting row of the wall band. It then passes every cell with at least three active corners
' to Draw_GridShade once per band.
Option Strict Off
Option Explicit On

Imports NORNETO.DeepSoilConstitutiveModels
Imports NORNETO.ConstitutiveModels
Imports NORNETO.ModMain
Imports NORNETO.MODgeneral
Imports NORNETO.MODprojectInfo
Imports NORNETO.MODsoils
Imports NORNETO.MODwall
Imports NORNETO.MODanchor
Imports NORNETO.MODestimate
Imports NORNETO.MOD_DesignSections
Imports System.Drawing.Drawing2D


Partial Module MODwater
    '-----------------------------------------------------------------------------------
    '--------------------------GROUNDWATER DRAWING GRID---------------------------------
    '-----------------------------------------------------------------------------------
    Public Sub DrawGroundWaterGrid(ByRef g As Drawing.Graphics, ByRef Pw(,) As GroundWaterPoint, _
 ByRef MyG As GraphSetting, MyI As ProjectInformation, ByVal Xo As Integer, ByVal Yo As Integer)

        Dim i, j, ni, k0, k1, k2, k3, k4, k5, k6, k7, k8 As Integer
        Dim dx As Integer = 8
        Dim dy As Integer = 20 'spazio sotto ad X 20 spazio tacche
        Dim ml As Integer = 8 'lunghezza ml

        Dim pn As New System.Drawing.Pen(Color.OrangeRed)
        Dim sb2 As New System.Drawing.SolidBrush(Color.Red)
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim cx, cy As Integer
        Dim xx, yy As Double
        Dim X, Y As Single
        Dim f1 As System.Drawing.Font = New Font("Arial", 6, FontStyle.Regular)
        Dim stri As String
        Dim Ncycles As Integer = 0
        Dim Yd As Double
        Dim y2 As Double
        Dim iv As Integer

        Dim myPen As System.Drawing.Pen
        Dim H, Hy As Integer
        myPen = New System.Drawing.Pen(Drawing.Color.DarkRed)
        myPen.Width = 3

        ' iv selects the value printed beside active nodes. The checks run in order, so when
        ' several DrawMyResults flags are set the last true one wins. Flag 14 maps to head only
        ' when none of 11, 12, 15, 16 or 17 is set. When nothing matches, iv stays -1 and labels
        ' show OnWallIndex.
        iv = -1
        If ModMain.DrawMyResults(11) = True Then iv = 0
        If ModMain.DrawMyResults(12) = True Then iv = 1
        If ModMain.DrawMyResults(15) = True Then iv = 2
        If ModMain.DrawMyResults(16) = True Then iv = 3
        If ModMain.DrawMyResults(17) = True Then iv = 4
        If iv = -1 Then If ModMain.DrawMyResults(14) = True Then iv = 1

        ' With ReverseX, the X offset is measured from Xmax and multiplied by cx = -1, so pixel X
        ' grows leftward. For example, Xmax 10, node X 7, ScaleX 20 and Xo 50 give 50 + (7 - 10) *
        ' (-1) * 20 = 110.
        If MyG.ReverseX = False Then
            cx = 1
            xx = MyG.Xmin
        Else
            cx = -1
            xx = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            cy = 1
            yy = MyG.Ymin
        Else
            cy = -1
            yy = MyG.Ymax
        End If

        pn.Width = 1

        Dim UBX As Integer = Pw.GetUpperBound(0)
        Dim UBY As Integer = Pw.GetUpperBound(1)

        For i = 0 To UBX
            For j = 0 To UBY

                k5 = CInt(Xo + (Pw(i, j).X - xx) * cx * ScaleX) '<---------------- COORDINATE IN PIXEL
                ' Pixel Y always counts down from Ymax, whatever ReverseY is, because screen Y
                ' grows downward. For example, Ymax 0, node Y -3, ScaleY 20 and Yo 40 give 40 + 3
                ' * 20 = 100.
                k6 = CInt(Yo + (MyG.Ymax - Pw(i, j).Y) * ScaleY) '<---------------- COORDINATE IN PIXEL

                ' Each node gets a 5 by 5 pixel cross centred on (k5, k6), red for an active node
                ' and gray for an inactive one.
                If Pw(i, j).IsActive = True Then pn.Color = Color.Red Else pn.Color = Color.Gray
                g.DrawLine(pn, k5 - 2, k6 - 2, k5 + 2, k6 + 2)
                g.DrawLine(pn, k5 - 2, k6 + 2, k5 + 2, k6 - 2)

                ni = Pw(i, j).n
                Yd = 0.0#
                If ni > 0 Then
                    For k = 0 To ni
                        Yd = Yd + Pw(i, j).Fr(k)
                    Next
                    Yd = Pw(i, j).Fr(1)
                End If
                ' Labels of active nodes sit 2 px right of and 7 px above the node; they are blue
                ' for a node with DefinedHead and red otherwise.
                If Pw(i, j).IsActive = True Then
                    sb2.Color = Color.Red
                    X = k5 + 2
                    Y = k6 - 7

                    If Pw(i, j).DefinedHead = True Then sb2.Color = Color.Blue
                    ' u, SVT and SVE are rounded to GeneralInfo.RoundF digits, while H and FShyd
                    ' are always rounded to 2 digits.
                    Select Case iv
                        Case 0
                            stri = CStr(i) & ", " & CStr(j) & "=" & CStr(Math.Round(Pw(i, j).u, GeneralInfo.RoundF))
                        Case 1
                            stri = CStr(i) & ", " & CStr(j) & "=" & CStr(Math.Round(Pw(i, j).H, 2))
                        Case 2
                            stri = CStr(i) & ", " & CStr(j) & "=" & CStr(Math.Round(Pw(i, j).SVT, GeneralInfo.RoundF))
                        Case 3
                            stri = CStr(i) & ", " & CStr(j) & "=" & CStr(Math.Round(Pw(i, j).SVE, GeneralInfo.RoundF))
                        Case 4
                            stri = CStr(i) & ", " & CStr(j) & "=" & CStr(Math.Round(Pw(i, j).FShyd, 2))
                        Case Else
                            stri = CStr(i) & ", " & CStr(j) & "=" & CStr(Pw(i, j).OnWallIndex)
                    End Select
                    g.DrawString(stri, f1, sb2, X, Y)
                Else
                    ' Inactive nodes are labelled in green with OnWallIndex, unless iv is 2 or 3,
                    ' in which case SVT or SVE is shown instead; u, H and FShyd never appear for
                    ' them.
                    X = k5 + 2
                    Y = k6 - 7
                    stri = CStr(i) & ", " & CStr(j) & "=" & CStr(Pw(i, j).OnWallIndex)
                    Select Case iv
                        Case 2
                            stri = CStr(i) & ", " & CStr(j) & "=" & CStr(Math.Round(Pw(i, j).SVT, GeneralInfo.RoundF))
                        Case 3
                            stri = CStr(i) & ", " & CStr(j) & "=" & CStr(Math.Round(Pw(i, j).SVE, GeneralInfo.RoundF))
                    End Select
                    sb2.Color = Color.Green
                    g.DrawString(stri, f1, sb2, X, Y)
                End If
            Next
        Next i

        ' Only the drawing objects created here are disposed; g belongs to the caller and stays
        ' usable.
        pn.Dispose()
        sb2.Dispose()
        f1.Dispose()
        myPen.Dispose()

    End Sub

    ''' <summary>
    ''' Marks one node with an orange-red cross and writes MyVal, rounded to RoundDig digits, in
    ''' yellow 8-point text just below and right of it. The caller chooses both the node and the
    ''' value.
    ''' </summary>
    Public Sub DrawGroundWaterGrid_Point(ByRef g As Drawing.Graphics, ByRef Pw As GroundWaterPoint, _
ByRef MyG As GraphSetting, MyI As ProjectInformation, ByVal Xo As Integer, ByVal Yo As Integer, ByVal MyVal As Double, ByVal RoundDig As Integer)

        Dim i, j, ni, k0, k1, k2, k3, k4, k5, k6, k7, k8, n1, n2 As Integer
        Dim dx As Integer = 8
        Dim dy As Integer = 20 'spazio sotto ad X 20 spazio tacche
        Dim ml As Integer = 8 'lunghezza ml

        Dim pn As New System.Drawing.Pen(Color.OrangeRed)
        Dim sb2 As New System.Drawing.SolidBrush(Color.Red)
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim cx, cy As Integer
        Dim xx, yy As Double
        Dim X, Y As Single
        Dim f1 As System.Drawing.Font = New Font("Arial", 8, FontStyle.Regular)
        Dim stri As String
        Dim Ncycles As Integer = 0

        If MyG.ReverseX = False Then
            cx = 1
            xx = MyG.Xmin
        Else
            cx = -1
            xx = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            cy = 1
            yy = MyG.Ymin
        Else
            cy = -1
            yy = MyG.Ymax
        End If

        pn.Width = 1


        ' Uses the same pixel mapping as DrawGroundWaterGrid, so this mark lands on the cross
        ' drawn there for the same node.
        k5 = CInt(Xo + (Pw.X - xx) * cx * ScaleX) '<---------------- COORDINATE IN PIXEL
        k6 = CInt(Yo + (MyG.Ymax - Pw.Y) * ScaleY) '<---------------- COORDINATE IN PIXEL


        g.DrawLine(pn, k5 - 2, k6 - 2, k5 + 2, k6 + 2)
        g.DrawLine(pn, k5 - 2, k6 + 2, k5 + 2, k6 - 2)

        X = k5 + 2
        Y = k6 + 2

        sb2.Color = Color.Yellow


        g.DrawString(CStr(Math.Round(MyVal, RoundDig)), f1, sb2, X, Y)

        pn.Dispose()
        sb2.Dispose()
        f1.Dispose()


    End Sub

    ''' <summary>
    ''' Shades head H in bands for stage MyN of DS. While that stage's wall is active, rows of the
    ''' wall columns before the starting row are left unshaded. The legend is then drawn at
    ''' x1Legend, y1Legend.
    ''' </summary>
    Public Sub DrawGWTshades(ByRef g As Drawing.Graphics, ByRef myW As Wall, ByRef Pw(,) As GroundWaterPoint, _
      ByRef MyG As GraphSetting, MyI As ProjectInformation, ByVal Xo As Integer, ByVal Yo As Integer, ByRef DS As DesignSection, _
      ByRef x1Legend As Integer, ByRef y1Legend As Integer, ByRef MyN As Integer)

        Dim i, j, k, ni, cnt, cntj, er As Integer
        Dim i0, i1, j0, j1, i2, j2, i3, j3, i4, j4 As Integer
        Dim nShades As Integer


        Dim UBX As Integer = Pw.GetUpperBound(0)
        Dim UBY As Integer = Pw.GetUpperBound(1)

        Dim x0, yc, y0, y1, y2, dy, colr As Double
        ' dty is the band width, 2 head units, or 1 when UnitSystem is 2 or more; cR is the drop
        ' in blue from one band to the next.
        Dim dty As Double = 2.0#
        Dim cR As Double = 25
        If DS.MyInfo.UnitSystem >= 2 Then dty = 1
        ' dp, the wall length divided by Nd, is the tolerance used when no node matches the wall's
        ' X or the row's Y exactly.
        Dim dp As Double = myW.L / myW.Nd
        Dim dpy As Double = dp
        ' Ytop is WallTopActive minus WallBottomActive for stage MyN; node Y is compared with it
        ' to find the row where wall-band shading starts.
        Dim Ytop As Double = DS.Stages(MyN).WallTopActive - DS.Stages(MyN).WallBottomActive

        Dim Toff As Double = 0.0#
        ' And binds tighter than Or. Toff is therefore taken for WallType 3 whatever UsePileOffset
        ' is, and for WallType 0 only when UsePileOffset is set. It widens the wall band to run
        ' from X to X + W + Toff.
        If myW.UsePileOffset = True And myW.WallType = 0 Or myW.WallType = 3 Then
            Toff = myW.PileOffset
        End If

        Dim IndexStart, IndexEnd As Integer
        Dim IndexBotStart As Integer


        ' The range covers active nodes only. If no node is active, y0 stays above y1, nShades
        ' stays -1 and nothing gets shaded.
        y1 = -10000000000.0#
        y0 = 10000000000.0#
        For j = 0 To UBX
            For i = 0 To UBY
                If Pw(j, i).IsActive = True Then
                    If Pw(j, i).H > y1 Then y1 = Pw(j, i).H
                    If Pw(j, i).H < y0 Then y0 = Pw(j, i).H
                End If
            Next
        Next

        ' For heads from 3.3 to 9.1 with dty 2: y0 = Int(1.65) * 2 - 2 = 0 and y1 = Int(4.55) * 2
        ' + 2 = 10. The counting loop then runs for 0, 2, ..., 10, giving nShades 5. Int floors,
        ' so a negative minimum also pads outward: -1.5 becomes -4.
        y0 = Int(y0 / dty) * dty - dty
        y1 = Int(y1 / dty) * dty + dty

        nShades = -1
        For yc = y0 To y1 Step dty
            nShades = nShades + 1
        Next
        ' The cap keeps the last band's blue, 255 - nShades * cR, at or above 0. For example,
        ' nShades 12 gives 300, which is above 255, so cR becomes 21.25 and the last band's blue
        ' is 0.
        If cR * nShades > 255 Then cR = 255 / nShades


        ' Exact X matches keep the last column equal to the wall's X and the last column at its
        ' far face; a value of 0 is treated as not found.
        For j = 0 To UBX
            If Pw(j, 0).X = myW.X Then IndexStart = j
            If Pw(j, 0).X = myW.X + (myW.W + Toff) Then IndexEnd = j
        Next

        ' Because 0 also means not found, a real match at column 0 reruns this search as well. The
        ' search takes the first column within plus or minus dp of the wall's X.
        If IndexStart = 0 Then
            For j = 0 To UBX
                If Pw(j, 0).X >= myW.X - dp And Pw(j, 0).X <= myW.X + dp Then
                    IndexStart = j
                    Exit For
                End If
            Next
        End If

        If IndexEnd = 0 Then
            For j = 0 To UBX
                If Pw(j, 0).X >= (myW.X + (myW.W + Toff)) - dp And Pw(j, 0).X <= (myW.X + (myW.W + Toff)) + dp Then
                    IndexEnd = j
                    Exit For
                End If
            Next
        End If

        ' The wall band starts at the last row in column IndexStart whose Y equals Ytop. If there
        ' is none, the first row within plus or minus dpy is used.
        For i = 0 To UBY
            If Pw(IndexStart, i).Y = Ytop Then IndexBotStart = i
        Next

        If IndexBotStart = 0 Then
            For i = 0 To UBY
                If DS.MyInfo.UnitSystem = 1 Then
                    If Pw(IndexStart, i).Y >= Ytop - dpy And Pw(IndexStart, i).Y <= Ytop + dpy Then
                        IndexBotStart = i
                        Exit For
                    End If
                Else
                    If Pw(IndexStart, i).Y >= Ytop - dpy And Pw(IndexStart, i).Y <= Ytop + dpy Then
                        IndexBotStart = i
                        Exit For
                    End If
                End If
            Next
        End If

        Dim j1y, j2y, j3y, j4y As Integer

        Dim cix(3), ciy(3) As Integer
        Dim xp(), yp(), valp() As Double

        Dim iToPaint As Integer
        Dim cnte As Integer

        Dim newc As Color

        ' The left region covers columns 0 to IndexStart - 1 over all rows. Corners are listed
        ' (j,i), (j,i+1), (j+1,i+1), (j+1,i), so the kept corners stay in order around the cell.
        For i = 0 To UBY - 1
            For j = 0 To IndexStart - 1
                iToPaint = -1
                cix(0) = j
                ciy(0) = i
                cix(1) = j
                ciy(1) = i + 1
                cix(2) = j + 1
                ciy(2) = i + 1
                cix(3) = j + 1
                ciy(3) = i

                ' Only active corners are kept, and xp, yp and valp are resized to their count. A
                ' cell with three active corners is therefore passed as a triangle.
                For k = 0 To 3
                    If Pw(cix(k), ciy(k)).IsActive = True Then
                        iToPaint = iToPaint + 1
                        ReDim Preserve xp(iToPaint)
                        ReDim Preserve yp(iToPaint)
                        ReDim Preserve valp(iToPaint)

                        xp(iToPaint) = Pw(cix(k), ciy(k)).X
                        yp(iToPaint) = Pw(cix(k), ciy(k)).Y
                        valp(iToPaint) = Pw(cix(k), ciy(k)).H
                    End If
                Next
                ' A cell is shaded only when iToPaint reaches 2, meaning three or more active
                ' corners. Each band from yc to yc + dty gets red = green = cnt and blue = 255 -
                ' cnt * cR. With cR 25, band 0 is (0,0,255) and band 5 is (5,5,130), so higher
                ' heads are darker.
                If iToPaint >= 2 Then
                    For cnt = 0 To nShades
                        yc = y0 + cnt * dty
                        y2 = yc + dty
                        cnte = CInt(255 - cnt * cR)
                        newc = Color.FromArgb(cnt, cnt, cnte)
                        Draw_GridShade(g, yc, y2, xp, yp, valp, Xo, Yo, MyG, newc)
                    Next
                End If
            Next
        Next

        ' When the stage's wall is inactive, IndexBotStart becomes 0 and the wall columns are
        ' shaded from row 0, like the side regions.
        If DS.Stages(MyN).WallIsActive = False Then IndexBotStart = 0


        ' The wall band covers columns IndexStart to IndexEnd - 1, starting at row IndexBotStart.
        For i = IndexBotStart To UBY - 1
            For j = IndexStart To IndexEnd - 1
                iToPaint = -1
                cix(0) = j
                ciy(0) = i
                cix(1) = j
                ciy(1) = i + 1
                cix(2) = j + 1
                ciy(2) = i + 1
                cix(3) = j + 1
                ciy(3) = i

                For k = 0 To 3
                    If Pw(cix(k), ciy(k)).IsActive = True Then
                        iToPaint = iToPaint + 1
                        ReDim Preserve xp(iToPaint)
                        ReDim Preserve yp(iToPaint)
                        ReDim Preserve valp(iToPaint)

                        xp(iToPaint) = Pw(cix(k), ciy(k)).X
                        yp(iToPaint) = Pw(cix(k), ciy(k)).Y
                        valp(iToPaint) = Pw(cix(k), ciy(k)).H
                    End If
                Next
                If iToPaint >= 2 Then
                    For cnt = 0 To nShades
                        yc = y0 + cnt * dty
                        y2 = yc + dty
                        cnte = CInt(255 - cnt * cR)
                        newc = Color.FromArgb(cnt, cnt, cnte)
                        Draw_GridShade(g, yc, y2, xp, yp, valp, Xo, Yo, MyG, newc)
                    Next
                End If
            Next
        Next

        ' The right region runs from column IndexEnd to the last cell, over all rows.
        For i = 0 To UBY - 1
            For j = IndexEnd To UBX - 1
                iToPaint = -1
                cix(0) = j
                ciy(0) = i
                cix(1) = j
                ciy(1) = i + 1
                cix(2) = j + 1
                ciy(2) = i + 1
                cix(3) = j + 1
                ciy(3) = i

                For k = 0 To 3
                    If Pw(cix(k), ciy(k)).IsActive = True Then
                        iToPaint = iToPaint + 1
                        ReDim Preserve xp(iToPaint)
                        ReDim Preserve yp(iToPaint)
                        ReDim Preserve valp(iToPaint)

                        xp(iToPaint) = Pw(cix(k), ciy(k)).X
                        yp(iToPaint) = Pw(cix(k), ciy(k)).Y
                        valp(iToPaint) = Pw(cix(k), ciy(k)).H
                    End If
                Next
                If iToPaint >= 2 Then
                    For cnt = 0 To nShades
                        yc = y0 + cnt * dty
                        y2 = yc + dty
                        cnte = CInt(255 - cnt * cR)
                        newc = Color.FromArgb(cnt, cnt, cnte)
                        Draw_GridShade(g, yc, y2, xp, yp, valp, Xo, Yo, MyG, newc)
                    Next
                End If
            Next
        Next

        ' The legend label reads H followed by the length unit in brackets.
        Dim uni As String = "H"

        uni = uni & " (" & DS.ProjectInfo.UnitL & ")"
        ' x0 is the last band's red and green value and dy its blue. Any exception from
        ' DrawShadeMeasure is discarded, so the shading already drawn stays on the surface.
        Try
            x0 = nShades
            dy = 255 - nShades * cR
            DrawShadeMeasure(g, x1Legend, y1Legend, 15, 130, y0, y1, nShades, uni, 8, 0, x0, 0, x0, 255, dy)
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Works like DrawGWTshades but bands u with width dtx. Band colour is red = cR * cnt / 2,
    ''' green = 255 - cnt * cR and blue 255, fading from cyan at band 0. The wall bottom comes from
    ''' the wall's Top - L, and there is no check on the stage.
    ''' </summary>
    Public Sub DrawGWTshadesU(ByRef g As Drawing.Graphics, ByRef myW As Wall, ByRef Pw(,) As GroundWaterPoint, _
  ByRef MyG As GraphSetting, MyI As ProjectInformation, ByVal Xo As Integer, ByVal Yo As Integer, ByRef DS As DesignSection, _
  ByRef x1Legend As Integer, ByRef y1Legend As Integer)

        Dim i, j, k, ni, cnt, cntj, er, x5, x6, x7, x8, x9, x10 As Integer
        Dim i0, i1, j0, j1, i2, j2, i3, j3 As Integer
        Dim ixL, ixR, iyL As Integer
        Dim nShades As Integer

        Dim UBX As Integer = Pw.GetUpperBound(0)
        Dim UBY As Integer = Pw.GetUpperBound(1)

        Dim x0, yc, xL, xR, y0, y1, y2, dy, colr As Double
        Dim dtx As Double = 0.5#
        Dim cR As Double = 10
        Dim dp As Double = myW.L / myW.Nd
        Dim dpy As Double = dp
        ' dtx is 0.5 for UnitSystem below 2 and 20 for 2. For higher systems it is 20 divided by
        ' the S factor of UnitConvert(UnitSystem - 1), rounded to a whole number.
        If DS.MyInfo.UnitSystem = 2 Then dtx = 20
        If DS.MyInfo.UnitSystem > 2 Then dtx = Math.Round(20 / ModMain.UnitConvert(DS.MyInfo.UnitSystem - 1).S, 0)

        Dim Toff As Double = 0.0#
        If myW.UsePileOffset = True And myW.WallType = 0 Or myW.WallType = 3 Then
            Toff = myW.PileOffset
        End If

        Dim IndexStart, IndexEnd As Integer
        Dim IndexBotStart As Integer

        y1 = -10000000000.0#
        y0 = 10000000000.0#
        For j = 0 To UBX
            For i = 0 To UBY
                If Pw(j, i).IsActive = True Then
                    If Pw(j, i).u > y1 Then y1 = Pw(j, i).u
                    If Pw(j, i).u < y0 Then y0 = Pw(j, i).u
                End If
            Next
        Next

        ' For u from 12.3 to 47.8 with dtx 20: y0 = Int(0.615) * 20 - 20 = -20 and y1 = Int(2.39)
        ' * 20 + 20 = 60. The bands start at -20, 0, 20, 40 and 60, giving nShades 4; 10 * 4 = 40,
        ' so cR stays 10.
        y0 = Int(y0 / dtx) * dtx - dtx
        y1 = Int(y1 / dtx) * dtx + dtx


        nShades = -1
        For yc = y0 To y1 Step dtx
            nShades = nShades + 1
        Next
        If cR * nShades > 255 Then cR = 255 / nShades

        ' Both the wall edges and node X are rounded to 2 decimals before the exact comparison, so
        ' tiny floating-point differences still match.
        xL = Math.Round(myW.X, 2)
        xR = Math.Round(myW.X + (myW.W + Toff), 2)

        For j = 0 To UBX
            If Math.Round(Pw(j, 0).X, 2) = xL Then IndexStart = j
            If Math.Round(Pw(j, 0).X, 2) = xR Then IndexEnd = j
        Next

        If IndexStart = 0 Then
            For j = 0 To UBX
                If Pw(j, 0).X >= myW.X - dp And Pw(j, 0).X <= myW.X + dp Then
                    IndexStart = j
                    Exit For
                End If
            Next
        End If

        If IndexEnd = 0 Then
            For j = 0 To UBX
                If Pw(j, 0).X >= (myW.X + (myW.W + Toff)) - dp And Pw(j, 0).X <= (myW.X + (myW.W + Toff)) + dp Then
                    IndexEnd = j
                    Exit For
                End If
            Next
        End If

        ' The starting row is where node Y at IndexStart equals Top - L. The tolerance fallback
        ' uses dp for UnitSystem 1 and dpy otherwise; both are L / Nd here.
        For i = 0 To UBY
            If Pw(IndexStart, i).Y = myW.Top - myW.L Then IndexBotStart = i
        Next

        If IndexBotStart = 0 Then
            For i = 0 To UBY
                If DS.MyInfo.UnitSystem = 1 Then
                    If Pw(IndexStart, i).Y >= myW.Top - myW.L - dp And Pw(IndexStart, i).Y <= myW.Top - myW.L + dp Then
                        IndexBotStart = i
                        Exit For
                    End If
                Else
                    If Pw(IndexStart, i).Y >= myW.Top - myW.L - dpy And Pw(IndexStart, i).Y <= myW.Top - myW.L + dpy Then
                        IndexBotStart = i
                        Exit For
                    End If
                End If
            Next
        End If

        Dim j1y, j2y, j3y, j4y As Integer

        Dim cix(3), ciy(3) As Integer
        Dim xp(), yp(), valp() As Double

        Dim iToPaint As Integer
        Dim cnte As Integer

        Dim newc As Color

        For i = 0 To UBY - 1
            For j = 0 To IndexStart - 1
                iToPaint = -1
                cix(0) = j
                ciy(0) = i
                cix(1) = j
                ciy(1) = i + 1
                cix(2) = j + 1
                ciy(2) = i + 1
                cix(3) = j + 1
                ciy(3) = i

                For k = 0 To 3
                    If Pw(cix(k), ciy(k)).IsActive = True Then
                        iToPaint = iToPaint + 1
                        ReDim Preserve xp(iToPaint)
                        ReDim Preserve yp(iToPaint)
                        ReDim Preserve valp(iToPaint)

                        xp(iToPaint) = Pw(cix(k), ciy(k)).X
                        yp(iToPaint) = Pw(cix(k), ciy(k)).Y
                        valp(iToPaint) = Pw(cix(k), ciy(k)).u
                    End If
                Next
                If iToPaint >= 2 Then
                    For cnt = 0 To nShades
                        yc = y0 + cnt * dtx
                        y2 = yc + dtx
                        ' With cR 10, band 0 is (0,255,255) and band 10 is (50,155,255).
                        x5 = CInt(255 - cnt * cR)
                        x6 = CInt(cR * cnt / 2)
                        newc = Color.FromArgb(x6, x5, 255)
                        Draw_GridShade(g, yc, y2, xp, yp, valp, Xo, Yo, MyG, newc)
                    Next
                End If
            Next
        Next

        ' Unlike the head version, the wall band always starts at IndexBotStart, whatever the
        ' stage.
        For i = IndexBotStart To UBY - 1
            For j = IndexStart To IndexEnd - 1
                iToPaint = -1
                cix(0) = j
                ciy(0) = i
                cix(1) = j
                ciy(1) = i + 1
                cix(2) = j + 1
                ciy(2) = i + 1
                cix(3) = j + 1
                ciy(3) = i

                For k = 0 To 3
                    If Pw(cix(k), ciy(k)).IsActive = True Then
                        iToPaint = iToPaint + 1
                        ReDim Preserve xp(iToPaint)
                        ReDim Preserve yp(iToPaint)
                        ReDim Preserve valp(iToPaint)

                        xp(iToPaint) = Pw(cix(k), ciy(k)).X
                        yp(iToPaint) = Pw(cix(k), ciy(k)).Y
                        valp(iToPaint) = Pw(cix(k), ciy(k)).u
                    End If
                Next
                If iToPaint >= 2 Then
                    For cnt = 0 To nShades
                        yc = y0 + cnt * dtx
                        y2 = yc + dtx
                        x5 = CInt(255 - cnt * cR)
                        x6 = CInt(cR * cnt / 2)
                        newc = Color.FromArgb(x6, x5, 255)
                        Draw_GridShade(g, yc, y2, xp, yp, valp, Xo, Yo, MyG, newc)
                    Next
                End If
            Next
        Next

        For i = 0 To UBY - 1
            For j = IndexEnd To UBX - 1
                iToPaint = -1
                cix(0) = j
                ciy(0) = i
                cix(1) = j
                ciy(1) = i + 1
                cix(2) = j + 1
                ciy(2) = i + 1
                cix(3) = j + 1
                ciy(3) = i

                For k = 0 To 3
                    If Pw(cix(k), ciy(k)).IsActive = True Then
                        iToPaint = iToPaint + 1
                        ReDim Preserve xp(iToPaint)
                        ReDim Preserve yp(iToPaint)
                        ReDim Preserve valp(iToPaint)

                        xp(iToPaint) = Pw(cix(k), ciy(k)).X
                        yp(iToPaint) = Pw(cix(k), ciy(k)).Y
                        valp(iToPaint) = Pw(cix(k), ciy(k)).u
                    End If
                Next
                If iToPaint >= 2 Then
                    For cnt = 0 To nShades
                        yc = y0 + cnt * dtx
                        y2 = yc + dtx
                        x5 = CInt(255 - cnt * cR)
                        x6 = CInt(cR * cnt / 2)
                        newc = Color.FromArgb(x6, x5, 255)
                        Draw_GridShade(g, yc, y2, xp, yp, valp, Xo, Yo, MyG, newc)
                    Next
                End If
            Next
        Next


        ' The legend label reads u followed by the stress unit in brackets.
        Dim uni As String = "u"

        uni = uni & " (" & DS.ProjectInfo.UnitS & ")"
        Try
            ' xL and xR are reused to hold the last band's red and green for the legend;
            ' exceptions from DrawShadeMeasure are discarded.
            xL = cR * nShades / 2
            xR = 255 - nShades * cR
            DrawShadeMeasure(g, x1Legend, y1Legend, 15, 130, y0, y1, nShades, uni, 8, 0, xL, 255, xR, 255, 255)
        Catch ex As Exception

        End Try

    End Sub


End Module
