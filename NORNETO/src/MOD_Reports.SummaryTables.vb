Partial Module MOD_Reports

    ''' <summary>
    ''' Soil parameters used per stage and boring layer, S1 for the left side of the wall and S2
    ''' for the right side, as tables T(column, row): 0 stage, 1 layer (soil), 2 drained or
    ''' undrained, 3 method, 4 wall friction delta (deg), 5 friction angle after the soil code
    ''' factor (deg), 6 c' and 7 Su after their factors, 8 Ka and 9 Kp of the layer (the values
    ''' of Determine_KpKaWallNotes), 10 notes. Stages where the wall is not active get one row
    ''' with the note "Wall not active".
    ''' </summary>
    Public Sub GenerateStageAngleKaKpAssumptionsTable(ByRef S1(,) As String, ByRef S2(,) As String, ByRef DS As MOD_DesignSections.DesignSection,
                                                      ByRef ST() As Stage, ByRef MyB As Boring, ByRef MyW As Wall, ByRef GWT As MODwater.GroundWater,
                                                      ByVal UseCustomLineMode As Boolean, ByRef MySoils() As MODsoils.Soil, ByRef UserSoilCodeIndex As Integer,
                                                      ByVal Windex As Integer)
        ' Layer indices run from 1 to nL. Each active stage adds nL rows and each inactive stage
        ' adds one row. For example, 3 stages with 4 layers and stage 1 inactive give 4 + 1 + 4 =
        ' 9 rows.
        Dim iST, j, row As Integer
        Dim nL As Integer = MyB.Layers.GetUpperBound(0)      ' layers 1 to nL
        Dim nST As Integer = ST.GetUpperBound(0)
        Dim nRows As Integer = 0
        For iST = 0 To nST
            If ST(iST).WallIsActive Then nRows += nL Else nRows += 1
        Next
        ' Math.Max keeps the second bound at 0 or more. An empty ST gives nRows = 0, and the
        ' result is then one row of Nothing cells rather than an invalid bound.
        ReDim S1(10, Math.Max(nRows - 1, 0))
        ReDim S2(10, Math.Max(nRows - 1, 0))

        row = 0
        For iST = 0 To nST
            ' An inactive stage fills only columns 0 and 10 on both sides; the other columns of
            ' that row stay Nothing.
            If Not ST(iST).WallIsActive Then
                S1(0, row) = "Stage " & iST : S2(0, row) = "Stage " & iST
                S1(10, row) = "Wall not active" : S2(10, row) = "Wall not active"
                row += 1
                Continue For
            End If

            ' Ka and Kp of every layer for this stage
            Dim KPL(), KPR(), KAL(), KAR() As String
            ' These arrays are filled by Determine_KpKaWallNotes. If that call throws, they stay
            ' Nothing, and the guarded reads below leave the Ka, Kp and note cells unset or blank.
            Dim WarnUp(), WarnDown() As Boolean
            Dim DR_Side As Integer = 0
            ' A stored driving side is used only when the section and the stage are calculated and
            ' stage 0 of the section uses springs; otherwise DrivingSide computes it with the
            ' temporary code. Any failure gives 0, which marks neither side as driving.
            Try
                If DS.IsCalculated And ST(iST).IsCalculated And DS.Stages(0).UseSprings Then
                    DR_Side = ST(iST).DR_Side
                Else
                    Dim tempCode As MOD_SoilCodes.General_SoilCode
                    Return_TempUserCode(iST, DS, UserSoilCodeIndex, tempCode)
                    DR_Side = DrivingSide(iST, MyW, ST(iST), DS.Stages(iST), GWT, MyB, DS.ProjectInfo.UnitSystem, MySoils, tempCode, DS, Windex, UseCustomLineMode)
                End If
            Catch ex As Exception
                DR_Side = 0
            End Try
            Try
                ' Exceptions are swallowed so that one failing stage still produces its rows, with
                ' only the Ka and Kp columns missing.
                Determine_KpKaWallNotes(iST, ST(iST), MyW, MySoils, 1.0, MyB, KPL, KPR, KAL, KAR, DS, GWT, WarnUp, WarnDown,
                                        UseCustomLineMode, DR_Side, DS.Stages(iST), Windex)
            Catch ex As Exception
            End Try

            ' soil code factors of the stage
            Dim F_Fr As Double = 1.0, F_C As Double = 1.0, F_Su As Double = 1.0
            Dim CodeName As String = ""
            Try
                ' UseMultipleCodes takes precedence and reads case 0 of the user code. Otherwise
                ' the stage's own code and case are read. With neither, all factors stay 1 and
                ' CodeName stays empty, so the method text gets no code suffix.
                If DS.Stages(iST).UseMultipleCodes Then
                    F_Fr = UserSoilCodes(UserSoilCodeIndex).S(0).F_Fr
                    F_C = UserSoilCodes(UserSoilCodeIndex).S(0).F_C
                    F_Su = UserSoilCodes(UserSoilCodeIndex).S(0).F_Su
                    CodeName = UserSoilCodes(UserSoilCodeIndex).Name
                ElseIf DS.Stages(iST).SoilCode_Use Then
                    With SoilCodes(DS.Stages(iST).SoilCode_Index).S(DS.Stages(iST).SoilCode_Case)
                        F_Fr = .F_Fr
                        F_C = .F_C
                        F_Su = .F_Su
                        CodeName = SoilCodes(DS.Stages(iST).SoilCode_Index).Name & " " & .Name
                    End With
                End If
            Catch ex As Exception
            End Try
            ' A factor of zero or less is replaced by 1, so the divisions below never use a zero
            ' or negative factor.
            If F_Fr <= 0 Then F_Fr = 1.0
            If F_C <= 0 Then F_C = 1.0
            If F_Su <= 0 Then F_Su = 1.0

            Dim Method As String
            If ST(iST).UseSprings Then Method = "Soil springs" Else Method = "Limit equilibrium"
            If CodeName <> "" Then Method = Method & ", code: " & CodeName

            ' j follows the 1-based layer numbering, while ii = j - 1 indexes the zero-based Ka,
            ' Kp and warning arrays.
            For j = 1 To nL
                Dim Sl As MODsoils.Soil = MySoils(MyB.Layers(j))
                Dim Undrained As Boolean = False
                ' Only clays can be undrained. UndrainedAnalysis 1 makes every clay undrained, 2
                ' does so only for clays not marked drained, and any other value keeps all layers
                ' drained.
                If Sl.IsClay Then
                    Select Case ST(iST).UndrainedAnalysis
                        Case 1
                            Undrained = True
                        Case 2
                            If Not Sl.IsDrained Then Undrained = True
                    End Select
                End If
                Dim FRused As Double = 0.0
                If Not Undrained Then
                    ' The factor divides tan(phi), not phi itself. For example, phi = 30 and F_Fr
                    ' = 1.25 give tan = 0.5774 / 1.25 = 0.4619, so FRused is about 24.79 degrees.
                    ' Undrained layers keep 0.
                    FRused = Math.Atan(Math.Tan(Sl.FR * Math.PI / 180) / F_Fr) * 180 / Math.PI
                End If
                ' wall friction angle (DFrictionType 0 none, 1 percentage of the soil angle,
                ' 2 set value); clays only when the stage includes wall friction for clays
                Dim Delta As Double = 0.0
                Select Case MyW.DFrictionType
                    Case 1
                        ' The percentage applies to the factored angle; for example, DFRP = 50
                        ' with FRused = 24.79 gives 12.39. A set value (type 2) is used as given,
                        ' without the soil code factor, and any other type leaves Delta at 0.
                        Delta = MyW.DFRP * FRused / 100
                    Case 2
                        Delta = MyW.DFR
                End Select
                If Sl.IsClay And Not ST(iST).IncludeWallFrictionForClays Then Delta = 0.0
                Dim DeltaDrive As Double = 0.0, DeltaRes As Double = 0.0
                ' Active and passive wall friction are enabled separately per stage; a disabled
                ' one is reported as 0.
                If ST(iST).UseWallFRA Then DeltaDrive = Delta
                If ST(iST).UseWallFRP Then DeltaRes = Delta

                Dim ii As Integer = j - 1
                For side As Integer = 0 To 1
                    ' T refers to the same array as S1 or S2, so writes through T fill the output
                    ' tables.
                    Dim T(,) As String
                    If side = 0 Then T = S1 Else T = S2
                    T(0, row) = "Stage " & iST
                    T(1, row) = Sl.Name
                    If Undrained Then T(2, row) = "Undrained" Else T(2, row) = "Drained"
                    T(3, row) = Method
                    ' the driving side gets the active wall friction, the other the passive
                    Dim isDrive As Boolean = (side = 0 And DR_Side < 0) Or (side = 1 And DR_Side > 0)
                    If isDrive Then
                        T(4, row) = CStr(Math.Round(DeltaDrive, 2))
                    Else
                        T(4, row) = CStr(Math.Round(DeltaRes, 2))
                    End If
                    T(5, row) = CStr(Math.Round(FRused, 2))
                    ' Undrained rows show c' as "0" and the factored Su, for example Su = 50 with
                    ' F_Su = 1.4 gives 35.714. Drained rows show the factored c' and leave Su
                    ' blank.
                    If Undrained Then
                        T(6, row) = "0"
                        T(7, row) = CStr(Math.Round(Sl.Su / F_Su, 3))
                    Else
                        T(6, row) = CStr(Math.Round(Sl.c / F_C, 3))
                        T(7, row) = ""
                    End If
                    Try
                        If side = 0 Then
                            T(8, row) = KAL(ii) : T(9, row) = KPL(ii)
                        Else
                            T(8, row) = KAR(ii) : T(9, row) = KPR(ii)
                        End If
                    Catch ex As Exception
                    End Try
                    Dim note As String = ""
                    Try
                        ' WarnUp belongs to the left table and WarnDown to the right one. An index
                        ' failure leaves the note empty rather than stopping the row.
                        If side = 0 And WarnUp(ii) Then note = "Surface slope exceeds friction angle"
                        If side = 1 And WarnDown(ii) Then note = "Surface slope exceeds friction angle"
                    Catch ex As Exception
                    End Try
                    T(10, row) = note
                Next side
                ' Both sides write to the same row index, so S1 and S2 stay aligned row by row.
                row += 1
            Next j
        Next iST
    End Sub

    ''' <summary>
    ''' Reinforcement of a wall and of its concrete wall elements as a table S(column, row):
    ''' column 0 the parameter, column 1 the wall, then one column per wall element on wall
    ''' Windex whose section is reinforced concrete (their indices in ISTconsidered) when
    ''' OptionIncludeWallElementsB. Rows: section, concrete, reinforcement steel, depth, face
    ''' reinforcements and covers, shear reinforcement and spacings, the largest moment and shear
    ''' ratios.
    ''' </summary>
    Public Sub GenerateWallReinforcementSummaryTable(ByRef W As Wall, ByRef S(,) As String, ByRef MyI As MODprojectInfo.ProjectInformation,
                                                     ByRef OptionIncludeWallElementsB As Boolean, ByVal Windex As Integer,
                                                     ByRef WEL() As WallElement, Optional ByRef ISTconsidered() As Integer = Nothing)
        Const NROWS As Integer = 13
        Dim i, k As Integer
        Dim considered As New List(Of Integer)
        Dim sections As New List(Of Wall)

        ' Only the first active stage of an element decides its section. If that section has no
        ' reinforcement, the element is skipped even when later stages use a reinforced section.
        If OptionIncludeWallElementsB And WEL IsNot Nothing Then
            For i = 0 To WEL.GetUpperBound(0)
                If WEL(i) Is Nothing OrElse WEL(i).WallIndex <> Windex Then Continue For
                For k = 0 To WEL(i).IsActive.GetUpperBound(0)
                    If WEL(i).IsActive(k) Then
                        If ModMain.WallSections(WEL(i).WallProperty(k)).UseReinforcement Then
                            considered.Add(i)
                            sections.Add(ModMain.WallSections(WEL(i).WallProperty(k)))
                        End If
                        Exit For
                    End If
                Next k
            Next i
        End If
        ' ISTconsidered receives the element indices in column order, so column k + 2 corresponds
        ' to ISTconsidered(k). The array is empty when no element qualifies.
        ISTconsidered = considered.ToArray()

        ' Column 0 holds labels, column 1 the wall and columns 2 onward the elements. NROWS is the
        ' upper bound, so rows 0 to 13 give 14 rows.
        ReDim S(1 + considered.Count, NROWS)
        S(0, 0) = "Section"
        S(0, 1) = "Concrete"
        S(0, 2) = "Reinforcement steel"
        S(0, 3) = "Section depth (" & MyI.UnitD & ")"
        S(0, 4) = "Reinforcement face 1"
        S(0, 5) = "Reinforcement face 2"
        S(0, 6) = "Cover face 1 (" & MyI.UnitD & ")"
        S(0, 7) = "Cover face 2 (" & MyI.UnitD & ")"
        S(0, 8) = "Shear reinforcement"
        S(0, 9) = "Shear spacing Sv (" & MyI.UnitD & ")"
        S(0, 10) = "Shear spacing Sh (" & MyI.UnitD & ")"
        S(0, 11) = "Max. moment ratio"
        S(0, 12) = "Max. shear ratio"
        S(0, 13) = "Max. combined ratio"

        FillReinforcementColumn(S, 1, W, W.StressCheckM, W.StressCheckV, W.StressCheck)
        For k = 0 To considered.Count - 1
            ' Each element column pairs the section recorded for the element with that element's
            ' own moment, shear and combined stress check arrays.
            FillReinforcementColumn(S, k + 2, sections(k), WEL(considered(k)).StressCheckM, WEL(considered(k)).StressCheckV, WEL(considered(k)).StressCheck)
        Next k
    End Sub

    Private Sub FillReinforcementColumn(ByRef S(,) As String, ByVal col As Integer, ByRef W As Wall, ByVal RM(,) As Double, ByVal RV(,) As Double, ByVal RC(,) As Double)
        Dim r As Integer
        ' Every cell starts as "N/A", so any value not set below, or whose Try block fails, still
        ' reads "N/A".
        For r = 0 To S.GetUpperBound(1)
            S(col, r) = "N/A"
        Next r
        ' Without reinforcement or a diaphragm, only the section name is filled: the sheet
        ' designation for sheet piles, otherwise the beam designation.
        If W.UseReinforcement = False Or W.Diaphragm Is Nothing Then
            If W.WallType = MOD_Wall.E_WallType.SheetPile Then S(col, 0) = W.Sheet.Designation Else S(col, 0) = W.Beam.DES
            Exit Sub
        End If
        ' Only the first slab of the diaphragm is reported, and only the first top and bottom bar
        ' entries of it.
        Dim SL As MOD_Slabs.Slab = W.Diaphragm(0)
        S(col, 0) = SL.Name
        Try
            S(col, 1) = ModMain.Concrete(SL.ConcMatIndex).Name
        Catch ex As Exception
        End Try
        Try
            S(col, 2) = ModMain.RebarSteel(SL.RebarMatIndex).Name
        Catch ex As Exception
        End Try
        S(col, 3) = CStr(Math.Round(SL.D, 3))
        Try
            ' Face 1 is the slab's top reinforcement and face 2 its bottom reinforcement, each
            ' shown as the bar count followed by the bar name.
            S(col, 4) = SL.NRtop(0) & " x " & SL.RTop(0).Name
            S(col, 6) = CStr(Math.Round(SL.Ctop(0), 3))
        Catch ex As Exception
        End Try
        Try
            S(col, 5) = SL.NRbot(0) & " x " & SL.RBot(0).Name
            S(col, 7) = CStr(Math.Round(SL.Cbot(0), 3))
        Catch ex As Exception
        End Try
        ' The shear rows are filled only when the shear bar has area; otherwise the spacing rows
        ' keep "N/A".
        If SL.Rv.Ast > 0 Then
            S(col, 8) = SL.Rv.Name
            S(col, 9) = CStr(Math.Round(SL.Sv, 3))
            S(col, 10) = CStr(Math.Round(SL.Sh, 3))
        Else
            S(col, 8) = "None"
        End If
        S(col, 11) = MaxRatio(RM)
        S(col, 12) = MaxRatio(RV)
        S(col, 13) = MaxRatio(RC)
    End Sub

    Private Function MaxRatio(ByVal R(,) As Double) As String
        If R Is Nothing Then Return "N/A"
        ' The maximum starts at 0, so an empty or all-negative array reports "0". NaN entries are
        ' skipped; for example, {0.4, NaN, 0.9} gives "0.9".
        Dim m As Double = 0.0
        For Each v As Double In R
            If Not Double.IsNaN(v) Then m = Math.Max(m, v)
        Next
        Return CStr(Math.Round(m, 3))
    End Function

    ''' <summary>
    ''' General summary of a design section (the table of Reports.Print_GenSummaryTableGR_new:
    ''' two header rows, one row per wall) drawn on g at Xo, Yo.
    ''' </summary>
    Public Sub Print_GenSummaryTableGR(ByRef g As Graphics, ByRef ST() As Stage, ByRef MyW() As Wall, ByRef MyWreq() As Wall,
                                       ByVal Xo As Integer, ByVal Yo As Integer, ByRef DS As MOD_DesignSections.DesignSection,
                                       ByRef MyFontTitle As Font, ByRef MyFontCells As Font)
        Dim T(,) As String
        ' The table is built by Reports.Print_GenSummaryTableGR_new; if it returns no table,
        ' nothing is drawn.
        Reports.Print_GenSummaryTableGR_new(T, ST, MyW, MyWreq, Xo, Yo, DS)
        If T Is Nothing Then Exit Sub
        DrawTableGR(g, True, 2, -1, 1, Xo, Yo, T, True, "Summary for design section: " & DS.Name, MyFontCells.Size, 0, MyFontTitle, MyFontCells)
    End Sub

    ''' <summary>
    ''' Summary of all design sections drawn on g at Xo, Yo: per section the largest positive and
    ''' negative wall moments per unit length, the smallest toe factors of safety (passive,
    ''' rotation, embedment, bearing; "-" when no stage checks them) and the largest support
    ''' reaction per unit length, the same quantities as SubReport.quickSummaryAllDS.
    ''' </summary>
    Public Sub Print_GenSummaryTableAllDS_GR(ByRef g As Graphics, ByVal Xo As Integer, ByVal Yo As Integer, ByRef DS() As MOD_DesignSections.DesignSection,
                                             ByRef MyFontTitle As Font, ByRef MyFontCells As Font)
        If DS Is Nothing Then Exit Sub
        Dim n As Integer = DS.GetUpperBound(0)
        ' The table has 9 columns. Rows 0 and 1 are the two header rows, and design section i goes
        ' on row i + 2.
        Dim T(8, n + 2) As String
        Dim i, k, iw As Integer

        T(0, 0) = "#" : T(0, 1) = ""
        T(1, 0) = "Design Section" : T(1, 1) = "Name"
        T(2, 0) = "Max. Pos. M" : T(2, 1) = MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL
        T(3, 0) = "Max. Neg. M" : T(3, 1) = MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL
        T(4, 0) = "FS Toe" : T(4, 1) = "Passive"
        T(5, 0) = "FS Toe" : T(5, 1) = "Rotation"
        T(6, 0) = "FS Toe" : T(6, 1) = "Embedment"
        T(7, 0) = "FS Toe" : T(7, 1) = "Bearing"
        T(8, 0) = "Max Support R" : T(8, 1) = MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL

        For i = 0 To n
            ' The minima start at 1000 and the use flags at False. A flag that is still False when
            ' the row is written makes its column print "-" instead of the starting value.
            Dim mnPas As Double = 1000, mnRot As Double = 1000, mnEmb As Double = 1000, mnBear As Double = 1000
            Dim usePas As Boolean = False, useRot As Boolean = False, useEmb As Boolean = False, useBear As Boolean = False
            Dim maxP As Double = 0, maxN As Double = 0, Rmax As Double = 0
            ' An exception ends the wall loop for this section only; the values gathered so far
            ' are still written.
            Try
                For iw = 0 To DS(i).MyWall.GetUpperBound(0)
                    ' Wall index 0 reads Stages and every later wall reads StagesR. The loop stops
                    ' at index 1 unless the section uses a right wall.
                    If iw = 1 And Not DS(i).UseRightWall Then Exit For
                    Dim STW() As Stage
                    If iw = 0 Then STW = DS(i).Stages Else STW = DS(i).StagesR
                    For k = 0 To STW.GetUpperBound(0)
                        ' RT walls count passive, rotation and bearing for every stage regardless
                        ' of the stage flags, and never count embedment. Other walls count
                        ' passive, rotation and embedment only where the stage enables them, and
                        ' never count bearing.
                        If DS(i).MyWall(iw).WallType = MOD_Wall.E_WallType.RT_Wall Then
                            usePas = True : useRot = True : useBear = True
                            mnPas = Math.Min(STW(k).ToeFSpas, mnPas)
                            mnRot = Math.Min(STW(k).ToeFSrot, mnRot)
                            mnBear = Math.Min(STW(k).FS_Bearing, mnBear)
                        Else
                            If STW(k).Use_FS_PAS Then usePas = True : mnPas = Math.Min(STW(k).ToeFSpas, mnPas)
                            If STW(k).Use_FS_ROT Then useRot = True : mnRot = Math.Min(STW(k).ToeFSrot, mnRot)
                            If STW(k).Use_FS_Embed Then useEmb = True : mnEmb = Math.Min(STW(k).ToeFSembed, mnEmb)
                        End If
                    Next k
                    ' Dividing by S gives moments per unit length, and Abs makes the negative
                    ' moment a magnitude; for example, MmaxP = 300 with S = 2 gives 150.
                    maxP = Math.Max(maxP, Math.Abs(DS(i).MyWall(iw).MmaxP / DS(i).MyWall(iw).S))
                    maxN = Math.Max(maxN, Math.Abs(DS(i).MyWall(iw).MmaxN / DS(i).MyWall(iw).S))
                Next iw
            Catch ex As Exception
            End Try
            Try
                For k = 0 To DS(i).Supports.GetUpperBound(0)
                    ' Both the smallest and the largest reaction of each support count, as
                    ' magnitudes per unit length. A failure here leaves Rmax at the largest value
                    ' found so far.
                    Rmax = Math.Max(Rmax, Math.Abs(DS(i).Supports(k).Rmin / DS(i).Supports(k).S))
                    Rmax = Math.Max(Rmax, Math.Abs(DS(i).Supports(k).Rmax / DS(i).Supports(k).S))
                Next k
            Catch ex As Exception
            End Try

            T(0, i + 2) = i.ToString
            T(1, i + 2) = DS(i).Name
            T(2, i + 2) = Math.Round(maxP, 2).ToString
            T(3, i + 2) = Math.Round(maxN, 2).ToString
            ' The factors of safety are rounded to 3 places, while the moments above are rounded
            ' to 2.
            If usePas Then T(4, i + 2) = Math.Round(mnPas, 3).ToString Else T(4, i + 2) = "-"
            If useRot Then T(5, i + 2) = Math.Round(mnRot, 3).ToString Else T(5, i + 2) = "-"
            If useEmb Then T(6, i + 2) = Math.Round(mnEmb, 3).ToString Else T(6, i + 2) = "-"
            If useBear Then T(7, i + 2) = Math.Round(mnBear, 3).ToString Else T(7, i + 2) = "-"
            T(8, i + 2) = Math.Round(Rmax, 3).ToString
        Next i

        DrawTableGR(g, True, 2, -1, 1, Xo, Yo, T, True, "Summary of all design sections", MyFontCells.Size, 0, MyFontTitle, MyFontCells)
    End Sub

End Module
