' Converts design-section data between unit systems and draws wall information on a page.
' ModifyUnitsNew builds one converter from the old and new UnitConversion entries and passes it to
' a ModifyUnits_ routine for each part of each section. It then converts the module-level soils
' and borings once. PrintWallData writes report lines downward from a start point and returns the
' y where the caller can continue, handing pile, sheet, slab and gravity-wall tables to other
' print routines. DrawMyWallP and DrawMyWallNote map wall elevations and x positions into page
' pixels from the graph limits and scales, and draw only when ReverseY is set.
Imports NORNETO.ModMain
Imports System.Drawing.Printing


Partial Module ModMain

    ''' <summary>
    ''' Scales the four plan limits by the length factor U.L and writes them back through ByRef; if
    ''' U.L were 0.3048, a Left of 10 would become 3.048.
    ''' </summary>
    Public Sub ModifyUnits_ProjectInfo(ByRef MyI As MODprojectInfo.ProjectInformation, ByVal U As UnitConversion, ByVal DoRound As Boolean)
        MyI.Left *= U.L
        MyI.Right *= U.L
        MyI.Top *= U.L
        MyI.Bottom *= U.L

        ' Rounding to 3 decimals comes after scaling, so it is applied once to the final values;
        ' Math.Round with no mode rounds a midpoint to the even digit.
        If DoRound = True Then
            MyI.Left = Math.Round(MyI.Left, 3)
            MyI.Right = Math.Round(MyI.Right, 3)
            MyI.Top = Math.Round(MyI.Top, 3)
            MyI.Bottom = Math.Round(MyI.Bottom, 3)
        End If
    End Sub

    ''' <summary>
    ''' Converts every design section from unit system OldIndex to NewIndex (zero-based indexes of
    ''' UnitConvert, i.e. UnitSystem - 1): plan limits, stages of both walls, walls, supports,
    ''' strip surcharges, line loads and water levels, each with its ModifyUnits_ routine, then sets
    ''' the unit texts and factors of ProjectInfo and MyInfo for the new system, then the soils and
    ''' borings. A part that is missing in a section is skipped.
    ''' </summary>
    Public Sub ModifyUnitsNew(ByVal OldIndex As Integer, ByVal NewIndex As Integer, ByRef U() As UnitConversion, ByVal DoRound As Boolean, ByRef DS() As MOD_DesignSections.DesignSection)
        ' With equal indexes nothing is converted or rounded.
        If OldIndex = NewIndex Then Exit Sub
        ' One converter serves every section, soil and boring, so all of them get the same
        ' factors.
        Dim UC As UnitConversion = DetermineUnitConvertor(U(OldIndex), U(NewIndex))
        ' ResetProjectInfo takes the unit system number, one more than the array index; index 1
        ' gives system 2.
        Dim NewSystem As Integer = NewIndex + 1
        Dim i, j As Integer
        For i = 0 To DS.GetUpperBound(0)
            ' This call has no Try of its own, so an exception here ends the whole routine:
            ' earlier sections stay converted and later ones, soils and borings do not.
            ModifyUnits_ProjectInfo(DS(i).ProjectInfo, UC, DoRound)
            Try
                ModifyUnits_Stage(DS(i).Stages, UC, DoRound)
            Catch ex As Exception
            End Try
            Try
                ' Right-wall stages are converted only when the right wall is in use; otherwise
                ' StagesR keeps its old units.
                If DS(i).UseRightWall Then ModifyUnits_Stage(DS(i).StagesR, UC, DoRound)
            Catch ex As Exception
            End Try
            Try
                ModifyUnits_Wall(DS(i).MyWall, UC, DoRound, DS(i))
            Catch ex As Exception
            End Try
            Try
                ' If a call fails partway through the loop, earlier supports are converted and the
                ' rest are left unchanged, because the Catch ends the whole loop.
                For j = 0 To DS(i).Supports.GetUpperBound(0)
                    ModifyUnits_Supports(DS(i).Supports(j), UC, DoRound, DS(i))
                Next
            Catch ex As Exception
            End Try
            Try
                For j = 0 To DS(i).Surcharges.GetUpperBound(0)
                    ModifyUnits_Surcharges(DS(i).Surcharges(j), UC, DoRound, DS(i))
                Next
            Catch ex As Exception
            End Try
            Try
                For j = 0 To DS(i).LineLoads.GetUpperBound(0)
                    ModifyUnits_LineLoads(DS(i).LineLoads(j), UC, DoRound, DS(i))
                Next
            Catch ex As Exception
            End Try
            Try
                For j = 0 To DS(i).Water.GetUpperBound(0)
                    ModifyUnits_GroundWater(DS(i).Water(j), UC, DoRound, DS(i))
                Next
            Catch ex As Exception
            End Try
            ' Unit texts, factors and digits of the new system; the converted limits stay.
            MODprojectInfo.ResetProjectInfo(DS(i).ProjectInfo, NewSystem)
            ' MyInfo is set from ProjectInfo after the reset, so it carries the new unit texts
            ' together with the converted limits.
            DS(i).MyInfo = DS(i).ProjectInfo
        Next
        ' Soils (unit weights, strengths) and borings (coordinates, layer elevations) are shared
        ' by all sections and are converted once.
        Try
            ' Soils and Borings are outside the section loop, so each is converted once however
            ' many sections there are.
            For j = 0 To Soils.GetUpperBound(0)
                ModifyUnits_Soil(Soils(j), UC, DoRound)
            Next
        Catch ex As Exception
        End Try
        Try
            For j = 0 To Borings.GetUpperBound(0)
                ModifyUnits_Layers(Borings(j), UC, DoRound)
            Next
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Draws the wall report starting at (MyXo, MyYo) and moves down one MyWidth per line. It
    ''' returns the final y plus 20. Units are feet/ksi for UnitSystem 1 and metres/MPa for 2; any
    ''' other value skips the type, dimension and material lines.
    ''' </summary>
    Public Function PrintWallData(ByVal MyWL As Wall, ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByRef MyInfo As MODprojectInfo.ProjectInformation, ByRef DS As MOD_DesignSections.DesignSection, ByVal MyFontTitle As Font, ByVal MyFontCells As Font) As Integer
        Dim I As Integer
        Dim tmpP As New PointF
        Dim tmp As New PointF
        ' MyFS only sizes the first font, which is disposed before anything is drawn.
        Dim MyFS As Integer = 12
        Dim yP As Double = MyYo
        Dim xP As Double = MyXo
        Dim FF As New Font("Arial", MyFS, FontStyle.Bold)
        Dim PenC As New Pen(Color.Black)
        Dim rR As Rectangle
        Dim Sx, Sy As Double
        Dim a1, a2, a3, a4, a5 As Single
        Dim R1, R2, R3 As Integer
        Dim MyColumnStringFlat As String, Mystring As String
        Dim SB As New SolidBrush(System.Drawing.Color.Black)

        Dim MyWidth As Integer
        Dim MyFontSize As Integer = 15
        ' Line pitch is 15 page units for the 12-point fonts used here; starting at y 100, the
        ' title is at 100, the name at 115 and the type at 130.
        MyWidth = MyFontSize

        '******** REPORT WALL DATA ************
        FF.Dispose()
        FF = New Font("Times New Roman", 12, FontStyle.Underline)
        Mystring = "Wall Properties "
        ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
        FF.Dispose()
        FF = New Font("Times New Roman", 12, FontStyle.Regular)
        yP += MyWidth
        Mystring = "Wall name: " & MyWL.Name
        ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
        yP += MyWidth
        ' A WallType outside 0–7 leaves Mystring holding the wall-name text, which the unit block
        ' then prints after "Wall Type: ".
        Select Case MyWL.WallType
            Case 0
                Mystring = "Soldier pile & timber lagging"
                ' The concrete suffix is added only with reinforcement; UsePlainConcrete then
                ' chooses between the reinforced and the plain/soil-mix wording.
                If MyWL.UseReinforcement = True Then
                    If MyWL.UsePlainConcrete = False Then
                        Mystring += ": Reinforced concrete piles"

                    Else
                        Mystring += ": Plain concrete piles, soil mix."
                    End If
                End If
            Case 1
                Mystring = "Steel sheet piling"
            Case 2
                Mystring = "Secant pile wall"
                If MyWL.UseReinforcement = True Then
                    If MyWL.UsePlainConcrete = False Then
                        Mystring += ": Reinforced intesecting concrete piles (alternating)"

                    Else
                        Mystring += ": Plain intesecting concrete piles, soil mix."
                    End If
                End If
            Case 3
                Mystring = "Tangent pile wall"
                If MyWL.UseReinforcement = True Then
                    If MyWL.UsePlainConcrete = False Then
                        Mystring += ": Reinforced concrete piles"

                    Else
                        Mystring += ": Plain concrete piles, soil mix."
                    End If
                End If
            Case 4
                Mystring = "Diaphragm wall (US: slurry wall)"
            Case 5
                Mystring = "Soldier pile and tremied concrete (SPTC) wall"

            Case 6
                Mystring = "Custom"
                For I = 0 To MyWL.UserBeams.GetUpperBound(0)
                    Mystring = Mystring
                Next I
            Case 7
                Mystring = "Gravity Retaining Wall"
        End Select
        ' The per-system blocks print the same fields and differ only in unit labels.
        Select Case MyInfo.UnitSystem
            Case 1
                Mystring = "Wall Type: " & Mystring
                ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
                yP += MyWidth
                Mystring = "Top wall El: " & MyWL.Top & " ft"
                ' The bottom elevation is Top minus length L, rounded to 2 places; Top 100 and L
                ' 35.5 print 64.5.
                Mystring += "   Bottom of wall El: " & Math.Round(MyWL.Top - MyWL.L, 2) & " ft"
                ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
                yP += MyWidth
                Mystring = "Hor. wall spacing: " & MyWL.S & " ft"
                Mystring += "    Wall thickness= " & MyWL.W & " ft"
                ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
                yP += MyWidth

                Mystring = "Passive width below exc: " & MyWL.Spass & " ft "
                Mystring += "   Active width below exc: " & MyWL.Sact & " ft"
                ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
                yP += MyWidth

                Mystring = "Concrete fc'= " & MyWL.Fc & " ksi   Rebar Fy= " & MyWL.FyRebar & " ksi"
                Mystring += "   Econc=" & MyWL.Econc & " ksi, Concrete Tension FcT = " & MyWL.FcTP & "%of Fc'"
                ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
                yP += MyWidth

                Mystring = "Steel members fy= " & MyWL.FySteel & " ksi   Esteel= " & MyWL.Esteel & " ksi "
                ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
                yP += MyWidth

                If MyWL.WallType = 6 Then
                    Mystring = ""
                    For I = 0 To MyWL.UserBeams.GetUpperBound(0)
                        ' All beam lines are joined with vbNewLine and drawn as one string, so
                        ' DrawString breaks them into separate lines.
                        Mystring += "User Beam: " & I & " Ztop: " & Math.Round(MyWL.UserBeams(I).Ztop, 3) & " ft, E= " & Math.Round(MyWL.UserBeams(I).E, 3) & " ksi, I= " & Math.Round(MyWL.UserBeams(I).I, 3) & "in4, ERC1= " & MyWL.UserBeams(I).ERC1 & ", ERC2= " & MyWL.UserBeams(I).ERC2 & vbNewLine
                    Next I
                    Mystring += "ERC1= Bottom release mode, ERC2= Top Release Mode, 0= NO RELEASE, 1= SHEAR RELEASED, 2= MOMENT RELEASE (HINGE), 3= FULL RELEASE"
                    ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
                    yP += MyWidth * (I + 2)
                End If

            Case 2
                Mystring = "Wall Type: " & Mystring
                ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
                yP += MyWidth
                Mystring = "Top wall El: " & MyWL.Top & " m"
                Mystring += "   Bottom of wall El: " & Math.Round(MyWL.Top - MyWL.L, 2) & " m"
                ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
                yP += MyWidth
                Mystring = "Hor. wall spacing: " & MyWL.S & " m"
                Mystring += "    Wall thickness= " & MyWL.W & " m"
                ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
                yP += MyWidth

                Mystring = "Passive width below exc: " & MyWL.Spass & " m "
                Mystring += "   Active width below exc: " & MyWL.Sact & " m"
                ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
                yP += MyWidth

                Mystring = "Concrete fc'= " & MyWL.Fc & " MPa   Rebar Fy= " & MyWL.FyRebar & " MPa"
                Mystring += "   Econc=" & MyWL.Econc & " MPa,  Concrete Tension FcT = " & MyWL.FcTP & "%of Fc'"
                ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
                yP += MyWidth

                Mystring = "Steel members fy= " & MyWL.FySteel & " MPa   Esteel= " & MyWL.Esteel & " MPa "
                ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
                yP += MyWidth

                If MyWL.WallType = 6 Then
                    Mystring = ""
                    For I = 0 To MyWL.UserBeams.GetUpperBound(0)
                        Mystring += "User Beam: " & I & " Ztop: " & Math.Round(MyWL.UserBeams(I).Ztop, 3) & " m, E= " & Math.Round(MyWL.UserBeams(I).E, 3) & " MPa, I= " & Math.Round(MyWL.UserBeams(I).I, 3) & "cm4 ERC1= " & MyWL.UserBeams(I).ERC1 & ", ERC2= " & MyWL.UserBeams(I).ERC2 & vbNewLine
                    Next I
                    Mystring += "ERC1= Bottom release mode, ERC2= Top Release Mode, 0= NO RELEASE, 1= SHEAR RELEASED, 2= MOMENT RELEASE (HINGE), 3= FULL RELEASE"
                    ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
                    yP += MyWidth * (I + 2)
                End If
        End Select

        ' A DFrictionType outside 0–2 leaves Mystring unchanged, so the previous line is drawn
        ' again.
        Select Case MyWL.DFrictionType
            Case 0
                Mystring = "Wall Friction: Ignored"
            Case 1
                Mystring = "Wall friction: Percentage of Soil Friction = " & MyWL.DFRP & "%"
            Case 2
                Mystring = "Wall Friction: Constant value= " & MyWL.DFR & " degrees"
        End Select
        ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
        yP += MyWidth

        ' SteelCodes is indexed by the section's selected steel code. The three lines are drawn as
        ' one string, which is why y then advances by three line pitches.
        Mystring = "Steel Wall Capacities are calculated with " & SteelCodes(DS.MySteelCode).Name & vbNewLine
        Mystring += "Concrete Capacities are calculated with ACI 318-2002" & vbNewLine
        Mystring += "Note: With ultimate capacities you may have to use a structural safety factor"
        ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
        yP += MyWidth * 3
        '******** END REPORT WALL DATA ************


        '******** REPORT SOLDIER PILE PROP ************
        FF.Dispose()
        FF = New Font("Times New Roman", 12, FontStyle.Underline)
        ' Adds a 20-unit gap between the wall data and the property table.
        yP += 20
        Select Case MyWL.WallType

            Case 0
                Mystring = "Soldier pile wall properties"
                ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
                yP += MyWidth
                ' PrintSteelBeamData takes an array, so the wall's single beam is wrapped in a
                ' one-element array, and its return value becomes the new y.
                Dim BBeams(0) As SteelBeam
                BBeams(0) = MyWL.Beam
                yP = PrintSteelBeamData(BBeams, xP, yP, ev, "Table: Soldier Pile Properties", MyInfo)
            Case 1
                Mystring = "Steel sheet pile properties"
                ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
                yP += MyWidth
                Dim Ss(0) As SheetPile
                Ss(0) = MyWL.Sheet
                yP = PrintSheetPile(Ss, xP, yP, ev)
            Case 2
                Mystring = "Secant pile wall soldier pile properties"
                ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
                yP += MyWidth
                Dim BBeams(0) As SteelBeam
                BBeams(0) = MyWL.Beam
                yP = PrintSteelBeamData(BBeams, xP, yP, ev, "Table: Soldier Pile Properties", MyInfo)
            Case 3
                Mystring = "Tangent pile wall soldier pile properties"
                ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
                yP += MyWidth
                Dim BBeams(0) As SteelBeam
                BBeams(0) = MyWL.Beam
                yP = PrintSteelBeamData(BBeams, xP, yP, ev, "Table: Soldier Pile Properties", MyInfo)
            Case 4
                Mystring = "Diaphragm wall (US: slurry wall)"
                ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
                yP += MyWidth
                ' Here the result is added to yP rather than assigned, so PrintSlabs is treated as
                ' returning the height it used.
                yP += PrintSlabs(MyWL.Diaphragm, xP, yP, ev, MyInfo)
            Case 5
                Mystring = "Soldier pile and tremied concrete wall, soldier pile data"
                ev.Graphics.DrawString(Mystring, FF, SB, xP, yP)
                yP += MyWidth
                Dim BBeams(0) As SteelBeam
                BBeams(0) = MyWL.Beam
                yP = PrintSteelBeamData(BBeams, xP, yP, ev, "Table: Soldier Pile Properties", MyInfo)
            ' Custom walls get no property table, and this heading is not drawn.
            Case 6
                Mystring = "Custom"
            Case 7
                ' Gravity walls use RT_Wal(0) unless a right wall is in use and this wall's X
                ' differs from MyWall(0), in which case RT_Wal(1) is used.
                If DS.UseRightWall = False Then
                    I = 0
                Else
                    If MyWL.X = DS.MyWall(0).X Then
                        I = 0
                    Else
                        I = 1
                    End If
                End If
                ' The gravity-wall data fills a 700 × 400 box at the original x, and y moves down
                ' by the fixed 400 whatever is drawn.
                DrawRTwallData(ev.Graphics, DS.RT_Wal(I), MyXo, yP, 700, 400, MyFontTitle, MyFontCells)
                yP += 400
        End Select

        '******** END REPORT SOLDIER PILE PROP ************
        FF.Dispose()
        PenC.Dispose()
        SB.Dispose()
        ' The 20-unit gap is included in the returned y, so the caller can continue printing
        ' directly below.
        PrintWallData = yP + 20
    End Function

    ''' <summary>
    ''' Draws the wall as a filled gray rectangle from its top down its length L, and only when
    ''' ReverseY is set. With auto scale, the X and Y limits are fitted to the box minus 40 and 50
    ''' pixels of margin. A width of 540 with X from 0 to 50 gives Sx = (540 − 40) / 50 = 10.
    ''' Math.Abs makes the order of the limits irrelevant.
    ''' </summary>
    Public Sub DrawMyWallP(ByRef g As System.Drawing.Printing.PrintPageEventArgs, ByRef MyWW As Wall, ByRef MyG As MODgraphs.GraphSetting, ByVal Xo As Double, ByVal Yo As Double, ByVal MyHeight As Integer, ByVal MyWidth As Integer)
        Dim I As Integer
        Dim PenC As New Pen(Color.Black)
        PenC.Width = 1
        Dim R1, R2, R3 As Integer
        Dim MyWidthP As Integer
        Dim Mypwidth As Integer
        Dim PenCol As Integer
        Dim PenWidth As Integer
        Dim FF As New Font("Arial", 8, FontStyle.Regular)
        Dim SB As New SolidBrush(System.Drawing.Color.Black)
        Dim SBr As New SolidBrush(System.Drawing.Color.Black)
        Dim Mystring As String
        Dim MyDist As Double
        Dim FullWidthPixels As Integer
        Dim Sx, Sy As Double
        Sx = MyG.ScaleX
        Sy = MyG.ScaleY
        If MyG.UseAutoScale = True Then
            Sx = (MyWidth - 40) / Math.Abs(MyG.Xmax - MyG.Xmin)
            Sy = (MyHeight - 50) / Math.Abs(MyG.Ymax - MyG.Ymin)
        End If

        If MyG.ReverseY = True Then
            ' Y is measured down from Ymax, so higher elevations sit nearer the top. With Yo 50,
            ' Ymax 10, Top 0 and Sy 20, R3 is 50 + 10 × 20 = 250.
            R3 = Yo + (MyG.Ymax - MyWW.Top) * Sy
            R2 = Yo + (MyG.Ymax - MyWW.L) * Sy
            ' X is measured from Xmin, right from the origin Xo.
            R1 = Xo + (MyWW.X - MyG.Xmin) * Sx
            Dim H As Integer
            ' A wall thinner than 5 pixels is widened to 5 so it stays visible; 0.5 × Sx 4 = 2
            ' becomes 5.
            Dim W As Integer = MyWW.W * Sx
            ' The height is the wall length in pixels, so the rectangle ends at elevation Top − L.
            H = MyWW.L * Sy
            W = Math.Max(5, W)
            SB.Color = Color.LightGray
            ' Fills first and then outlines, so the black border stays on top of the gray.
            g.Graphics.FillRectangle(SB, R1, R3, W, H)
            g.Graphics.DrawRectangle(PenC, R1, R3, W, H)
        End If
        PenC.Dispose()
        FF.Dispose()
        SB.Dispose()
        SBr.Dispose()
    End Sub


    ''' <summary>
    ''' Writes the wall description just below the lower of the wall toe and the active wall bottom
    ''' of stage MyN. Windex 0 reads the left stages, 1 the right stages, and any other value uses
    ''' the toe only. It uses ScaleX and ScaleY as given, without auto scale, and draws only when
    ''' ReverseY is set.
    ''' </summary>
    Public Sub DrawMyWallNote(ByRef g As Graphics, ByRef MyWW As Wall, ByRef MyG As MODgraphs.GraphSetting, ByVal Xo As Double, ByVal Yo As Double, ByVal MyHeight As Integer, ByVal MyWidth As Integer, ByRef ShowSupportAssumptionsB As Boolean, ByRef DS As MOD_DesignSections.DesignSection, ByRef Windex As Integer, ByRef MyN As Integer, ByRef MyFont As Drawing.Font, ByVal AllignI As Integer, ByVal UseShortVersionB As Boolean)

        Dim R1, R2 As Integer
        Dim FullWidthPixels As Integer
        Dim TextWidth As Integer
        Dim SB As New SolidBrush(System.Drawing.Color.Black)
        Dim Mystring As String
        Dim Sx, Sy As Double
        Sx = MyG.ScaleX
        Sy = MyG.ScaleY

        ' The toe elevation is the top minus the wall length.
        Dim My_bottomY As Double = MyWW.Top - MyWW.L
        If Windex = 0 Then
            'se cerco della strutt a sx
            My_bottomY = Math.Min(My_bottomY, DS.Stages(MyN).WallBottomActive)
        ElseIf Windex = 1 Then
            'se cerco della strutt a dx
            My_bottomY = Math.Min(My_bottomY, DS.StagesR(MyN).WallBottomActive)
        End If

        If MyG.ReverseY = True Then
            ' The text starts 5 pixels below the chosen bottom so it does not touch the wall
            ' outline.
            R2 = Yo + (MyG.Ymax - My_bottomY) * Sy + 5
            R1 = Xo + (MyWW.X - MyG.Xmin) * Sx
            ' The text uses the units of GeneralInfo rather than the section's own ProjectInfo.
            Mystring = RETURN_WallString(MyWW, vbNewLine, GeneralInfo.UnitSystem, GeneralInfo, ShowSupportAssumptionsB, DS, MyN, Windex, UseShortVersionB)

            ' The width is measured with the same font as the drawn text, so the alignment offsets
            ' match it; for multi-line text this is the widest line.
            TextWidth = g.MeasureString(Mystring, MyFont, New PointF(R1, R2), StringFormat.GenericDefault).Width
            ' AllignI 1 starts the text at the wall x, 0 centres it and −1 ends it there. With R1
            ' 300 and a width of 120, centring gives 240 and −1 gives 180; any other value keeps
            ' 300.
            Select Case AllignI
                Case 1
                    R1 = R1
                Case 0
                    R1 = R1 - 0.5 * TextWidth
                Case -1
                    R1 = R1 - TextWidth
            End Select
            g.DrawString(Mystring, MyFont, SB, R1, R2)

        End If
    End Sub
End Module
