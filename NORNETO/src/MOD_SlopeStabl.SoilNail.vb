' Copies, resizes and draws soil nails for a slope stability model. Each nail runs from its head
' (X, Z) to its bottom (X2, Z2). Angle is in degrees, and the free length Lfree is measured from
' the head before the fixed length Lfix begins. Six per-stage input arrays are indexed by stage
' and are kept the same length by RedimInputParameters and the stage editing methods, while
' ResetResults sizes the per-stage result arrays. SetAngle must run before the drawing methods and
' SetNailElements, because they all read Angle. SetNailElements fills the Xi and Zi nodes that
' DrawDistribution walks.
Imports NORNETO.MODprojectInfo
Imports NORNETO.MODgraphs

Partial Module MOD_SlopeStabl
    REM =======================================================
    Partial Public Class SoilNail
        ''' <summary>
        ''' Copies the scalar fields first, then sizes S2's stage arrays from S1's IsActive upper
        ''' bound and copies the six per-stage inputs. Results are not copied, and S2's result
        ''' arrays end up freshly allocated and zeroed. Each of S1's input arrays must reach at
        ''' least IsActive's upper bound, or the loop throws.
        ''' </summary>
        Public Sub Copy(ByRef S1 As SoilNail, ByRef S2 As SoilNail)
            S2.Name = S1.Name
            S2.TiebackIndex = S1.TiebackIndex
            S2.Ltotal = S1.Ltotal
            S2.Lfree = S1.Lfree
            S2.Lfix = S1.Lfix
            S2.Angle = S1.Angle
            S2.IsPermanent = S1.IsPermanent
            S2.ExamineInternal = S1.ExamineInternal
            S2.IncludeShear = S1.IncludeShear
            S2.X = S1.X
            S2.Z = S1.Z
            S2.X1 = S1.X1
            S2.Z1 = S1.Z1
            S2.X2 = S1.X2
            S2.Z2 = S1.Z2
            S2.nDIV = S1.nDIV
            S2.DL = S1.DL
            S2.S = S1.S
            S2.AnglePlate = S1.AnglePlate
            S2.UsePlate = S1.UsePlate
            S2.PlateIndex = S1.PlateIndex
            S2.PlatePositionOption = S1.PlatePositionOption
            S2.PlateConnectOffset = S1.PlateConnectOffset
            S2.PlateUseUserStrength = S1.PlateUseUserStrength
            S2.PlateUserStrength = S1.PlateUserStrength
            S2.PlateConnectPosition = S1.PlateConnectPosition
            S2.ConnectToFacing = S1.ConnectToFacing
            S2.FacingIndex = S1.FacingIndex
            Dim j As Integer
            Dim Nst As Integer
            ' Nst is an upper bound, not a count, so three stages give Nst = 2 and the loop copies
            ' indices 0, 1 and 2.
            Nst = S1.IsActive.GetUpperBound(0)
            S2.RedimInputParameters(Nst)
            S2.ResetResults(Nst)
            For j = 0 To Nst
                S2.IsActive(j) = S1.IsActive(j)
                S2.UseCapacityLoss(j) = S1.UseCapacityLoss(j)
                S2.CapLoss(j) = S1.CapLoss(j)
                S2.Tcorroded(j) = S1.Tcorroded(j)
                S2.UseCustomCap(j) = S1.UseCustomCap(j)
                S2.CustomCap(j) = S1.CustomCap(j)
            Next j
        End Sub

        ''' <summary>
        ''' A Nothing source array gives a Nothing destination. Otherwise S2 is replaced by a new
        ''' array of the same upper bound, and each slot gets its own new SoilNail, which is then
        ''' filled by the single-nail Copy. Every source element must be non-Nothing, because the
        ''' single-nail Copy reads its fields.
        ''' </summary>
        Public Sub Copy(ByRef S1() As SoilNail, ByRef S2() As SoilNail)
            Dim j As Integer
            Dim ib As Integer
            If S1 Is Nothing Then
                S2 = Nothing
            Else
                ib = S1.GetUpperBound(0)
                ReDim S2(ib)
                For j = 0 To ib
                    S2(j) = New SoilNail(0, 0, 0, 0, 1, 1, 0)
                    Copy(S1(j), S2(j))
                Next j
            End If
        End Sub

        ''' <summary>
        ''' ReDim Preserve keeps existing values up to the smaller bound, and new slots start as
        ''' False or 0. Going from upper bound 1 to 2 keeps stages 0 and 1 and adds stage 2 as
        ''' inactive with zero capacities.
        ''' </summary>
        Public Sub RedimInputParameters(ByVal nST As Integer)
            ReDim Preserve IsActive(nST)
            ReDim Preserve CustomCap(nST)
            ReDim Preserve CapLoss(nST)
            ReDim Preserve Tcorroded(nST)
            ReDim Preserve UseCapacityLoss(nST)
            ReDim Preserve UseCustomCap(nST)
        End Sub

        ''' <summary>
        ''' ReDim without Preserve throws away all earlier results, so this must run again whenever
        ''' the stage count changes before results are read by stage. Tc is two-dimensional, with a
        ''' first index from 0 to 4 and a second index per stage.
        ''' </summary>
        Public Sub ResetResults(ByVal Nst As Integer)
            ReDim Fx(Nst)
            ReDim FxMAX(Nst)
            ReDim Fhead(Nst)
            ReDim IxxCalc(Nst)
            ReDim SxxCalc(Nst)
            ReDim Tc(4, Nst)
            ReDim Tshear(Nst)
            ReDim TshearMax(Nst)
            ReDim XintShear(Nst)
            ReDim ZintShear(Nst)
            ReDim IintShear(Nst)
            ReDim XintShearMAX(Nst)
            ReDim ZintShearMAX(Nst)
            ReDim IintShearMAX(Nst)
            ReDim DRside(Nst)
            ReDim StressCheck(Nst)
            ReDim StressCheckGEO(Nst)
            ReDim StressCheckSTR(Nst)
            ReDim StressCheckSTRV(Nst)
            ReDim Pall(Nst)
            ReDim Pult(Nst)
            ReDim PallSTR(Nst)
            ReDim PallGEO(Nst)
            ReDim PultSTR(Nst)
            ReDim PultGEO(Nst)
            ReDim FS_GEO(Nst)
            ReDim PultSTRV(Nst)
            ReDim MultSRT(Nst)
            ReDim PlateBearingStrengthGEO(Nst)
            ReDim PlateBearingStrengthSTR(Nst)
            ReDim PlateBendingM(Nst)
            ReDim PlateBendingStrength(Nst)
            ReDim PlateRATM(Nst)
            ReDim PlateRATP(Nst)
            ReDim PlatePunchingArea(Nst)
            ReDim PlatePunchingDistance(Nst)
            ReDim PlatePunchingPerimeter(Nst)
        End Sub

        ''' <summary>
        ''' The range is inclusive. OptionSetAllB replaces it with the whole IsActive array. An
        ''' out-of-range index is swallowed by the Try, so entries set before it keep the new state.
        ''' For example, 1 to 5 on upper bound 3 sets stages 1 to 3 and then stops silently.
        ''' </summary>
        Public Sub SetActiveFrom(ByVal MyN1 As Integer, ByVal MyN2 As Integer, ByRef StateB As Boolean, ByVal OptionSetAllB As Boolean)
            Dim j As Integer
            If OptionSetAllB Then
                MyN1 = 0
                MyN2 = IsActive.GetUpperBound(0)
            End If
            Try
                For j = MyN1 To MyN2
                    IsActive(j) = StateB
                Next j
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' The new last stage starts as a copy of the previous last stage's inputs. Upper bound 2
        ''' becomes 3, and stage 3 takes stage 2's values. Result arrays are not resized here.
        ''' </summary>
        Public Sub AddStage()
            Dim nST As Integer
            nST = IsActive.GetUpperBound(0) + 1
            RedimInputParameters(nST)
            CopyStageInput(nST - 1, nST)
        End Sub

        ''' <summary>
        ''' Only the six input arrays are passed to Array_RemoveItem. The result arrays are left at
        ''' their old length until ResetResults is called.
        ''' </summary>
        Public Sub DeleteStage(ByRef nDEL As Integer)
            Array_RemoveItem(IsActive, nDEL)
            Array_RemoveItem(CustomCap, nDEL)
            Array_RemoveItem(CapLoss, nDEL)
            Array_RemoveItem(UseCapacityLoss, nDEL)
            Array_RemoveItem(Tcorroded, nDEL)
            Array_RemoveItem(UseCustomCap, nDEL)
        End Sub

        ''' <summary>
        ''' AddStage appends a copy of the last stage, and the loop then shifts entries up by one
        ''' from the end down to iST + 1. For stages 0 to 2 with iST = 1, stage 3 takes old stage 2,
        ''' and stage 2 takes old stage 1. Stages 1 and 2 then both hold old stage 1's inputs. The
        ''' order must be descending so that no entry is overwritten before it moves. Errors are
        ''' swallowed.
        ''' </summary>
        Public Sub InsertStage(ByRef iST)
            Dim j As Integer
            Dim Nst As Integer
            AddStage()
            Nst = IsActive.GetUpperBound(0)
            Try
                For j = Nst To iST + 1 Step -1
                    CopyStageInput(j - 1, j)
                Next j
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Copies only the six input values from stage MyN1 to MyN2, leaving results untouched.
        ''' Both indices must be in range for all six arrays.
        ''' </summary>
        Public Sub CopyStageInput(ByRef MyN1 As Integer, ByRef MyN2 As Integer)
            IsActive(MyN2) = IsActive(MyN1)
            CustomCap(MyN2) = CustomCap(MyN1)
            CapLoss(MyN2) = CapLoss(MyN1)
            UseCapacityLoss(MyN2) = UseCapacityLoss(MyN1)
            UseCustomCap(MyN2) = UseCustomCap(MyN1)
            Tcorroded(MyN2) = Tcorroded(MyN1)
        End Sub

        ''' <summary>
        ''' Straight-line distance from head to bottom, worked out from the coordinates rather than
        ''' read from Ltotal. X - X2 = 6 and Z - Z2 = 8 give 10.
        ''' </summary>
        Public Function CalcLtotal() As Double
            CalcLtotal = Math.Sqrt((X - X2) ^ 2 + (Z - Z2) ^ 2)
        End Function

        Public Sub SetAngle()
            ' Acos returns 0..180 degrees, so the sign of Z - Z2 does not affect the angle. The
            ' length is taken unrounded (not Ltotal), so a level nail gives 0 or 180; equal end
            ' points give NaN. With X - X2 = 3 and a length of 5 the angle is 53.130.
            Angle = Math.Acos((X - X2) / CalcLtotal())
            ' Angle is stored in degrees, and every reader in this class converts it back with PI
            ' / 180.
            Angle *= (180 / Math.PI)
            Angle = Math.Round(Angle, 3)
        End Sub

        ''' <summary>
        ''' Draws the nail in three passes, then the bearing plate and its connector, then optional
        ''' check labels. The pens are changed and reused between the passes, so the order of
        ''' colour, width and transparency steps matters.
        ''' </summary>
        Public Sub Draw(ByRef g As Graphics, ByVal MyTB As Tieback, ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer, ByRef MyFont As Font)
            Dim MyPen As Pen
            MyPen = New Pen(Drawing.Color.DimGray)
            Dim ix As Single
            Dim iy As Single
            Dim TxtBrush As New SolidBrush(Drawing.Color.Black)
            Dim sc1 As Double, sc2 As Double
            Dim x1, x0 As Double
            Dim z1, z0 As Double
            Dim dx As Integer, dy As Integer
            Dim sx As Integer, sy As Integer
            Dim xt1 As Integer, yt1 As Integer
            Dim xt2 As Integer, yt2 As Integer
            Dim xp1 As Integer, yp1 As Integer
            Dim xp2 As Integer, yp2 As Integer
            Dim xq1 As Integer, yq1 As Integer
            Dim xq2 As Integer, yq2 As Integer
            Dim dp As Double
            Dim hp As Double
            Dim wp As Double
            sc1 = MyG.ScaleX
            sc2 = MyG.ScaleY
            ' Maps a model value to a pixel as origin + (value - axis start) * sign * scale. A
            ' reversed axis measures from its maximum with sign -1. With Xo = 50, scale 10, Xmin =
            ' 0 and X = 3, the pixel is 80. Reversed with Xmax = 10, it is 50 + (3 - 10) * -1 * 10
            ' = 120. Assigning to Integer rounds to the nearest whole pixel.
            If MyG.ReverseX = False Then
                sx = 1
                x0 = MyG.Xmin
            Else
                sx = -1
                x0 = MyG.Xmax
            End If
            If MyG.ReverseY = False Then
                sy = 1
                z0 = MyG.Ymin
            Else
                sy = -1
                z0 = MyG.Ymax
            End If
            xt1 = Xo + (X - x0) * sx * sc1
            yt1 = Yo + (Z - z0) * sy * sc2
            ' (x1, z1) is the end of the free length, found by stepping Lfree back from the head
            ' along Angle. With Angle 0 and Lfree 4, x1 = X - 4 and z1 = Z.
            x1 = X - (Lfree * Math.Cos(Angle * Math.PI / 180))
            z1 = Z - (Lfree * Math.Sin(Angle * Math.PI / 180))
            xt2 = Xo + (x1 - x0) * sx * sc1
            yt2 = Yo + (z1 - z0) * sy * sc2
            xp1 = Xo + (X2 - x0) * sx * sc1
            yp1 = Yo + (Z2 - z0) * sy * sc2
            MyPen.Color = Color.DimGray
            MyPen.DashStyle = Drawing.Drawing2D.DashStyle.Dash
            MyPen.Width = 3
            ' For an active stage, the fixed part from the bottom to (x1, z1) is first drawn as a
            ' thick black outline. Its width is at least 3 pixels, or the fixed diameter Dfix
            ' times ConvDX times the X scale if that is larger. The same line is then drawn again
            ' in FixColor, 2 pixels narrower, so a black border shows. An inactive stage gets only
            ' the dashed grey line.
            If IsActive(MyStage) = True Then
                MyPen.DashStyle = Drawing.Drawing2D.DashStyle.Solid
                MyPen.Color = Color.Black
                MyPen.Width = 3
                MyPen.Width = Math.Max(MyPen.Width, MyTB.Dfix * MyI.ConvDX * sc1)
                If (ShowTransparentB = True) Then MyPen.Color = Color.FromArgb(TranLevel, MyPen.Color.R, MyPen.Color.G, MyPen.Color.B)
                g.DrawLine(MyPen, xp1, yp1, xt2, yt2)
                MyPen.Color = MyTB.FixColor
                MyPen.Width = Math.Max(MyPen.Width - 2, 1)
            End If
            ' FromArgb replaces the alpha with TranLevel, so transparency must be reapplied after
            ' every colour change.
            If (ShowTransparentB = True) Then MyPen.Color = Color.FromArgb(TranLevel, MyPen.Color.R, MyPen.Color.G, MyPen.Color.B)
            Try
                ' Type 2 selects the GEO check. If the result arrays are shorter than MyStage, the
                ' error rethrown by SupportStressColor is swallowed here and the pen keeps
                ' FixColor.
                If ShowStressCheckB And (IsActive(MyStage) = True) Then MyPen.Color = SupportStressColor(MyStage, 2, ResultOptionB)
            Catch
            End Try
            g.DrawLine(MyPen, xp1, yp1, xt2, yt2)
            MyPen.Width = 2
            MyPen.Color = Color.DimGray
            If (IsActive(MyStage) = True) Then MyPen.Color = MyTB.StrandColor
            If (ShowTransparentB = True) Then MyPen.Color = Color.FromArgb(TranLevel, MyPen.Color.R, MyPen.Color.G, MyPen.Color.B)
            ' The strand is drawn 2 pixels wide from the bottom all the way to the head, on top of
            ' the fixed part.
            g.DrawLine(MyPen, xp1, yp1, xt1, yt1)

            'plot the plates
            wp = BearingPlates(PlateIndex).B * MyI.ConvDX
            ' dp and hp are half the plate's extent along AnglePlate. The line drawn below spans 2
            ' * wp and is centred on PlateConnectPosition.
            dp = wp * Math.Cos(AnglePlate * Math.PI / 180)
            hp = wp * Math.Sin(AnglePlate * Math.PI / 180)

            xq1 = Xo + (PlateConnectPosition.X + dp - x0) * sx * sc1
            xq2 = Xo + (PlateConnectPosition.X - dp - x0) * sx * sc1
            yq1 = Yo + (PlateConnectPosition.Y + hp - z0) * sy * sc2
            yq2 = Yo + (PlateConnectPosition.Y - hp - z0) * sy * sc2

            MyPen.Width = Math.Max(2, BearingPlates(PlateIndex).t1 * MyI.ConvDX * sc1)
            MyPen.Color = Color.DarkGreen
            If IsActive(MyStage) = False Then MyPen.Color = Color.LightGray
            If (IsActive(MyStage) = True) And (ShowStressCheckB = True) Then
                ' The global envelope wins over the envelope because it is tested last.
                MyPen.Color = interpolatedColor(Math.Max(PlateRATM(MyStage), PlateRATP(MyStage)))
                If Show_Envelopes Then MyPen.Color = interpolatedColor(Math.Max(PlateRATMmax, PlateRATPmax))
                If Show_GlobalEnvelopes Then MyPen.Color = interpolatedColor(Math.Max(PlateRATMmaxGlobal, PlateRATPmaxGlobal))
            End If
            g.DrawLine(MyPen, xq1, yq1, xq2, yq2)
            ' The connector runs from the plate centre to the nail head and uses the plate pen.
            xq1 = Xo + (PlateConnectPosition.X - x0) * sx * sc1
            yq1 = Yo + (PlateConnectPosition.Y - z0) * sy * sc2
            g.DrawLine(MyPen, xq1, yq1, xt1, yt1)
            If (IsActive(MyStage) = True) And (ShowStressCheckB = True) Then
                If Show_MinMax Then
                    ' The labels follow the same precedence as the plate colour. Assigning the
                    ' rounded numbers to String uses the current culture's number format.
                    Dim txt1 As String = Math.Round(StressCheckGEO(MyStage), 3)
                    If Show_Envelopes Then txt1 = Math.Round(StressCheckMaxGEO, 3)
                    If Show_GlobalEnvelopes Then txt1 = Math.Round(StressCheckMaxGEOGlobal, 3)
                    txt1 = "GEO= " & txt1
                    Dim txt2 As String = Math.Round(StressCheckSTR(MyStage), 3)
                    If Show_Envelopes Then txt2 = Math.Round(StressCheckMaxSTR, 3)
                    If Show_GlobalEnvelopes Then txt2 = Math.Round(StressCheckMaxSTRGlobal, 3)
                    txt2 = "STR= " & txt2
                    Dim TXT As String = txt1 & vbNewLine & txt2
                    Dim dirX As Double
                    ' dirX is +1 or -1 by the sign of cos(Angle) and is then clamped to 0 or 1. A
                    ' positive cosine shifts the GEO/STR label right by its measured width from
                    ' the bottom point.
                    dirX = Math.Cos(Angle * Math.PI / 180) / Math.Abs(Math.Cos(Angle * Math.PI / 180))
                    If dirX < 0 Then dirX = 0
                    ix = xp1 + g.MeasureString(TXT, MyFont, 200).ToSize.Width * dirX
                    iy = yp1 - 0.5 * g.MeasureString(TXT, MyFont, 200).ToSize.Height
                    g.DrawString(TXT, MyFont, TxtBrush, ix, iy)

                    TXT = "RATP= " & Math.Round(PlateRATP(MyStage), 3) & vbNewLine
                    TXT &= "RATM= " & Math.Round(PlateRATM(MyStage), 3)
                    If Show_Envelopes Then
                        TXT = "RATP= " & Math.Round(PlateRATPmax, 3) & vbNewLine
                        TXT &= "RATM= " & Math.Round(PlateRATMmax, 3)
                    End If
                    If Show_GlobalEnvelopes Then
                        TXT = "RATP= " & Math.Round(PlateRATPmaxGlobal, 3) & vbNewLine
                        TXT &= "RATM= " & Math.Round(PlateRATMmaxGlobal, 3)
                    End If
                    xp1 = Xo + (PlateConnectPosition.X - x0) * sx * sc1
                    yp1 = Yo + (PlateConnectPosition.Y - z0) * sy * sc2
                    ' dirX is already 0 or 1 here, so it becomes 0. The width term then drops out,
                    ' and the plate label starts 10 * cos(Angle) pixels from the plate centre.
                    If dirX >= 0 Then dirX = 0
                    ix = xp1 - g.MeasureString(TXT, MyFont, 200).ToSize.Width * dirX + 10 * Math.Cos(Angle * Math.PI / 180)
                    iy = yp1 - 0.5 * g.MeasureString(TXT, MyFont, 200).ToSize.Height
                    g.DrawString(TXT, MyFont, TxtBrush, ix, iy)
                End If
            End If
            MyPen.Dispose()
            TxtBrush.Dispose()
        End Sub

        ''' <summary>
        ''' Draws force arrows for an active stage. The axial force goes at the slip-surface
        ''' crossing point, and the head force goes at the plate connection. The shear force is
        ''' drawn only when IncludeShear is set. All values are divided by the spacing S and scaled
        ''' by SCLdraw.
        ''' </summary>
        Public Sub DrawResult(ByRef g As Graphics, ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByRef MyFont As Font, ByRef SCLdraw As Double)
            If IsActive(MyStage) = False Then Exit Sub
            Dim MyPen As Pen
            MyPen = New Pen(Drawing.Color.DarkGreen)
            Dim ix As Single
            Dim iy As Single
            Dim TxtBrush As New SolidBrush(Drawing.Color.Black)
            Dim sc1 As Double, sc2 As Double
            Dim x1, x0 As Double
            Dim z1, z0 As Double
            Dim dx As Integer, dy As Integer
            Dim sx As Integer, sy As Integer
            Dim xt1 As Integer, yt1 As Integer
            Dim xt2 As Integer, yt2 As Integer
            sc1 = MyG.ScaleX
            sc2 = MyG.ScaleY
            If MyG.ReverseX = False Then
                sx = 1
                x0 = MyG.Xmin
            Else
                sx = -1
                x0 = MyG.Xmax
            End If
            If MyG.ReverseY = False Then
                sy = 1
                z0 = MyG.Ymin
            Else
                sy = -1
                z0 = MyG.Ymax
            End If

            Dim dip As Double
            Dim R As Double
            Dim Rh As Double
            Dim ang As Double
            Dim Aref As Double
            Dim T As String

            'DISEGNA IL TIEBACK
            xt1 = Xo + (X - x0) * sx * sc1
            yt1 = Yo + (Z - z0) * sy * sc2
            xt2 = Xo + (PlateConnectPosition.X - x0) * sx * sc1
            yt2 = Yo + (PlateConnectPosition.Y - z0) * sy * sc2

            'ROTAZIONE NAIL
            dip = Angle * Math.PI / 180
            Try
                If (dip <> 0) And (Angle <> 180) And (Angle <> -180) Then
                    Aref = dip
                    dip = Math.Atan(sc2 * Math.Tan(dip) / sc1)
                    If (Math.Cos(Aref) < 0) And (Math.Cos(dip) > 0) Then dip += Math.PI
                End If
            Catch ex As Exception
            End Try

            ' The precedence is per-stage, then stage envelope, then global envelope. When both
            ' envelope flags are set, the global one wins because it is assigned last.
            Rh = Fhead(MyStage) / S
            If Show_Envelopes Then
                Rh = FheadMax / S
            End If
            If Show_GlobalEnvelopes Then
                Rh = FheadMaxGlobal / S
            End If
            ' The axial value and its drawing point come from the per-stage result, the stage
            ' envelope, or Rmax for the global envelope. The global case still uses the stage's
            ' XintShearMAX and ZintShearMAX point. A zero axial value jumps past both axial
            ' arrows, including the head arrow.
            If Show_GlobalEnvelopes = False And Show_Envelopes = False Then
                R = Fx(MyStage) / S
                If R <> 0 Then
                    xt1 = Xo + (XintShear(MyStage) - x0) * sx * sc1
                    yt1 = Yo + (ZintShear(MyStage) - z0) * sy * sc2
                Else
                    GoTo SheafStress
                End If
            Else
                If Show_GlobalEnvelopes = False Then
                    R = FxMAX(MyStage) / S
                    If R <> 0 Then
                        xt1 = Xo + (XintShearMAX(MyStage) - x0) * sx * sc1
                        yt1 = Yo + (ZintShearMAX(MyStage) - z0) * sy * sc2
                    Else
                        GoTo SheafStress
                    End If
                Else
                    R = Rmax / S
                    If R <> 0 Then
                        xt1 = Xo + (XintShearMAX(MyStage) - x0) * sx * sc1
                        yt1 = Yo + (ZintShearMAX(MyStage) - z0) * sy * sc2
                    Else
                        GoTo SheafStress
                    End If
                End If
            End If
            ang = -Math.PI * 2
            T = Math.Round(Math.Abs(R), 2) & " " & MyI.UnitWL
            If Show_GlobalEnvelopes Then
                ' The main label shows Rmax / S. When the global maximum differs, its value is
                ' added in parentheses.
                If Rmax <> RmaxGlobal Then
                    T &= " (" & Math.Round(Math.Abs(RmaxGlobal / S), 2) & " " & MyI.UnitWL & ")"
                End If
            End If
            ' The direction passed is ang + PI - dip, which equals -PI - dip because ang is -2 *
            ' PI.
            DrawLeader(g, xt1, yt1, R * SCLdraw, ang + Math.PI - dip, 10, 0, T, MyPen, MyFont, True)
            If (Rh > 0) Then
                T = "Rhead= " & Math.Round(Math.Abs(Rh), 2) & " " & MyI.UnitWL
                DrawLeader(g, xt2, yt2, Rh * SCLdraw, ang + Math.PI - dip, 10, 0, T, MyPen, MyFont, True)
            End If

SheafStress:
            Try
                If (IncludeShear) Then
                    If (Tshear(MyStage) > 0) Then
                        R = Tshear(MyStage) / S
                        xt1 = Xo + (XintShear(MyStage) - x0) * sx * sc1
                        yt1 = Yo + (ZintShear(MyStage) - z0) * sy * sc2
                        ' The shear arrow is turned from the screen nail direction by
                        ' DRside(MyStage) quarter turns. It is always placed at the per-stage
                        ' crossing point, whatever the envelope options are.
                        Rh = dip + DRside(MyStage) * Math.PI / 2
                        DrawLeader(g, xt1, yt1, R * SCLdraw, ang + Math.PI - Rh, 1, 0, Math.Round(Math.Abs(R), 2) & " " & MyI.UnitWL, System.Drawing.Pens.DarkViolet, MyFont, True)
                    End If
                End If
            Catch
            End Try
            ' The shear arrow uses the shared system pen Pens.DarkViolet, which is not disposed
            ' here. Only the locally created pen and brush are disposed.
            MyPen.Dispose()
            TxtBrush.Dispose()
        End Sub

        ''' <summary>
        ''' Fills two closed polygons. Each starts at the head, passes through every node in Xi and
        ''' Zi offset sideways by a distribution value times SCLdraw / S, ends at the bottom, and
        ''' closes back to the head. The first polygon uses SFdistribute in orange and the second
        ''' uses SFdistributeMOB in dark green, both with alpha TranLevel. Xi and Zi must be filled
        ''' by SetNailElements first, and both distributions must cover every node index for the
        ''' stage.
        ''' </summary>
        Public Sub DrawDistribution(ByRef g As Graphics, ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByRef MyFont As Font, ByRef SCLdraw As Double, ByRef TranLevel As Integer)
            If IsActive(MyStage) = False Then Exit Sub
            Dim MyPen As Pen
            MyPen = New Pen(Drawing.Color.DarkGreen)
            Dim TxtBrush As New SolidBrush(Drawing.Color.Orange)
            Dim sc1 As Double, sc2 As Double
            Dim dx As Integer, dy As Integer
            Dim sx As Integer, sy As Integer
            Dim xP1 As Integer, yP1 As Integer
            Dim xP2 As Integer, yP2 As Integer
            Dim i As Integer
            Dim Angtmp As Double
            Dim SF As Double
            Dim path1 As New System.Drawing.Drawing2D.GraphicsPath()
            Dim path2 As New System.Drawing.Drawing2D.GraphicsPath()
            Dim x0 As Double, z0 As Double
            sc1 = MyG.ScaleX
            sc2 = MyG.ScaleY
            If MyG.ReverseX = False Then
                sx = 1
                x0 = MyG.Xmin
            Else
                sx = -1
                x0 = MyG.Xmax
            End If
            If MyG.ReverseY = False Then
                sy = 1
                z0 = MyG.Ymin
            Else
                sy = -1
                z0 = MyG.Ymax
            End If
            'DISEGNA IL TIEBACK
            Angtmp = Angle * Math.PI / 180
            ' Turning a left-pointing nail by -PI keeps positive values on the same side of the
            ' nail. Angle 150 becomes -30 degrees, so the offset (-sin, cos) still points to the
            ' same side. For a level nail with Angtmp = 0, the offset is purely vertical, SF * sy.
            If Math.Cos(Angtmp) < 0 Then Angtmp += -Math.PI
            ' This drawing uses the same axis mapping as the nail, including ReverseX and ReverseY.
            xP1 = Xo + (X - x0) * sx * sc1
            yP1 = Yo + (Z - z0) * sy * sc2
            With path1
                For i = 0 To Xi.GetUpperBound(0)
                    SF = SFdistribute(i, MyStage) * SCLdraw / S
                    xP2 = Xo + (Xi(i) - x0) * sx * sc1 - SF * Math.Sin(Angtmp) * sx
                    yP2 = Yo + (Zi(i) - z0) * sy * sc2 + SF * Math.Cos(Angtmp) * sy
                    .AddLine(xP1, yP1, xP2, yP2)
                    xP1 = xP2
                    yP1 = yP2
                Next i
                xP2 = Xo + (X2 - x0) * sx * sc1
                yP2 = Yo + (Z2 - z0) * sy * sc2
                .AddLine(xP1, yP1, xP2, yP2)
                .CloseFigure()
            End With
            ' The text brush is reused as the fill brush, and its alpha is set from TranLevel
            ' before filling.
            TxtBrush.Color = Color.FromArgb(TranLevel, TxtBrush.Color.R, TxtBrush.Color.G, TxtBrush.Color.B)
            g.FillPath(TxtBrush, path1)

            xP1 = Xo + (X - x0) * sx * sc1
            yP1 = Yo + (Z - z0) * sy * sc2
            With path2
                For i = 0 To Xi.GetUpperBound(0)
                    SF = SFdistributeMOB(i, MyStage) * SCLdraw / S
                    xP2 = Xo + (Xi(i) - x0) * sx * sc1 - SF * Math.Sin(Angtmp) * sx
                    yP2 = Yo + (Zi(i) - z0) * sy * sc2 + SF * Math.Cos(Angtmp) * sy
                    .AddLine(xP1, yP1, xP2, yP2)
                    xP1 = xP2
                    yP1 = yP2
                Next i
                xP2 = Xo + (X2 - x0) * sx * sc1
                yP2 = Yo + (Z2 - z0) * sy * sc2
                .AddLine(xP1, yP1, xP2, yP2)
                .CloseFigure()
            End With
            TxtBrush.Color = Color.DarkGreen
            TxtBrush.Color = Color.FromArgb(TranLevel, TxtBrush.Color.R, TxtBrush.Color.G, TxtBrush.Color.B)
            g.FillPath(TxtBrush, path2)
            path1.Dispose()
            path2.Dispose()
            MyPen.Dispose()
            TxtBrush.Dispose()

        End Sub

        ''' <summary>
        ''' Type selects which check is used: 0 for the combined check, 1 for STR and 2 for GEO.
        ''' StressResultB picks the per-stage value (0), the stage envelope (1) or the global
        ''' envelope (2). The chosen ratio is passed to interpolatedColor. Draw uses Type 2.
        ''' </summary>
        Public Function SupportStressColor(ByRef MyN As Integer, ByRef Type As Integer, ByRef StressResultB As Integer) As Color
            Dim CR As Double
            Try
                Select Case Type
                    Case 0
                        Select Case StressResultB
                            Case 0
                                CR = StressCheck(MyN)
                            Case 1
                                CR = StressCheckMax
                            Case 2
                                CR = StressCheckMaxGlobal
                        End Select
                    Case 1
                        Select Case StressResultB
                            Case 0
                                CR = StressCheckSTR(MyN)
                            Case 1
                                CR = StressCheckMaxSTR
                            Case 2
                                CR = StressCheckMaxSTRGlobal
                        End Select
                    Case 2
                        Select Case StressResultB
                            Case 0
                                CR = StressCheckGEO(MyN)
                            Case 1
                                CR = StressCheckMaxGEO
                            Case 2
                                CR = StressCheckMaxGEOGlobal
                        End Select
                End Select
                ' An unmatched Type or StressResultB leaves CR at 0. An exception is passed on to
                ' the caller.
                SupportStressColor = interpolatedColor(CR)
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Rebuilds the nodes along the nail for the current Angle, Lfree and Lfix. The number of
        ''' free-length steps is Lfree / DX1 rounded to an integer, raised to at least iDIV, plus 1,
        ''' and then at least 4. With Lfree 5, DX1 2 and iDIV 3, this gives 2, then 3, then 4, then
        ''' 4. A DX1 of zero makes the Integer conversion fail with an overflow.
        ''' </summary>
        Public Sub SetNailElements(ByVal nST As Integer, ByRef iDIV As Integer, ByRef DX1 As Double)
            Dim i As Integer
            Dim Nx As Integer
            Dim dx As Double, dz As Double
            Nx = Lfree / DX1
            Nx = Math.Max(Nx, iDIV)
            Nx += 1
            Nx = Math.Max(Nx, 4)
            ReDim Xi(Nx)
            ReDim Zi(Nx)

            ' X1 and Z1 are stored on the nail here as the end of the free length, so they follow
            ' any change to Angle or Lfree.
            X1 = X - Lfree * Math.Cos(Angle * Math.PI / 180)
            Z1 = Z - Lfree * Math.Sin(Angle * Math.PI / 180)

            ' Node 0 is the head, nodes 1 and 2 both sit at the end of the free length, and node
            ' Nx is the bottom (X2, Z2). Nodes 3 to Nx - 1 step by Lfix / (Nx - 2) along the fixed
            ' part. With Nx = 4 and Lfix 6, node 3 lies 3 past the free end.
            Xi(0) = X
            Zi(0) = Z
            Xi(1) = X1
            Zi(1) = Z1
            Xi(2) = X1
            Zi(2) = Z1
            Xi(Nx) = X2
            Zi(Nx) = Z2
            dx = -Lfix / (Nx - 2) * Math.Cos(Angle * Math.PI / 180)
            dz = -Lfix / (Nx - 2) * Math.Sin(Angle * Math.PI / 180)
            For i = 3 To Nx - 1
                Xi(i) = X1 + dx * (i - 2)
                Zi(i) = Z1 + dz * (i - 2)
            Next i

            'RESET DEL NAIL PER INSERIMENTO O CANCELLAZIONE NODO
            ResetSkinElementResults(nST, Nx)
            ResetStageResults(nST)
        End Sub

    End Class
    REM =======================================================
End Module
