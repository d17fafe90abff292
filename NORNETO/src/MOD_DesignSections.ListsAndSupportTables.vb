' Rebuilds each design section's wall-section bookkeeping and writes it, and the paper-style
' drawing options, to delimited text and reads it back. It also fills list controls and string
' tables that show design sections, borings and support results. Get_DStoVersion2009Compatible
' resizes each section's per-wall arrays to its wall count, then rebuilds the shared wall-section
' and material globals and fills zero unit weights. Each writer has a reader that must keep the
' same field order, with one value per line and a one-character divider between fields. The table
' routines return two-dimensional string arrays that callers index by quantity or support on one
' axis, and by support or stage on the other.
Partial Module MOD_DesignSections

    ''' <summary>
    ''' Brings every section's per-wall arrays and the shared wall-section, material and unit-weight
    ''' globals into line. Each step sits in its own Try, so a failure in one step still lets the
    ''' later steps run. With ResetWallSectionsB False, WallSections and the wall indices are kept,
    ''' and only the gravity-wall list is cleared.
    ''' </summary>
    Sub Get_DStoVersion2009Compatible(ByRef DS() As DesignSection, ByVal ResetWallSectionsB As Boolean, ByVal IncludeSupportsB As Boolean)
        Dim i As Integer
        Dim NW As Integer
        Dim ii As Integer
        Dim NSTR As Integer
        Dim xi As Integer

        NSTR = DS.GetUpperBound(0)
        For i = 0 To NSTR
            ' NW is the upper bound of MyWall, so three walls give arrays 0..2. ReDim Preserve
            ' keeps the existing entries, and new slots start as 0 or False.
            NW = DS(i).MyWall.GetUpperBound(0)
            If ResetWallSectionsB Then
                ReDim Preserve DS(i).MyWallIndex(NW)
                ReDim Preserve DS(i).MyRT_WallIndex(NW)
            End If
            ReDim Preserve DS(i).UseRT_Wall(NW)
        Next i
        If ResetWallSectionsB Then
            Try
                ' Dropped before the rebuild below, so no entries from the previous state remain.
                WallSections = Nothing
            Catch ex As Exception

            End Try
        End If

        Try
            RT_WallSections = Nothing
        Catch ex As Exception

        End Try

        If ResetWallSectionsB Then
            Try
                ' Runs after the resize loop, so every section's per-wall arrays already match its
                ' wall count when this is called.
                DesignSections_WallsToWallSections(DS, WallSections, RT_WallSections)
            Catch ex As Exception

            End Try
        Else
            Try
                ' RT_WallSections was set to Nothing above, so this yields a fresh single-element
                ' array.
                ReDim Preserve RT_WallSections(0)
            Catch ex As Exception

            End Try
        End If
        If RT_WallSections IsNot Nothing Then
            ii = RT_WallSections.GetUpperBound(0)
            For i = 0 To ii
                ' Names are positional, e.g. index 2 becomes "Gravity wall 2", and any stored name
                ' is overwritten.
                RT_WallSections(i).Name = "Gravity wall " & i
            Next i
        End If

        If ResetWallSectionsB Then
            Try
                GetMaterials_FromWallSections(WallSections)
            Catch ex As Exception

            End Try
        End If

        If IncludeSupportsB Then
            Try
                GetMaterials_FromTiebacks(Tiebacks)
            Catch ex As Exception

            End Try
            Try
                GetMaterials_FromStruts(Struts)
            Catch ex As Exception

            End Try
            Try
                GetMaterials_FromSlabs(Slabs)
            Catch ex As Exception

            End Try
            Try
                GetMaterials_FromWales(WaleSections)
            Catch ex As Exception

            End Try
        End If

        Try
            ' Any concrete or steel entry with a zero unit weight g takes entry 0's values; e.g.
            ' CONCRETE(3).g = 0 copies CONCRETE(0).g and FcTP. A Nothing array throws here, the
            ' exception is swallowed, and any remaining loops are skipped.
            NSTR = CONCRETE.GetUpperBound(0)
            For i = 0 To NSTR
                If CONCRETE(i).g = 0 Then
                    CONCRETE(i).g = CONCRETE(0).g
                    CONCRETE(i).FcTP = CONCRETE(0).FcTP
                End If
            Next i
            xi = STEEL.GetUpperBound(0)
            For i = 0 To xi
                If STEEL(i).g = 0 Then
                    STEEL(i).g = STEEL(0).g
                End If
            Next i
        Catch ex As Exception

        End Try
        i = i
    End Sub
    ''' <summary>
    ''' Writes a first line holding the upper bound, then one line per wall with UseRT_Wall,
    ''' MyWallIndex and MyRT_WallIndex separated by DIVS. Because DS is ByRef, the section's arrays
    ''' are resized as a side effect.
    ''' </summary>
    Function DS_WallSectionsToString(ByRef DS As DesignSection,
                                     ByRef DIVS As String) As String
        Dim i As Integer
        Dim NWALLS As Integer
        Dim TXT As String

        Try
            ' If MyWallIndex was never allocated, GetUpperBound throws. The catch then sizes all
            ' three arrays from MyWall, starting them at False or 0.
            NWALLS = DS.MyWallIndex.GetUpperBound(0)
            ReDim Preserve DS.MyRT_WallIndex(NWALLS)
            ReDim Preserve DS.UseRT_Wall(NWALLS)
        Catch ex As Exception
            NWALLS = DS.MyWall.GetUpperBound(0)
            ReDim DS.MyWallIndex(NWALLS)
            ReDim DS.UseRT_Wall(NWALLS)
            ReDim DS.MyRT_WallIndex(NWALLS)
        End Try
        TXT = ""
        ' The header is the upper bound, not the count: two walls write "1". A row written with
        ' DIVS ";" looks like "False;0;0".
        TXT = TXT & NWALLS & vbNewLine

        For i = 0 To NWALLS
            TXT = TXT & DS.UseRT_Wall(i) & DIVS & DS.MyWallIndex(i) & DIVS & DS.MyRT_WallIndex(i) & vbNewLine
        Next i

        Return TXT

    End Function
    ''' <summary>
    ''' Parses the block written by DS_WallSectionsToString starting at ST and replaces the
    ''' section's three per-wall arrays. It leaves ST just after the last line read, so the caller
    ''' can keep parsing. DIVS must be one character and lines must end in the two-character
    ''' vbNewLine, matching the +1 and +2 steps. A missing separator makes IndexOf return -1 and
    ''' Substring throw.
    ''' </summary>
    Sub String_ToDS_WallSections(ByRef DS As DesignSection,
                                 ByRef TXT As String,
                                 ByRef ST As Integer,
                                 ByRef DIVS As String)
        Dim i As Integer
        Dim NWALLS As Integer
        Dim VAL As String
        Dim xj As Integer

        xj = TXT.IndexOf(vbNewLine, ST)
        VAL = TXT.Substring(ST, xj - ST)
        ' Implicit conversion of the text: a header "1" gives arrays 0..1 and two rows to read.
        NWALLS = VAL
        ST = ST + VAL.Length + 2


        ReDim DS.MyWallIndex(NWALLS)
        ReDim DS.UseRT_Wall(NWALLS)
        ReDim DS.MyRT_WallIndex(NWALLS)

        For i = 0 To NWALLS
            xj = TXT.IndexOf(DIVS, ST)
            VAL = TXT.Substring(ST, xj - ST)
            ' Implicit conversion turns "True" or "False" back into the Boolean.
            DS.UseRT_Wall(i) = VAL
            ST = ST + VAL.Length + 1

            xj = TXT.IndexOf(DIVS, ST)
            VAL = TXT.Substring(ST, xj - ST)
            DS.MyWallIndex(i) = VAL
            ST = ST + VAL.Length + 1

            xj = TXT.IndexOf(vbNewLine, ST)
            VAL = TXT.Substring(ST, xj - ST)
            DS.MyRT_WallIndex(i) = VAL
            ST = ST + VAL.Length + 2

        Next i

    End Sub
    ''' <summary>
    ''' Writes the eight paper-style globals one per line, in the order PaperStyleOptionsFromString
    ''' reads them.
    ''' </summary>
    Function PaperStyleOptionsToString(ByRef InputVer As Double) As String
        Dim TXT As String

        TXT = OptionSetActualScale & vbNewLine
        TXT = TXT & ActualUserScale & vbNewLine

        TXT = TXT & OptionDrawPaperStyle & vbNewLine
        TXT = TXT & OptionSetCustomResultScale & vbNewLine
        TXT = TXT & CustomResultUserScale & vbNewLine

        TXT = TXT & OptionUseCustomResultPositions & vbNewLine
        TXT = TXT & PositionLeftWallResultsX & vbNewLine
        TXT = TXT & PositionRightWallResultsX & vbNewLine

        Return TXT
    End Function
    ''' <summary>
    ''' Reads the eight paper-style globals back from e1 at nST, which GetTextToCharNew advances one
    ''' line per value.
    ''' </summary>
    Function PaperStyleOptionsFromString(ByRef e1 As String,
                                         ByRef nST As Integer,
                                         ByRef D As String,
                                         ByRef MyVER As Double)

        ' For version 9.052 or lower no lines are consumed and nST stays put; fixed defaults are
        ' set instead, e.g. a user scale of 500.
        If MyVER <= 9.052 Then
            OptionSetActualScale = False
            ActualUserScale = 500.0
            OptionDrawPaperStyle = False
            OptionSetCustomResultScale = False
            CustomResultUserScale = 2.0
            OptionUseCustomResultPositions = False
            PositionLeftWallResultsX = 0.0
            PositionRightWallResultsX = 20.0
        Else

            ' Same order as PaperStyleOptionsToString; reordering either side shifts every value
            ' that follows.
            OptionSetActualScale = GetTextToCharNew(e1, nST, vbNewLine)
            ActualUserScale = GetTextToCharNew(e1, nST, vbNewLine)

            OptionDrawPaperStyle = GetTextToCharNew(e1, nST, vbNewLine)
            OptionSetCustomResultScale = GetTextToCharNew(e1, nST, vbNewLine)
            CustomResultUserScale = GetTextToCharNew(e1, nST, vbNewLine)

            OptionUseCustomResultPositions = GetTextToCharNew(e1, nST, vbNewLine)
            PositionLeftWallResultsX = GetTextToCharNew(e1, nST, vbNewLine)
            PositionRightWallResultsX = GetTextToCharNew(e1, nST, vbNewLine)
        End If


    End Function

    ''' <summary>
    ''' Lists each section as its array index, a colon and its name, so list row i refers to DS(i).
    ''' </summary>
    Sub Update_DesignSectionList(ByRef L As ListBox, ByRef DS() As DesignSection)
        Dim i As Integer
        Dim ND As Integer
        Dim S0 As String

        L.Items.Clear()
        ND = DS.GetUpperBound(0)
        For i = 0 To ND

            S0 = CStr(i) & ": " & DS(i).Name
            L.Items.Add(S0)
        Next i
    End Sub

    ''' <summary>
    ''' Fills the results list view and the section combo box in one pass, so list row i and combo
    ''' item i both refer to DS(i).
    ''' </summary>
    Sub Update_DesignSectionElegant(ByRef L As Windows.Forms.ListView, ByRef L2 As Elegant.Ui.ComboBox, ByRef DS() As DesignSection)
        Dim i As Integer
        Dim ND As Integer
        Dim S0 As String
        Dim S1 As String

        Dim LvLitem As ListViewItem

        L.Items.Clear()
        L2.Items.Clear()

        Try
            ' Column 1 and 2 headers are rebuilt from their Tag text plus units: moment per length
            ' and force per length. A failure here is ignored, so the rows are still filled.
            L.Columns(1).Text = L.Columns(1).Tag & " (" & MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL & ")"
            L.Columns(2).Text = L.Columns(2).Tag & " (" & MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL & ")"
        Catch ex As Exception

        End Try

        Dim STR(3) As String
        ND = DS.GetUpperBound(0)
        For i = 0 To ND


            S0 = CStr(i) & ": " & DS(i).Name
            S1 = S0
            ' Linked sections get extra spaces after the index in the list view only; the combo
            ' box keeps the plain label S0.
            If DS(i).LinkToDesignSection And DS(i).LinkIndex >= 0 Then
                S1 = CStr(i) & ":     " & DS(i).Name
            End If
            STR(0) = S1
            STR(1) = "-"
            STR(2) = "-"
            STR(3) = "-"


            ' Uncalculated sections show "-" in every value column. Mmax and Rmax are rounded to 1
            ' place; FSslope is shown only when positive, rounded to 3.
            If DS(i).IsCalculated Then

                STR(1) = CStr(Math.Round(DS(i).Mmax, 1))
                STR(2) = CStr(Math.Round(DS(i).Rmax, 1))
                If DS(i).FSslope > 0 Then
                    STR(3) = CStr(Math.Round(DS(i).FSslope, 3))
                End If



            End If

            ' STR is overwritten on each pass; the ListViewItem keeps its own subitems built from
            ' it.
            LvLitem = New ListViewItem(STR)
            L.Items.Add(LvLitem)


            L2.Items.Add(S0)

        Next i
    End Sub
    ''' <summary>
    ''' Refreshes the rows in place instead of clearing them, replacing item i with DS(i)'s values.
    ''' The list must already hold an item for each section, as Update_DesignSectionElegant leaves
    ''' it. Any error jumps to L0 and ends the sub quietly, keeping the rows replaced so far.
    ''' </summary>
    Sub Update_DesignSectionElegantResults(ByRef L As Windows.Forms.ListView, ByRef DS() As DesignSection)
        On Error GoTo L0
        Dim i As Integer
        L.Columns(1).Text = L.Columns(1).Tag & " (" & MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL & ")"
        L.Columns(2).Text = L.Columns(2).Tag & " (" & MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL & ")"

        Dim STR(3) As String
        Dim ND As Integer
        Dim S0 As String
        Dim S1 As String

        Dim LvLitem As ListViewItem
        ND = DS.GetUpperBound(0)
        For i = 0 To ND


            S0 = i & ": " & DS(i).Name
            S1 = S0
            If DS(i).LinkToDesignSection And DS(i).LinkIndex >= 0 Then
                S1 = i & ":     " & DS(i).Name
            End If
            STR(0) = S1
            STR(1) = "-"
            STR(2) = "-"
            STR(3) = "-"


            If DS(i).IsCalculated Then
                STR(1) = CStr(Math.Round(DS(i).Mmax, 1))
                STR(2) = CStr(Math.Round(DS(i).Rmax, 1))
                If DS(i).FSslope > 0 Then
                    STR(3) = CStr(Math.Round(DS(i).FSslope, 3))
                End If
            End If

            LvLitem = New ListViewItem(STR)
            L.Items(i) = LvLitem
        Next i

L0:
    End Sub

    ''' <summary>
    ''' The loop starts at 1, so B(0) is not listed; labels carry the array index, e.g. "1: "
    ''' followed by B(1).Name.
    ''' </summary>
    Sub Update_BoringListElegant(ByRef L As Elegant.Ui.ComboBox, ByRef B() As Boring)
        Dim NBor As Integer
        Dim i As Integer
        Dim S0 As String

        L.Items.Clear()

        NBor = B.GetUpperBound(0)
        For i = 1 To NBor
            S0 = CStr(i) & ": " & B(i).Name
            L.Items.Add(S0)
        Next i
    End Sub
    ''' <summary>
    ''' Fills TableS as 13 rows by N+3 columns: column 0 holds quantity names, column 1 units, and
    ''' column 2+i support i. Work is done only when MyN is -1; any other value leaves TableS
    ''' unchanged, as does a Nothing SP array.
    ''' </summary>
    Sub GenerateSupportResultsTable(ByRef SP() As Support,
                                    ByRef DS As DesignSection,
                                    ByRef MyN As Integer,
                                    ByRef TableS(,) As String,
                                    ByVal PerUnitLB As Boolean)
        Dim i As Integer
        Dim N As Integer
        Dim NS As Integer
        Dim ii As Integer
        Dim VL As Double
        Dim per As Double
        per = 1.0

        Try
            N = SP.GetUpperBound(0)
        Catch ex As Exception
            Exit Sub
        End Try
        NS = DS.Stages.GetUpperBound(0)


        If MyN = -1 Then
            N = SP.GetUpperBound(0)
            ReDim TableS(12, 2 + N)
            For i = 0 To N
                TableS(0, 2 + i) = i
                TableS(1, 2 + i) = Math.Round(SP(i).Z, 2)
                TableS(2, 2 + i) = Math.Round(SP(i).X, 2)
                If PerUnitLB = True Then
                    ' With PerUnitLB, each support's reactions, lateral reaction and moment are
                    ' divided by its spacing S. For example, Rmax 120 with S 8 gives 15 per unit
                    ' length; otherwise per stays 1.
                    per = SP(i).S
                End If
                ' A negative WallIndexEnd names the wall at WallIndex. A non-negative WallIndex
                ' that differs from WallIndexEnd gives "Both walls". Otherwise the wall is named
                ' if WallIndex is within MyWall, else the cell is a blank.
                ii = SP(i).WallIndexEnd
                If ii < 0 Then
                    TableS(3, 2 + i) = " " & DS.MyWall(SP(i).WallIndex).Name

                Else
                    If SP(i).WallIndex >= 0 And SP(i).WallIndex <> SP(i).WallIndexEnd Then
                        TableS(3, 2 + i) = "Both walls"
                    Else
                        If SP(i).WallIndex >= 0 And SP(i).WallIndex <= DS.MyWall.GetUpperBound(0) Then
                            TableS(3, 2 + i) = " " & DS.MyWall(SP(i).WallIndex).Name
                        Else
                            TableS(3, 2 + i) = " "
                        End If
                    End If
                End If
                TableS(4, 2 + i) = Math.Round(SP(i).Angle, 2)
                TableS(5, 2 + i) = Math.Round(SP(i).S, 2)
                TableS(6, 2 + i) = Math.Round(SP(i).Lfree, 2)
                TableS(7, 2 + i) = Math.Round(SP(i).Lfix, 2)

                TableS(8, 2 + i) = Math.Round(SP(i).Rmax / per, 2)
                TableS(9, 2 + i) = Math.Round(SP(i).Rmin / per, 2)


                ' Largest stress check over stages 0..NS, seeded with stage 0 and not divided by
                ' spacing; StressCheck needs at least NS+1 entries.
                VL = SP(i).StressCheck(0)

                For ii = 0 To NS
                    VL = Math.Max(VL, SP(i).StressCheck(ii))
                Next ii
                VL = Math.Round(VL, 3)

                TableS(10, 2 + i) = VL

                TableS(11, 2 + i) = "N/A"
                TableS(12, 2 + i) = "N/A"
                ' For piles only, the largest absolute lateral reaction Flat and moment M over the
                ' stages are shown; other supports keep "N/A".
                If SP(i).IsPile Then
                    VL = Math.Abs(SP(i).Flat(0) / per)
                    For ii = 0 To NS
                        VL = Math.Max(VL, Math.Abs(SP(i).Flat(ii) / per))
                    Next ii
                    VL = Math.Round(VL, 3)
                    TableS(11, 2 + i) = VL

                    VL = Math.Abs(SP(i).M(0) / per)
                    For ii = 0 To NS
                        VL = Math.Max(VL, Math.Abs(SP(i).M(ii) / per))
                    Next ii
                    VL = Math.Round(VL, 3)
                    TableS(12, 2 + i) = VL

                End If
            Next i

            TableS(0, 0) = "Support"
            TableS(1, 0) = "Elevation"
            TableS(2, 0) = " X "
            TableS(3, 0) = "Supports"
            TableS(4, 0) = "Angle"
            TableS(5, 0) = "Spacing"
            TableS(6, 0) = "Free length"
            TableS(7, 0) = "Fixed length"
            TableS(8, 0) = "Max Reaction"
            TableS(9, 0) = "Min Reaction"
            TableS(10, 0) = "Max Stress"
            TableS(11, 0) = "Max Lateral React"
            TableS(12, 0) = "Max Moment"

            ' UnitSystem 1 uses fixed feet and kips labels, and 2 or higher uses the project's
            ' unit strings. Other values leave those unit cells empty, apart from the "Check"
            ' label set next.
            Select Case DS.ProjectInfo.UnitSystem
                Case 1
                    TableS(0, 1) = "Number"
                    TableS(1, 1) = "(ft)"
                    TableS(2, 1) = "(ft)"
                    TableS(3, 1) = "Wall #"
                    TableS(4, 1) = "(deg.)"
                    TableS(5, 1) = "(ft)"
                    TableS(6, 1) = "(ft)"
                    TableS(7, 1) = "(ft)"
                    TableS(8, 1) = "(kips)"
                    TableS(9, 1) = "(kips)"
                    TableS(11, 1) = "(kips)"
                    TableS(12, 1) = "(k-ft)"

                Case Is >= 2
                    TableS(0, 1) = "Number"
                    TableS(1, 1) = "(" & DS.ProjectInfo.UnitL & ")"
                    TableS(2, 1) = "(" & DS.ProjectInfo.UnitL & ")"
                    TableS(3, 1) = "Wall #"
                    TableS(4, 1) = "(deg.)"
                    TableS(5, 1) = "(" & DS.ProjectInfo.UnitL & ")"
                    TableS(6, 1) = "(" & DS.ProjectInfo.UnitL & ")"
                    TableS(7, 1) = "(" & DS.ProjectInfo.UnitL & ")"
                    TableS(8, 1) = "(" & DS.ProjectInfo.UnitF & ")"
                    TableS(9, 1) = "(" & DS.ProjectInfo.UnitF & ")"
                    TableS(11, 1) = "(" & DS.ProjectInfo.UnitF & ")"
                    TableS(12, 1) = "(" & DS.ProjectInfo.UnitM & ")"

            End Select

            TableS(10, 1) = "Check"


            ' Per-unit-length labels replace the force and moment units set above.
            If PerUnitLB Then
                If DS.ProjectInfo.UnitSystem = 1 Then
                    TableS(8, 1) = "(k/ft)"
                    TableS(9, 1) = "(k/ft)"
                    TableS(11, 1) = "(k/ft)"
                    TableS(12, 1) = "(k-ft/ft)"
                Else
                    TableS(8, 1) = "(" & DS.ProjectInfo.UnitWL & ")"
                    TableS(9, 1) = "(" & DS.ProjectInfo.UnitWL & ")"
                    TableS(11, 1) = "(" & DS.ProjectInfo.UnitWL & ")"
                    TableS(12, 1) = "(" & DS.ProjectInfo.UnitM & "/" & DS.ProjectInfo.UnitL & ")"
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' S's first index is 0 for the stage label and 1+i for support i; the second index is the
    ''' stage. For example, three supports and four stages give S(3, 3). LangNumber 1 switches the
    ''' labels to Italian.
    ''' </summary>
    Sub GenerateSupportRvsStageTable(ByRef SP() As Support,
                                     ByRef DS As DesignSection,
                                     ByRef S(,) As String,
                                     ByVal PerUnitLB As Boolean)
        Dim i As Integer
        Dim N As Integer
        Dim ii As Integer
        Dim VL As Double
        Dim NS As Integer

        NS = DS.Stages.GetUpperBound(0)
        Try
            N = SP.GetUpperBound(0)
        Catch ex As Exception
            ' With no support array, S holds the stage labels in row 0 plus a single message in
            ' S(1, 0).
            ReDim S(1, NS)
            For i = 0 To NS
                If LangNumber = 1 Then
                    S(0, i) = "Fase " & i
                Else
                    S(0, i) = "Stage " & i
                End If
                If LangNumber = 1 Then
                    S(1, 0) = "Nessun supporto"
                Else
                    S(1, 0) = "No support"
                End If

            Next i
            Exit Sub
        End Try

        ReDim S(1 + N, NS)
        For ii = 0 To NS
            If LangNumber = 1 Then
                S(0, ii) = "Fase " & ii
            Else
                S(0, ii) = "Stage " & ii
            End If
            For i = 0 To N
                ' Inactive supports show 0. Active ones show Fx, divided by spacing S when
                ' PerUnitLB, e.g. Fx 40 with S 8 gives 5.
                If SP(i).IsActive(ii) Then
                    VL = SP(i).Fx(ii)
                    If PerUnitLB Then
                        VL = VL * (1 / SP(i).S)
                    End If
                Else
                    VL = 0.0
                End If



                S(1 + i, ii) = Math.Round(VL, 3)

            Next i


        Next ii


    End Sub
    ''' <summary>
    ''' Same layout and empty-array fallback as GenerateSupportRvsStageTable, holding each support's
    ''' stress check per stage instead of its force.
    ''' </summary>
    Sub GenerateSupportCheckvsStageTable(ByRef SP() As Support, ByRef DS As DesignSection,
                                         ByRef S(,) As String)
        Dim i As Integer
        Dim N As Integer
        Dim ii As Integer
        Dim VL As Double
        Dim NS As Integer

        Dim STR As String

        NS = DS.Stages.GetUpperBound(0)
        Try
            N = SP.GetUpperBound(0)
        Catch ex As Exception
            ReDim S(1, NS)
            For i = 0 To NS
                If LangNumber = 1 Then
                    S(0, i) = "Fase " & i
                Else
                    S(0, i) = "Stage " & i
                End If
                If LangNumber = 1 Then
                    S(1, 0) = "Nessun supporto"
                Else
                    S(1, 0) = "No support"
                End If


            Next i
            Exit Sub
        End Try

        ReDim S(1 + N, NS)
        For ii = 0 To NS
            If LangNumber = 1 Then
                S(0, ii) = "Fase " & ii
            Else
                S(0, ii) = "Stage " & ii
            End If
            For i = 0 To N
                ' Types up to 3 get a number, which is 0 when the support is inactive at that
                ' stage; higher types show "N/A".
                If SP(i).Type <= 3 Then
                    If SP(i).IsActive(ii) Then
                        VL = Math.Round(SP(i).StressCheck(ii), 3)
                    Else
                        VL = 0.0
                    End If
                    STR = Math.Round(VL, 3)
                Else
                    STR = "N/A"
                End If

                S(1 + i, ii) = STR

            Next i

        Next ii


    End Sub
End Module
