' Builds closed pixel outlines for drawn elements: wall elements, RT walls, supports of six kinds
' and soil nails. Each method converts model coordinates to screen pixels with the GraphSetting
' limits and scales plus the Xo/Yo origin, then fills PTS with the polygon corners. It records the
' element's model position in DP.ActualX/ActualY and, for most kinds, a pixel anchor in DP.Handle.
' It finishes by clearing GRP and loading PTS into it as one closed figure. Because every method
' resets GRP and rewrites PTS, only the outline from the most recent call survives. With Option
' Strict Off, Double results assigned to Integer pixels are rounded implicitly.
Option Strict Off
Option Explicit On
Imports NORNETO.ModMain
Imports NORNETO.MOD_DesignSections
Partial Module MOD_NewDrawingFunctions
    Partial Public Class DetectionPath

        ''' <summary>
        ''' Outlines a wall element as a strip Swid pixels wide running from its top elevation down
        ''' by its length L. Example: Xo=50, Yo=20, Xmin=0, Ymax=10, both scales 20, X=2, Top=8, L=5
        ''' gives Xw=90, Yw=60, YW2=160. A wall width of 0.1 scales to 2 px and is raised to 5, so
        ''' the rectangle spans x 90..95 and y 60..160.
        ''' </summary>
        Sub GenerateFromWallElement(ByRef MyWW As MOD_WallElements.WallElement, ByRef MyWS As Wall, ByRef MyG As MODgraphs.GraphSetting, ByRef DP As MOD_NewDrawingFunctions.DetectionPath, ByRef Xo As Integer, ByRef Yo As Integer)
            Dim Yw As Integer
            Dim YW2 As Integer
            Dim Xw As Integer
            Dim Xp As Integer
            Dim Swid As Integer
            Dim L As Integer
            Dim ScaleX As Double
            Dim ScaleY As Double

            ScaleX = MyG.ScaleX : ScaleY = MyG.ScaleY
            ' From here a failing statement is skipped and execution continues, so later steps may
            ' run with values left over from earlier ones.
            On Error Resume Next


            DP.ActualX = MyWW.X
            DP.ActualY = MyWW.Top

            ' Model elevations are measured down from Ymax, so higher elevations land higher on
            ' screen (smaller pixel Y). Yw is the top edge and YW2 is the bottom edge, at Top
            ' minus L.
            Yw = Yo + (MyG.Ymax - MyWW.Top) * ScaleY
            YW2 = Yo + (MyG.Ymax - (MyWW.Top - MyWW.L)) * ScaleY
            Xw = Xo + (MyWW.X - MyG.Xmin) * ScaleX


            ' The strip never gets narrower than 5 pixels, so thin walls at small scales still
            ' have a usable outline.
            Swid = MyWS.W * ScaleX
            L = MyWW.L * ScaleY
            Swid = Math.Max(5, Swid)

            ' The second strip is added only when pile offsets are enabled, the wall is sheet or
            ' diaphragm, and the offset is nonzero. Every other combination jumps to JMPP and gets
            ' the single strip.
            If MyWS.UsePileOffset Then
                If MyWS.WallType = WallTypes.Sheet Or MyWS.WallType = WallTypes.Diaphragm Then
                    If MyWS.PileOffset <> 0 Then
                        Xp = Xo + (MyWW.X + MyWS.PileOffset - MyG.Xmin) * ScaleX
                        ' Eight points trace both strips in one figure. The segment from PTS(3) to
                        ' PTS(4) and the closing segment from PTS(7) back to PTS(0) both run along
                        ' the top row Yw, joining the strips there. Xp is the wall X shifted by
                        ' PileOffset before scaling.
                        ReDim Preserve PTS(7)
                        PTS(0).X = Xw : PTS(0).Y = Yw
                        PTS(1).X = Xw : PTS(1).Y = YW2
                        PTS(2).X = Xw + Swid : PTS(2).Y = YW2
                        PTS(3).X = Xw + Swid : PTS(3).Y = PTS(0).Y
                        '
                        PTS(4).X = Xp : PTS(4).Y = Yw
                        PTS(5).X = Xp : PTS(5).Y = YW2
                        PTS(6).X = Xp + Swid : PTS(6).Y = YW2
                        PTS(7).X = Xp + Swid : PTS(7).Y = PTS(0).Y
                    Else
                        GoTo JMPP
                    End If
                Else
                    GoTo JMPP
                End If
            Else
JMPP:

                ' Four corners of the single strip, in order: top-left, bottom-left, bottom-right,
                ' top-right.
                ReDim Preserve PTS(3)
                PTS(0).X = Xw : PTS(0).Y = Yw
                PTS(1).X = Xw : PTS(1).Y = YW2
                PTS(2).X = Xw + Swid : PTS(2).Y = YW2
                PTS(3).X = Xw + Swid : PTS(3).Y = PTS(0).Y
            End If

            ' GRP is cleared before the points are added, so any earlier outline is discarded.
            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()

        End Sub


        ''' <summary>
        ''' Maps every RT wall vertex to pixels with the same Xmin/Ymax transform used for wall
        ''' elements. The first vertex becomes DP's model position.
        ''' </summary>
        Sub GenerateFromRTWall(ByRef MyRT As MOD_RT_WALL.RT_Wall, ByRef MyG As MODgraphs.GraphSetting, ByRef DP As MOD_NewDrawingFunctions.DetectionPath, ByRef Xo As Integer, ByRef Yo As Integer)
            On Error Resume Next
            Dim K As Integer, LASTK As Integer

            DP.ActualX = MyRT.x(0)
            DP.ActualY = MyRT.y(0)
            ' The count comes from the x array alone, so y must have at least as many entries. An
            ' index failure on y is skipped under On Error Resume Next.
            LASTK = MyRT.x.GetUpperBound(0)
            ' DP.PTS is resized to LASTK+1 points, one per vertex.
            ReDim DP.PTS(LASTK)
            For K = 0 To LASTK
                DP.PTS(K).X = Xo + (MyRT.x(K) - MyG.Xmin) * MyG.ScaleX
                DP.PTS(K).Y = Yo + (MyG.Ymax - MyRT.y(K)) * MyG.ScaleY

            Next K
            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()

        End Sub
        ''' <summary>
        ''' Dispatches on the support type code: 0 tieback, 1 strut, 2 raker, 3 floor slab, 4 fixed,
        ''' 5 spring. Struts and rakers both read from Struts, and slabs from Slabs, at MySP.Index.
        ''' For any other code nothing is generated, so DP, PTS and GRP keep their previous
        ''' contents.
        ''' </summary>
        Sub GenerateFromSupport(ByRef MySP As ModMain.Support, ByVal MyStage As Integer, ByRef MyG As MODgraphs.GraphSetting, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef DP As MOD_NewDrawingFunctions.DetectionPath, ByRef Xo As Integer, ByRef Yo As Integer, ByVal SCLload As Double, ByRef DS As MOD_DesignSections.DesignSection)
            Select Case MySP.Type
                Case 0 'TIEBACK
                    If Not MySP.IsHelicalAnchor Then
                        GenerateFromTieback(MySP, Tiebacks(MySP.Index), MyStage, MyG, MyI, DP, Xo, Yo)
                    Else
                        ' Helical anchors always take their properties from Tiebacks(0) rather
                        ' than from their own index.
                        GenerateFromTieback(MySP, Tiebacks(0), MyStage, MyG, MyI, DP, Xo, Yo)
                    End If
                Case 1  'STRUT


                    GenerateFromStrut(MySP, Struts(MySP.Index), MyStage, MyG, MyI, DP, Xo, Yo, DS)
                Case 2
                    GenerateFromRaker(MySP, Struts(MySP.Index), MyStage, MyG, MyI, DP, Xo, Yo, DS)
                Case 3
                    GenerateFromFloorSlab(MySP, Slabs(MySP.Index), MyStage, MyG, MyI, SCLload, DP, Xo, Yo)
                Case 4  'FIXED 
                    GenerateFromFixedSupport(MySP, MyStage, MyG, MyI, DP, Xo, Yo)
                Case 5  'SPRING
                    GenerateFromSpringSupport(MySP, MyStage, MyG, MyI, DP, Xo, Yo)
            End Select
        End Sub

        ''' <summary>
        ''' Outlines a tieback as a thin band along the free length joined to a wider band along the
        ''' fixed length. Positive angles run left and down from the head at (X, Z). The pen is
        ''' created only to compute widths and is never used to draw. DP.Handle is set to (0,0)
        ''' rather than to a point on the tieback.
        ''' </summary>
        Sub GenerateFromTieback(ByRef MySP As ModMain.Support, ByRef MyTB As MOD_Tiebacks.Tieback, ByVal MyStage As Integer, ByRef MyG As MODgraphs.GraphSetting, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef DP As MOD_NewDrawingFunctions.DetectionPath, ByRef Xo As Integer, ByRef Yo As Integer)
            Dim X1, X2 As Integer
            Dim Y1, Y2 As Integer
            Dim LX, LY As Integer
            Dim DrawingPen As New System.Drawing.Pen(System.Drawing.Color.DimGray)
            Dim ScaleX, ScaleY As Double
            Dim LL As Double, LT As Double
            ScaleX = MyG.ScaleX : ScaleY = MyG.ScaleY

            DP.ActualX = MySP.X
            DP.ActualY = MySP.Z

            X2 = Xo + (MySP.X - MyG.Xmin) * ScaleX
            Y2 = Yo + (MyG.Ymax - MySP.Z) * ScaleY

            ' X1,Y1 is the end of the free length and LX,LY is the end of the fixed length. X
            ' decreases by L·cos·ScaleX while pixel Y increases by L·sin·ScaleY.
            X1 = X2 - MySP.Lfree * Math.Cos(MySP.Angle * Math.PI / 180) * ScaleX
            Y1 = Y2 + MySP.Lfree * Math.Sin(MySP.Angle * Math.PI / 180) * ScaleY

            LX = X2 - (MySP.Lfree + MySP.Lfix) * Math.Cos(MySP.Angle * Math.PI / 180) * ScaleX
            LY = Y2 + (MySP.Lfree + MySP.Lfix) * Math.Sin(MySP.Angle * Math.PI / 180) * ScaleY

            DP.Handle.X = 0 : DP.Handle.Y = 0
            ' LL is the half-width of the free-length band in pixels. An inactive tieback starts
            ' from pen width 6, which gives LT = 6/2 + 2 = 5.
            LL = 2
            DrawingPen.Width = 6
            If MySP.IsActive(MyStage) Then
                ' For active tiebacks the width is the larger of 8 and the scaled bond diameter,
                ' less 2. Example: Dfix·ConvDX·ScaleX = 12 gives width 10, so LT = 7.
                DrawingPen.Width = 8 : DrawingPen.Width = Math.Max(DrawingPen.Width, MyTB.Dfix * MyI.ConvDX * ScaleX) : DrawingPen.Width = DrawingPen.Width - 2
            End If

            LT = (DrawingPen.Width / 2) + 2
            DrawingPen.Width = 2
            DrawingPen.Color = System.Drawing.Color.DimGray
            Dim LLX1, LLY1, LTX1, LTY1 As Integer
            ' The offsets lie along (sin, cos), which is perpendicular to the tieback direction
            ' (−cos, sin). Example at 15° with LL=2 and LT=7: LLX1=1, LLY1=2, LTX1=2, LTY1=7 after
            ' rounding.
            LLX1 = LL * Math.Sin(MySP.Angle * Math.PI / 180)
            LTX1 = LT * Math.Sin(MySP.Angle * Math.PI / 180)
            LLY1 = LL * Math.Cos(MySP.Angle * Math.PI / 180)
            LTY1 = LT * Math.Cos(MySP.Angle * Math.PI / 180)
            ' Points run from the head down one side (narrow, then step out to wide), across the
            ' fixed-length end, and back up the other side. CloseFigure joins PTS(7) to PTS(0)
            ' across the head.
            ReDim PTS(7)
            PTS(0).X = X2 - LLX1
            PTS(1).X = X1 - LLX1
            PTS(2).X = X1 - LTX1
            PTS(3).X = LX - LTX1
            PTS(4).X = LX + LTX1
            PTS(5).X = X1 + LTX1
            PTS(6).X = X1 + LLX1
            PTS(7).X = X2 + LLX1
            PTS(0).Y = Y2 - LLY1
            PTS(1).Y = Y1 - LLY1
            PTS(2).Y = Y1 - LTY1
            PTS(3).Y = LY - LTY1
            PTS(4).Y = LY + LTY1
            PTS(5).Y = Y1 + LTY1
            PTS(6).Y = Y1 + LLY1
            PTS(7).Y = Y2 + LLY1
            DrawingPen.Dispose()

            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()
        End Sub

        ''' <summary>
        ''' Outlines a strut as a horizontal rectangle at the support elevation. Its ends may be
        ''' moved to wale beam faces, and its height follows the section size. DP.Handle is the
        ''' left-end pixel (X1, Y1).
        ''' </summary>
        Sub GenerateFromStrut(ByRef MySP As ModMain.Support, ByVal MyStrut As MOD_Struts.Strut, ByVal MyStage As Integer, ByRef MyG As MODgraphs.GraphSetting, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef DP As MOD_NewDrawingFunctions.DetectionPath, ByRef Xo As Integer, ByRef Yo As Integer, ByRef DS As DesignSection)
            Dim X1, X2 As Integer
            Dim X1R As Integer, X2R As Integer
            Dim Y1 As Integer
            Dim LT As Integer
            Dim LL As Integer
            Dim DY As Integer
            Dim DrawingPen As New System.Drawing.Pen(System.Drawing.Color.DimGray)
            Dim ScaleX, ScaleY As Double
            Dim TickX As Integer, TickY As Integer, Reverse As Integer
            Dim X1P, X2P As Double
            Dim mysolidBrush As New System.Drawing.SolidBrush(Color.Black)
            Dim TXT As String

            Dim Xo1w, Yo1w As Double

            ScaleX = MyG.ScaleX : ScaleY = MyG.ScaleY

            DP.ActualX = MySP.X
            DP.ActualY = MySP.Z

            ' TickX and TickY flip the axes when ReverseX or ReverseY is set. The reference
            ' becomes Xmax or Ymax, so for example X maps as Xo + (Xmax − x)·ScaleX.
            If MyG.ReverseX = False Then
                TickX = 1
                Xo1w = MyG.Xmin
            Else
                TickX = -1
                Xo1w = MyG.Xmax
            End If

            If MyG.ReverseY = False Then
                TickY = 1
                Yo1w = MyG.Ymin
            Else
                TickY = -1
                Yo1w = MyG.Ymax
            End If

            ' A nonzero angle makes the strut extend to the right of the support by Lfree; zero
            ' makes it extend to the left, ending at the support.
            If MySP.Angle <> 0 Then
                X1P = MySP.X
                X2P = MySP.X + MySP.Lfree
                Try
                    ' The near end moves to the wale face, while the far end works out to X +
                    ' Lfree. Example: X=10, face=10.3, Lfree=5 gives X1P=10.3 and X2P = 10.3 + 5 −
                    ' 0.3 = 15. Any exception, such as a bad index, is swallowed and the earlier
                    ' values stay.
                    If MySP.WaleBeamIndex >= 0 Then
                        X1P = DS.WaleBeams(MySP.WaleBeamIndex).tempXface
                        X2P = X1P + MySP.Lfree - (DS.WaleBeams(MySP.WaleBeamIndex).tempXface - MySP.X)
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' When an end wale beam is set, the far end goes to that beam's face and
                    ' overrides the value computed above.
                    If MySP.WaleBeamIndexEnd >= 0 Then
                        X2P = DS.WaleBeams(MySP.WaleBeamIndexEnd).tempXface
                    End If
                Catch ex As Exception
                End Try

                X1 = Xo + (X1P - Xo1w) * TickX * ScaleX
                X2 = Xo + (X2P - Xo1w) * TickX * ScaleX
            Else
                X1P = MySP.X - MySP.Lfree
                X2P = MySP.X
                Try
                    ' Here both ends shift together. Example: X=10, face=9.8, Lfree=5 gives
                    ' X2P=9.8 and X1P = 5 − 0.2 = 4.8, so the length stays Lfree.
                    If MySP.WaleBeamIndex >= 0 Then
                        X2P = DS.WaleBeams(MySP.WaleBeamIndex).tempXface
                        X1P = X1P - (MySP.X - DS.WaleBeams(MySP.WaleBeamIndex).tempXface)
                    End If
                Catch ex As Exception
                End Try
                Try
                    If MySP.WaleBeamIndexEnd >= 0 Then
                        X1P = DS.WaleBeams(MySP.WaleBeamIndexEnd).tempXface
                    End If
                Catch ex As Exception
                End Try
                X1 = Xo + (X1P - Xo1w) * TickX * ScaleX
                X2 = Xo + (X2P - Xo1w) * TickX * ScaleX
            End If

            ' Unlike the wall methods, Y uses the Tick reference. Without ReverseY this is Yo + (Z
            ' − Ymin)·ScaleY.
            Y1 = Yo + (MySP.Z - Yo1w) * TickY * ScaleY
            X1R = Y1

            ' Active struts are at least 8 px thick and grow with the pipe diameter, the flange
            ' width for flat sections, or D otherwise. Inactive struts are fixed at 7.
            If MySP.IsActive(MyStage) Then
                LT = 8
                If MyStrut.IsPipe Then
                    LT = Math.Max(LT, MyStrut.D * ScaleY * MyI.ConvDX)
                Else
                    If MyStrut.IsFlat Then
                        LT = Math.Max(LT, MyStrut.bf * ScaleY * MyI.ConvDX)
                    Else
                        LT = Math.Max(LT, MyStrut.D * ScaleY * MyI.ConvDX)
                    End If
                End If
            Else
                LT = 7
            End If
            ' Integer assignment rounds half to even, so LT=7 gives LL=4 and then 6 after the
            ' padding below: a band 12 px tall. LT=8 gives 4 and then 6 as well.
            LL = LT / 2
            DP.Handle.X = X1 : DP.Handle.Y = Y1

            ReDim PTS(3)

            LL = LL + 2 'extra few pixels
            PTS(0).X = X1 : PTS(1).X = X2 : PTS(2).X = X2 : PTS(3).X = X1
            PTS(0).Y = Y1 - LL : PTS(1).Y = Y1 - LL : PTS(2).Y = Y1 + LL : PTS(3).Y = Y1 + LL
            DrawingPen.Dispose() : mysolidBrush.Dispose()

            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()
        End Sub

        ''' <summary>
        ''' Outlines a floor slab as a rectangle whose top sits about half a slab depth above the
        ''' support elevation. X follows ReverseX, while Y always uses Ymax minus Z. DP.Handle is
        ''' the top-left pixel (X1, Y1).
        ''' </summary>
        Sub GenerateFromFloorSlab(ByRef MySP As ModMain.Support, ByVal MySlab As MOD_Slabs.Slab, ByVal MyStage As Integer, ByRef MyG As MODgraphs.GraphSetting, ByRef MyI As MODprojectInfo.ProjectInformation, ByVal SCLLOAD As Double, ByRef DP As MOD_NewDrawingFunctions.DetectionPath, ByRef Xo As Integer, ByRef Yo As Integer)
            Dim X1, X2 As Integer
            Dim Y1, Y2 As Integer
            Dim LX, LY As Integer
            Dim DrawingPen As New System.Drawing.Pen(System.Drawing.Color.DimGray)
            Dim mysolidBrush As New System.Drawing.SolidBrush(Color.DimGray)
            Dim ScaleX, ScaleY As Double
            Dim TickX As Integer, TickY As Integer
            Dim Xmine, Ymine As Double

            ScaleX = MyG.ScaleX : ScaleY = MyG.ScaleY

            DP.ActualX = MySP.X
            DP.ActualY = MySP.Z

            If MyG.ReverseX = False Then
                TickX = 1
                Xmine = MyG.Xmin
            Else
                TickX = -1
                Xmine = MyG.Xmax
            End If

            If MyG.ReverseY = False Then
                TickY = 1
                Ymine = MyG.Ymin
            Else
                TickY = -1
                Ymine = MyG.Ymax
            End If
            Dim TXT As String

            Dim Xo1w, Yo1w As Double
            Dim LL As Integer, LT As Integer
            ' LL is the slab depth converted with ConvLD and scaled, with a minimum of 8 px. It
            ' only sets the upward shift of Y1.
            LL = MySlab.D / MyI.ConvLD * ScaleY
            LL = Math.Max(LL, 8)
            If MySP.Angle <> 0 Then
                ' The span matches the strut rule: to the right of the support by Lfree for a
                ' nonzero angle, otherwise to the left.
                X1 = Xo + (MySP.X - Xmine) * TickX * ScaleX
                X2 = Xo + ((MySP.X + MySP.Lfree) - Xmine) * TickX * ScaleX
            Else
                X1 = Xo + ((MySP.X - MySP.Lfree) - Xmine) * TickX * ScaleX
                X2 = Xo + (MySP.X - Xmine) * TickX * ScaleX
            End If

            Y1 = Yo + (MyG.Ymax - MySP.Z) * ScaleY - LL / 2

            LT = LL
            Y2 = Y1

            ' LT, the drawn thickness, is recomputed from depth·ConvDX·ScaleY with an 8 px
            ' minimum.
            LT = Math.Max(8, MySlab.D * MyI.ConvDX * ScaleY)

            DP.Handle.Y = Y1 : DP.Handle.X = X1
            ReDim PTS(3)

            PTS(0).X = X1 : PTS(1).X = X2 : PTS(2).X = X2 : PTS(3).X = X1
            ' The rectangle runs from 1 px above Y1 to LT + 2 px below it. Example: Y1=100 and
            ' LT=8 give y 99..110.
            PTS(0).Y = Y1 - 1 : PTS(1).Y = Y1 - 1 : PTS(2).Y = Y1 + LT + 2 : PTS(3).Y = Y1 + LT + 2
            DrawingPen.Dispose() : mysolidBrush.Dispose()

            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()
        End Sub


        ''' <summary>
        ''' Outlines a raker as a four-sided band from its head at the support (or wale face) down
        ''' to its foot Lfree away along the angle. The head pixel becomes DP.Handle.
        ''' </summary>
        Sub GenerateFromRaker(ByRef MySP As ModMain.Support, ByVal MyST As MOD_Struts.Strut, ByVal MyStage As Integer, ByRef MyG As MODgraphs.GraphSetting, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef DP As MOD_NewDrawingFunctions.DetectionPath, ByRef Xo As Integer, ByRef Yo As Integer, ByRef DS As DesignSection)
            Dim X1, X2, X12, X13, X23 As Integer
            Dim Y1, Y2, Y12, Y13, Y23 As Integer
            Dim LX, LY As Integer
            Dim DrawingPen As New System.Drawing.Pen(System.Drawing.Color.DimGray)
            Dim X22, Y22 As Single
            Dim mySlopeBrush As New System.Drawing.SolidBrush(Color.LightGray)
            Dim ScaleX, ScaleY As Double
            Dim TXT As String
            Dim LL As Integer, LT As Integer
            Dim TP As Double
            Dim myPosition, mX As Double, Pix As Integer, Piy As Integer
            Dim dXb As Integer
            Dim dYb As Integer
            Dim Xo1w1 As Double

            ScaleX = MyG.ScaleX : ScaleY = MyG.ScaleY
            DP.ActualX = MySP.X
            DP.ActualY = MySP.Z

            ' The head X uses the wale beam face when one is assigned; if the lookup fails, the
            ' exception is swallowed and the support X is kept.
            Xo1w1 = MySP.X
            Try
                If MySP.WaleBeamIndex >= 0 Then
                    Xo1w1 = DS.WaleBeams(MySP.WaleBeamIndex).tempXface
                End If
            Catch ex As Exception
            End Try

            X12 = Xo + (Xo1w1 - MyG.Xmin) * ScaleX
            Y12 = Yo + (MyG.Ymax - MySP.Z) * ScaleY
            ' The foot is reached by stepping left by Lfree·cos and down by Lfree·sin, as in the
            ' tieback outline.
            X13 = X12 - MySP.Lfree * Math.Cos(MySP.Angle * Math.PI / 180) * ScaleX
            Y13 = Y12 + MySP.Lfree * Math.Sin(MySP.Angle * Math.PI / 180) * ScaleY

            mX = MySP.Angle * Math.PI / 180
            If MySP.IsActive(MyStage) Then
                LT = 8
                If MyST.IsPipe Then
                    LT = Math.Max(LT, MyST.D * ScaleY * MyI.ConvDX)
                Else
                    If MyST.IsFlat Then
                        LT = Math.Max(LT, MyST.bf * ScaleY * MyI.ConvDX)
                    Else
                        LT = Math.Max(LT, MyST.D * ScaleY * MyI.ConvDX)
                    End If
                End If
            Else
                ' Inactive rakers are 6 px thick, so LL = 3. Active ones follow the same section
                ' rule as struts.
                LT = 6
            End If
            LL = System.Math.Max(2, (0.5 * LT))
            X1 = X12
            X2 = X13
            X23 = X13
            X22 = X12
            ' By default the sides are offset straight up and down by LL at both ends, which suits
            ' shallow angles. dXb stays 0 and dYb is 1.
            Y1 = Y12 - LL
            Y2 = Y13 - LL
            Y23 = Y13 + LL
            Y22 = Y12 + LL
            dYb = 1
            ' For steep rakers between 60° and 120°, offsets run perpendicular to the raker
            ' instead. At 90° the band is widened sideways by ±LL with no vertical change.
            If MySP.Angle >= 60 And MySP.Angle <= 120 Then
                X23 = X13 + LL * Math.Sin(mX)
                X1 = X12 - LL * Math.Sin(mX)
                X22 = X12 + LL * Math.Sin(mX)
                X2 = X13 - LL * Math.Sin(mX)
                Y23 = Y13 + LL * Math.Cos(mX)
                Y1 = Y12 - LL * Math.Cos(mX)
                Y22 = Y12 + LL * Math.Cos(mX)
                Y2 = Y13 - LL * Math.Cos(mX)
                ' Extra padding of about 2 px along the perpendicular. At 90° dXb=2 and dYb=0.
                dXb = System.Math.Round(2 * Math.Sin(mX))
                dYb = System.Math.Round(2 * Math.Cos(mX))
            End If


            DP.Handle.X = X12
            DP.Handle.Y = Y12

            ReDim PTS(3)

            ' Order: head upper side, foot upper side, foot lower side, head lower side, each
            ' pushed outward by the padding.
            PTS(0).X = X1 + dXb : PTS(1).X = X2 - dXb : PTS(2).X = X23 - dXb : PTS(3).X = X22 + dXb
            PTS(0).Y = Y1 - dYb : PTS(1).Y = Y2 - dYb : PTS(2).Y = Y23 + dYb : PTS(3).Y = Y22 + dYb
            DrawingPen.Dispose() : mySlopeBrush.Dispose()

            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()
        End Sub

        ''' <summary>
        ''' Outlines a fixed support as a fixed-size pixel symbol centred on the support,
        ''' independent of scale. The centre pixel is DP.Handle.
        ''' </summary>
        Sub GenerateFromFixedSupport(ByRef MySP As ModMain.Support, ByVal MyStage As Integer, ByRef MyG As MODgraphs.GraphSetting, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef DP As MOD_NewDrawingFunctions.DetectionPath, ByRef Xo As Integer, ByRef Yo As Integer)
            Dim X1, X2 As Integer
            Dim X1R As Integer, X2R As Integer
            Dim Y1, Y2 As Integer
            Dim X12, Y12, Y13, Y14 As Integer
            Dim BaseW As Integer
            Dim DY As Integer
            Dim HatchW As Integer

            HatchW = 8
            BaseW = 18 : DY = 4
            Dim DrawingPen As New System.Drawing.Pen(System.Drawing.Color.DimGray)
            Dim mysolidBrush As New System.Drawing.SolidBrush(Color.Red)
            Dim ScaleX, ScaleY As Double
            Dim TickX As Integer, TickY As Integer
            Dim Xmine, Ymine As Double


            ScaleX = MyG.ScaleX : ScaleY = MyG.ScaleY
            DP.ActualX = MySP.X
            DP.ActualY = MySP.Z

            If MyG.ReverseX = False Then
                TickX = 1
                Xmine = MyG.Xmin
            Else
                TickX = -1
                Xmine = MyG.Xmax
            End If

            If MyG.ReverseY = False Then
                TickY = 1
                Ymine = MyG.Ymin
            Else
                TickY = -1
                Ymine = MyG.Ymax
            End If

            DrawingPen.Width = 1

            X1 = Xo + (MySP.X - Xmine) * TickX * ScaleX
            Y1 = Yo + (MySP.Z - Ymine) * TickY * ScaleY

            DrawingPen.Width = 1
            DP.Handle.X = X1
            DP.Handle.Y = Y1
            ' AA ends at X1 − 9 − 4 − 1 = X1 − 14. X12 is then reused so that AB = X1 + 5 + 9 + 1
            ' = X1 + 15.
            X12 = X1 - BaseW / 2 - HatchW / 2 - 1
            Y12 = Y1 - DY / 2
            Y13 = BaseW / 2
            Y14 = DY
            Dim AA As Integer
            AA = X12
            X12 = X1 + HatchW / 2 + 1
            Y12 = Y1 - DY / 2
            Dim AB As Integer
            AB = X12 + BaseW / 2 + 1
            X2 = X1 - HatchW / 2
            Y2 = Y1 - HatchW / 2
            ' Tracing the values: a bar from x X1−14 to X1+15 between y Y1−4 and Y1+4. The top
            ' edge peaks at (X1, Y1−6) between X1−5 and X1+4, and the bottom edge dips to (X1,
            ' Y1+6) at the same spots.
            ReDim PTS(9)
            X2 = X1 - HatchW / 2
            Y2 = Y1 - HatchW / 2
            '
            PTS(0).X = AA
            PTS(1).X = AA + BaseW / 2
            PTS(2).X = X1
            PTS(3).X = X1 + HatchW / 2
            '
            PTS(4).X = AB
            PTS(5).X = PTS(4).X
            PTS(6).X = PTS(3).X
            PTS(7).X = PTS(2).X
            PTS(8).X = PTS(1).X
            PTS(9).X = PTS(0).X
            PTS(0).Y = Y12 - 2
            PTS(1).Y = PTS(0).Y
            PTS(2).Y = Y1 - 0.5 * HatchW - 2
            PTS(3).Y = PTS(0).Y
            PTS(4).Y = PTS(0).Y
            PTS(5).Y = PTS(0).Y + DY + 4
            PTS(6).Y = PTS(5).Y
            PTS(7).Y = PTS(2).Y + HatchW + 4
            PTS(8).Y = PTS(5).Y
            PTS(9).Y = PTS(5).Y
            DrawingPen.Dispose() : mysolidBrush.Dispose()

            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()
        End Sub

        ''' <summary>
        ''' Outlines a spring support as a quadrilateral from a small base at the support pixel to
        ''' the far end of a zigzag. The zigzag is rotated by the support angle. The centre pixel is
        ''' DP.Handle.
        ''' </summary>
        Sub GenerateFromSpringSupport(ByRef MySP As ModMain.Support, ByVal MyStage As Integer, ByRef MyG As MODgraphs.GraphSetting, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef DP As MOD_NewDrawingFunctions.DetectionPath, ByRef Xo As Integer, ByRef Yo As Integer)
            Dim HatchW As Integer
            Dim X1, Y1 As Integer
            Dim DY As Integer
            Dim DX As Integer
            Dim K As Integer
            HatchW = 8
            Y1 = 18 : DY = 4
            Dim DrawingPen As New System.Drawing.Pen(System.Drawing.Color.DimGray)
            Dim mysolidBrush As New System.Drawing.SolidBrush(Color.Red)
            Dim ScaleX, ScaleY As Double
            Dim TickX As Integer, TickY As Integer
            Dim TXT As String

            Dim XC, yc As Integer
            Dim XR() As Double, ZR() As Double
            Dim ANG As Double
            Dim Xmine As Double, Ymine As Double
            ScaleX = MyG.ScaleX : ScaleY = MyG.ScaleY
            DP.ActualX = MySP.X
            DP.ActualY = MySP.Z
            DrawingPen.Width = 1

            If MyG.ReverseX = False Then
                TickX = 1
                Xmine = MyG.Xmin
            Else
                TickX = -1
                Xmine = MyG.Xmax
            End If

            If MyG.ReverseY = False Then
                TickY = 1
                Ymine = MyG.Ymin
            Else
                TickY = -1
                Ymine = MyG.Ymax
            End If


            DrawingPen.Width = 1

            XC = Xo + (MySP.X - Xmine) * TickX * ScaleX
            yc = Yo + (MySP.Z - Ymine) * TickY * ScaleY
            DP.Handle.X = XC
            DP.Handle.Y = yc
            DrawingPen.Color = Color.DarkBlue

            If MySP.IsActive(MyStage) = False Then
                DrawingPen.Color = System.Drawing.Color.DimGray
                mysolidBrush.Color = System.Drawing.Color.DimGray
                DrawingPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
            End If

            ' Seven zigzag points in pixels relative to (XC, yc): (0,0), (4,4), (8,−4), (12,4),
            ' (16,−4), (20,4), (20,−4). Each step is DY=4.
            ReDim XR(6)
            ReDim ZR(6)
            XR(0) = XC
            ZR(0) = yc

            XR(1) = XR(0) + DY
            ZR(1) = ZR(0) + DY

            K = 2
            XR(K) = XR(K - 1) + DY
            ZR(K) = ZR(K - 1) - DY * 2
            K = 3
            XR(K) = XR(K - 1) + DY
            ZR(K) = ZR(K - 1) + DY * 2
            K = 4
            XR(K) = XR(K - 1) + DY
            ZR(K) = ZR(K - 1) - DY * 2
            K = 5
            XR(K) = XR(K - 1) + DY
            ZR(K) = ZR(K - 1) + DY * 2
            K = 6
            XR(K) = XR(K - 1)
            ZR(K) = ZR(K - 1) - DY * 2

            ' ANG is π minus the angle in radians, so an angle of 180° gives 0 and skips the
            ' rotation call. An angle of 0° gives π.
            ANG = Math.PI - MySP.Angle * Math.PI / 180
            If ANG <> 0 Then Rotate_CoordinatesMult(XR, ZR, XR(0), ZR(0), ANG)
            PTS = New System.Drawing.Point(3) {}

            ' The base corners sit DY to either side and HatchW/2 back along ANG. At Angle 0
            ' (ANG=π) they evaluate to (XC+4, yc+4) and (XC+4, yc−4).
            PTS(0).X = CInt(XC + DY * Math.Sin(ANG) - HatchW / 2 * Math.Cos(ANG))
            PTS(0).Y = CInt(yc - DY * Math.Cos(ANG) - HatchW / 2 * Math.Sin(ANG))
            ' The other two corners are the last two zigzag points after rotation.
            PTS(1).X = XR(6)
            PTS(1).Y = ZR(6)
            PTS(2).X = XR(5)
            PTS(2).Y = ZR(5)
            PTS(3).X = CInt(XC - DY * Math.Sin(ANG) - HatchW / 2 * Math.Cos(ANG))
            PTS(3).Y = CInt(yc + DY * Math.Cos(ANG) - HatchW / 2 * Math.Sin(ANG))
            DrawingPen.Dispose() : mysolidBrush.Dispose()


            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()

        End Sub
        ''' <summary>
        ''' Outlines a soil nail with the same band construction as GenerateFromTieback, using the
        ''' nail's own head (X, Z) and end (X2, Z2) coordinates instead of an angle and lengths.
        ''' Width still comes from the supplied tieback's Dfix.
        ''' </summary>
        Sub GenerateFromNail(ByRef MySP As MOD_SlopeStabl.SoilNail, ByRef MyTB As MOD_Tiebacks.Tieback, ByVal MyStage As Integer, ByRef MyG As MODgraphs.GraphSetting, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef DP As MOD_NewDrawingFunctions.DetectionPath, ByRef Xo As Integer, ByRef Yo As Integer)
            Dim X1, X2 As Integer
            Dim Y1, Y2 As Integer
            Dim LX, LY As Integer
            Dim DrawingPen As New System.Drawing.Pen(System.Drawing.Color.DimGray)
            Dim ScaleX, ScaleY As Double
            Dim LL As Double, LT As Double
            ScaleX = MyG.ScaleX : ScaleY = MyG.ScaleY

            DP.ActualX = MySP.X
            DP.ActualY = MySP.Z

            X1 = Xo + (MySP.X - MyG.Xmin) * ScaleX
            Y1 = Yo + (MyG.Ymax - MySP.Z) * ScaleY
            X2 = Xo + (MySP.X1 - MyG.Xmin) * ScaleX
            Y2 = Yo + (MyG.Ymax - MySP.Z1) * ScaleY
            ' With X2,Y2 set back to the head, PTS(0) and PTS(1) coincide. The outline is
            ' effectively the wide band of half-width LT from the head to LX,LY.
            X2 = X1
            Y2 = Y1
            LX = Xo + (MySP.X2 - MyG.Xmin) * ScaleX
            LY = Yo + (MyG.Ymax - MySP.Z2) * ScaleY

            DP.Handle.X = 0 : DP.Handle.Y = 0
            LL = 2
            DrawingPen.Width = 6
            ' As for tiebacks: 6 px when inactive, otherwise the larger of 8 and the scaled
            ' diameter, less 2. LT is half of that plus 2.
            If MySP.IsActive(MyStage) Then
                DrawingPen.Width = 8 : DrawingPen.Width = Math.Max(DrawingPen.Width, MyTB.Dfix * MyI.ConvDX * ScaleX) : DrawingPen.Width = DrawingPen.Width - 2
            End If
            LT = (DrawingPen.Width / 2) + 2
            DrawingPen.Width = 2
            DrawingPen.Color = System.Drawing.Color.DimGray
            Dim LLX1, LLY1, LTX1, LTY1 As Integer
            LLX1 = LL * Math.Sin(MySP.Angle * Math.PI / 180)
            LTX1 = LT * Math.Sin(MySP.Angle * Math.PI / 180)
            LLY1 = LL * Math.Cos(MySP.Angle * Math.PI / 180)
            LTY1 = LT * Math.Cos(MySP.Angle * Math.PI / 180)
            ReDim PTS(7)
            PTS(0).X = X1 - LLX1
            PTS(1).X = X2 - LLX1
            PTS(2).X = X2 - LTX1
            PTS(3).X = LX - LTX1
            PTS(4).X = LX + LTX1
            PTS(5).X = X2 + LTX1
            PTS(6).X = X2 + LLX1
            PTS(7).X = X1 + LLX1
            PTS(0).Y = Y1 - LLY1
            PTS(1).Y = Y2 - LLY1
            PTS(2).Y = Y2 - LTY1
            PTS(3).Y = LY - LTY1
            PTS(4).Y = LY + LTY1
            PTS(5).Y = Y2 + LTY1
            PTS(6).Y = Y2 + LLY1
            PTS(7).Y = Y1 + LLY1
            DrawingPen.Dispose()

            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()
        End Sub

    End Class


End Module
