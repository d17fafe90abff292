' Builds, copies and loads construction-crew data for a project. SetDefaultConstructionTeam fills
' a ConstructionTeam with fixed shift, overtime and delay settings and with three crew groups
' whose entries come from SetDefaultCrew, which takes rates from a MOD_COST.COST table and unit
' labels from the project's unit system. CopyConstructionTeam copies one team into another: it
' first resizes the target's nested arrays to the source's bounds, then copies element by element.
' The two Open_Default methods read a tab-separated text file whose first line is a header, turn
' each following line into a Crew, and append it through Crews_ADD_WorkRow to a DataTable that is
' then bound to a DataGrid. StringToGeneralExpense parses expense records from a string at an
' offset the caller holds.
Imports NORNETO.MOD_ProjectManagement
Partial Module MOD_ProjectManagement


    ''' <summary>
    ''' Reads a count line from e at offset n, then reads that many plus one expense records into
    ''' GE.EXP. n is ByRef and ends just past the last record's CrLf, so the caller can keep parsing
    ''' from there. The count is an upper bound: "2" followed by CrLf yields three records, and
    ''' after the count line n has moved by 1 + 2 = 3 characters.
    ''' </summary>
    Public Sub StringToGeneralExpense(ByRef GE As GeneralExpense, ByRef e As String, ByRef n As Integer, ByRef DIVS As String)

        Dim t As Integer = e.IndexOf(ControlChars.CrLf, n)
        Dim s As String = e.Substring(n, t - n)
        Dim D As Integer
        ' CInt throws on a non-numeric count, and at that point neither GE.EXP nor n has been
        ' changed.
        Dim i As Integer = CInt(s)
        If i >= 0 Then
            ' ReDim without Preserve discards any expenses GE already held.
            ReDim GE.EXP(i)
        Else
            ' A negative count leaves one default record and returns with n past the count line.
            ReDim GE.EXP(0)
            n = n + s.Length + 2
            Exit Sub
        End If
        n = n + s.Length + 2
        ' Each record has eleven fields: ten end in a tab and the last ends in CrLf. A missing
        ' delimiter makes IndexOf return -1, and the Substring call then throws, leaving n inside
        ' the record.
        For D = 0 To i
            t = e.IndexOf(vbTab, n)
            s = e.Substring(n, t - n)
            GE.EXP(D).OrderNo = s

            ' Each advance adds the field length plus one for its tab, so n lands on the first
            ' character of the next field.
            n = n + s.Length + 1
            t = e.IndexOf(vbTab, n)
            s = e.Substring(n, t - n)
            Try
                ' An unparsable date is not treated as an error: the record gets today's date and
                ' parsing continues with the next field.
                GE.EXP(D).Edate = CDate(s)
            Catch EX As Exception
                GE.EXP(D).Edate = Today()
            End Try


            n = n + s.Length + 1
            t = e.IndexOf(vbTab, n)
            s = e.Substring(n, t - n)
            GE.EXP(D).Name = s

            n = n + s.Length + 1
            t = e.IndexOf(vbTab, n)
            s = e.Substring(n, t - n)
            GE.EXP(D).Type = s


            n = n + s.Length + 1
            t = e.IndexOf(vbTab, n)
            s = e.Substring(n, t - n)
            ' Cost must parse under CDbl; unlike the date, a bad value here throws and ends the
            ' parse partway through the record.
            GE.EXP(D).Cost = CDbl(s)

            n = n + s.Length + 1
            t = e.IndexOf(vbTab, n)
            s = e.Substring(n, t - n)
            GE.EXP(D).Quantity = s


            n = n + s.Length + 1
            t = e.IndexOf(vbTab, n)
            s = e.Substring(n, t - n)
            GE.EXP(D).Unit = s


            n = n + s.Length + 1
            t = e.IndexOf(vbTab, n)
            s = e.Substring(n, t - n)
            GE.EXP(D).Contact = s

            n = n + s.Length + 1
            t = e.IndexOf(vbTab, n)
            s = e.Substring(n, t - n)
            GE.EXP(D).ContactCompany = s

            n = n + s.Length + 1
            t = e.IndexOf(vbTab, n)
            s = e.Substring(n, t - n)
            GE.EXP(D).ContactTel = s

            n = n + s.Length + 1
            t = e.IndexOf(vbCrLf, n)
            s = e.Substring(n, t - n)
            GE.EXP(D).ContactEmail = s


            ' Adding two skips the CrLf that ends the record, so n points at the next record or at
            ' whatever follows the last one.
            n = n + s.Length + 2
        Next


    End Sub
    ''' <summary>
    ''' Resets T to default shift, overtime, curing and delay settings, then builds three crew
    ''' groups with SetDefaultCrew: group 0 (walls) with eight subcrews, group 1 (excavation) with
    ''' four and group 2 (tiebacks) with four. Finally it sizes the team's per-stage data to
    ''' DS.Stages and calls Reset_ConstructionTeamActive with False for every stage index. DC
    ''' supplies the crew rates and MyI.UnitSystem picks the units.
    ''' </summary>
    Public Sub SetDefaultConstructionTeam(ByRef DC As MOD_COST.COST, ByRef T As ConstructionTeam, ByRef MyI As ProjectInformation, ByRef DS As DesignSection)
        'MyI.UnitSystem=1 to English, 2=METRIC
        Dim i As Integer
        Dim j As Integer
        T.EXC_ChargeDownTime = False
        T.EXC_Toverlap = 10
        T.Use_EXC_Overlap = True
        ' Preserve keeps any existing entries, but all four slots of each shift array are
        ' overwritten below, so these arrays end with indexes 0 to 3.
        ReDim Preserve T.SHIFT_Cost_F(3)
        ReDim Preserve T.SHIFT_EFF(3)
        ReDim Preserve T.SHIFT_EFF_USE(3)

        ' Shift slot k pairs a cost factor with an efficiency: slot 1 costs 1.25 times the base
        ' and works at 90 percent, while slot 3 costs 2.0 times the base at 70 percent.
        T.SHIFT_Cost_F(0) = 1.0
        T.SHIFT_Cost_F(1) = 1.25
        T.SHIFT_Cost_F(2) = 1.5
        T.SHIFT_Cost_F(3) = 2.0

        ' Efficiencies are stored as percentages, so 0.9 * 100 stores 90.
        T.SHIFT_EFF(0) = 1 * 100
        T.SHIFT_EFF(1) = 0.9 * 100
        T.SHIFT_EFF(2) = 0.8 * 100
        T.SHIFT_EFF(3) = 0.7 * 100


        T.SHIFT_EFF_USE(0) = True
        T.SHIFT_EFF_USE(1) = True
        T.SHIFT_EFF_USE(2) = True
        T.SHIFT_EFF_USE(3) = True

        T.TB_ChargeDownTime = False
        T.Slabs_Tcuring = 7
        T.SLABS_UseCuring = True
        T.Use_Wall_Delay_ALL = True
        T.Use_Wall_CONC_Delay = True
        T.Wall_Tdelay = 10

        T.SHIFTS_REG = 1
        T.SHIFTS_SAT = 1
        T.SHIFTS_SUN = 1
        T.SAT_WORK = False
        T.SUN_WORK = False
        T.OVER_REG = 1.25
        T.OVER_REG_USE = True
        T.OVER_SAT = 1.5
        T.OVER_SAT_USE = True
        T.OVER_SUN = 2.0
        T.OVER_SUN_USE = True


        ' ReDim without Preserve drops any crews T already had, so every group and subcrew below
        ' is rebuilt from scratch.
        ReDim T.Crews(2)
        For i = 0 To 2
            T.Crews(i).GenType = i
            ' EF0 and EF1 take one pair of values when UnitSystem is 1 and the other pair for any
            ' other value.
            If MyI.UnitSystem = 1 Then
                T.Crews(i).EF0 = 500
                T.Crews(i).EF1 = 2500
            Else
                T.Crews(i).EF0 = 46
                T.Crews(i).EF1 = 232
            End If
            T.Crews(i).UseEFF = True
        Next
        'wall crews
        i = 0
        ReDim T.Crews(i).SubCrews(7)
        For j = 0 To 7
            ' Each subcrew starts with a single crew record at index 0 whose count is 1.
            ReDim Preserve T.Crews(i).SubCrews(j).Ncrews(0)
            ReDim Preserve T.Crews(i).SubCrews(j).Crews(0)
            T.Crews(i).SubCrews(j).Ncrews(0) = 1
            SetDefaultCrew(T.Crews(i).SubCrews(j).Crews(0), DC, i, j, MyI)
        Next j
        'Excavation crews
        i = 1
        ReDim T.Crews(i).SubCrews(3)
        For j = 0 To 3
            ReDim Preserve T.Crews(i).SubCrews(j).Ncrews(0)
            ReDim Preserve T.Crews(i).SubCrews(j).Crews(0)
            T.Crews(i).SubCrews(j).Ncrews(0) = 1
            SetDefaultCrew(T.Crews(i).SubCrews(j).Crews(0), DC, i, j, MyI)
        Next j

        ' Excavation subcrew 0 gets a second entry built from the same type and subtype, with a
        ' count of 2; Preserve keeps the entry the loop set at index 0.
        ReDim Preserve T.Crews(i).SubCrews(0).Crews(1)
        ReDim Preserve T.Crews(i).SubCrews(0).Ncrews(1)
        SetDefaultCrew(T.Crews(i).SubCrews(0).Crews(1), DC, 1, 0, MyI)
        T.Crews(i).SubCrews(0).Ncrews(1) = 2
        'tieback crews
        i = 2
        ReDim T.Crews(i).SubCrews(3)
        For j = 0 To 3
            ReDim T.Crews(i).SubCrews(j).Ncrews(0)
            ReDim Preserve T.Crews(i).SubCrews(j).Crews(0)
            T.Crews(i).SubCrews(j).Ncrews(0) = 1
            SetDefaultCrew(T.Crews(i).SubCrews(j).Crews(0), DC, i, j, MyI)
        Next j
        ' This runs after the crews exist. DS.Stages must be an allocated array, because its upper
        ' bound sets how many stage indexes are reset.
        Redim_ContructionTeamForStages(T, DS.Stages)
        j = DS.Stages.GetUpperBound(0)
        For i = 0 To j
            Reset_ConstructionTeamActive(i, T, False)
        Next


    End Sub
    ''' <summary>
    ''' Fills C with the fixed default for one crew type and subtype: identifier, designation,
    ''' installation rate from DC, name, unit label and production rate. MAT and HasMAT are cleared
    ''' first, and only excavation subtype 2 sets them again. For a subtype outside a group's listed
    ''' cases, every field except GenType, SubType, MAT and HasMAT keeps whatever C already held.
    ''' </summary>
    Public Sub SetDefaultCrew(ByRef C As Crew, ByRef DC As MOD_COST.COST, ByVal Type As Integer, ByVal SubType As Integer, ByRef MyI As ProjectInformation)
        'defines default crews to be used in case the user does not introduce new ones
        C.GenType = Type
        C.SubType = SubType
        C.MAT = 0
        C.HasMAT = 0
        Dim Unitvol As String
        Dim Unitdist As String
        Dim Unitwt As String
        ' Unit labels follow the unit system: 1 gives cubic yards and feet, 2 gives cubic metres
        ' and metres, and weight is "Ton" in both.
        If MyI.UnitSystem = 1 Then
            Unitvol = "C.Y."
            Unitdist = "ft"
            Unitwt = "Ton"
        ElseIf MyI.UnitSystem = 2 Then
            Unitvol = "m3"
            Unitdist = "m"
            Unitwt = "Ton"
        End If
        ' The outer case picks the crew group by CREW_TYPES and the inner case picks the row
        ' within it; SetDefaultConstructionTeam passes its group index 0, 1 or 2 as Type.
        Select Case Type
            Case CREW_TYPES.SOLDIER_PILE_WALL
                '       1. SOLDIER PILE WALL
                ' tipos: 0 SP Vibro
                '        1 SP Excavadora "excavadora de soldier piles" {2450-950-0900, B-44, ft }
                '        2 SHT PILE VIBRO/HAMMER 12500 LB "Sheet piling, Vibrator" 02250-400-0800
                Select Case SubType
                    Case 0
                        C.ID = "2450-600-0800"
                        C.DES = "B-19A"
                        C.INST = DC.C_WALL.SP_INST(0)
                        C.Name = "Soldier pile hammer & crew"
                        C.UN = Unitdist
                        C.PROD = 590
                    Case 1
                        C.ID = "2450-950-0900"
                        C.DES = "B-44"
                        C.INST = DC.C_WALL.SP_INST(1)
                        C.Name = "Soldier pile drill rig & crew"
                        C.UN = Unitdist
                        C.PROD = 230
                    Case 2
                        C.ID = "02250-400-0900"
                        C.DES = "B-40"
                        C.INST = DC.C_WALL.SHP_INST(0)
                        C.Name = "Sheet pile hammer & crew"
                        C.UN = Unitwt
                        C.PROD = 21.2 '50tn- 50 L.F per 2 Hrs 
                    Case 3
                        C.ID = "02250-400-0800"
                        C.DES = "B-40"
                        C.INST = DC.C_WALL.SHP_INST(1)
                        C.Name = "Sheet pile hammer & crew"
                        C.UN = Unitwt
                        C.PROD = 21.2 '50tn- 50 L.F per 2 Hrs 

                    Case 4
                        C.ID = "02465-800-0200"
                        C.DES = "B-43"
                        C.INST = DC.C_WALL.SCP_INST(0)
                        C.Name = "Secant pile rig & crew"
                        C.UN = Unitdist
                        C.PROD = 150
                    Case 5
                        C.ID = "02465-800-0200"
                        C.DES = "B-43"
                        C.INST = DC.C_WALL.SCP_INST(1)
                        C.Name = "Tangent pile rig & crew"
                        C.UN = Unitdist
                        C.PROD = 200
                    Case 6
                        C.ID = "SW-SOIL1"
                        C.DES = "B-SW-SOIL"
                        C.INST = DC.C_WALL.SW_Trench_SOIL
                        C.Name = "Diaphragm wall rig & crew in soil"
                        C.UN = Unitvol
                        C.PROD = 22.2
                    Case 7
                        C.ID = "SW-ROCK1"
                        C.DES = "B-SW-ROCK"
                        C.INST = DC.C_WALL.SW_Trench_ROCK
                        C.Name = "Diaphragm wall chisel & crew"
                        C.UN = Unitvol
                        C.PROD = 2.0

                End Select

            Case CREW_TYPES.EXCAVATORS
                'tipos:   0 excavadora de in
                '         1  excavadora de la corona
                '             A-8 "crawler mounted Hydraulic ram rock breaker"	HP(ft-lb/Blow)-Blows per min	HP=88 	LR=15
                '             B-12C "crawler mounted hydraulic excavator (Soil)"		1-9
                '              cap max=8.6 p=92 B-200t=3.8 t=10 ft-lb/Blow=12995 ft-lb/Blow
                '         2 2-CAMIONES DE 12 CY "hauling 1.5mi"
                Select Case SubType
                    Case 0
                        C.ID = "02300"
                        C.DES = "B-12C"
                        C.INST = DC.C_EXC.S_L
                        C.Name = "Hydraulic backhoe, crawler mounted for soil"
                        C.UN = Unitvol
                        C.PROD = 100
                    Case 1
                        C.ID = "02300"
                        C.DES = "A-8"
                        C.INST = DC.C_EXC.R_L
                        C.Name = "Hydraulic Ram rock breaker, crawler mounted"
                        C.UN = Unitvol
                        C.PROD = 15
                    Case 2
                        C.ID = "02300-210-4050"
                        C.DES = "B-10A"
                        ' This is the only crew that carries a material cost, taken from the
                        ' excavation cost table alongside its installation rate.
                        C.MAT = DC.C_EXC.B_M
                        C.INST = DC.C_EXC.B_L
                        C.Name = "Backfill structural"
                        C.UN = Unitvol
                        C.PROD = 550
                        C.HasMAT = True
                    Case 3
                        C.ID = "02300-490-0550"
                        C.DES = "B-34B"
                        C.INST = DC.C_EXC.H_E
                        C.Name = "HAULING 12 CY TRUCK 10mi Round Trip"
                        C.UN = Unitvol
                        C.PROD = 58
                End Select
            Case CREW_TYPES.TIEBACKS
                'tipos: 0 tieback alloy soil (), 
                '       1 tieback alloy rock(), 
                '       2 strut instalación( "A-9M, 40 ton, alloy Grout pump mixer( 02101-420-0360, B-59, hr"), 
                '       strut crane 02101-420-0550, B-78, hr"  +", "), 
                '         3 "concrete pump 12 in"
                Select Case SubType
                    Case 0
                        C.ID = "02260-200-2700"
                        C.DES = "B-46S"
                        ' The installation rate is looked up by the soil type currently selected
                        ' in DC.C_TB; the next case does the same for rock with R_Type.
                        C.INST = DC.C_TB.SC(DC.C_TB.S_Type)
                        C.Name = "Tieback rig, 6-in Diam. in soil"
                        C.UN = Unitdist
                        C.PROD = 63
                    Case 1
                        C.ID = "02260-200-2700"
                        C.DES = "B-46R"
                        C.INST = DC.C_TB.RC(DC.C_TB.R_Type)
                        C.Name = "Tieback rig, 6-in Diam. in rock"
                        C.UN = Unitdist
                        C.PROD = 60
                    Case 2

                        C.ID = " "
                        C.DES = "B-STR"
                        C.INST = DC.C_STR.INST
                        C.Name = "Strut installation crane & crew"
                        C.UN = Unitwt
                        C.PROD = 50
                    Case 3
                        C.ID = "03300-700-1600"
                        C.DES = "C-20"
                        C.INST = DC.C_SLB.C_INST
                        C.Name = "Concrete placement"
                        C.UN = Unitvol
                        C.PROD = 160




                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Copies every setting and crew of T1 into T2. A first pass sizes T2's crew groups, subcrews
    ''' and their Crews and Ncrews arrays to T1's bounds, and a second pass copies counts and crews
    ''' element by element. T1.SHIFT_EFF and T1.SHIFT_EFF_USE must reach at least the upper bound of
    ''' T1.SHIFT_Cost_F, because that bound sets the size of all three target arrays.
    ''' </summary>
    Public Sub CopyConstructionTeam(ByRef T1 As ConstructionTeam, ByRef T2 As ConstructionTeam)
        Dim i As Integer
        Dim J As Integer
        Dim a As Integer
        T2.EXC_ChargeDownTime = T1.EXC_ChargeDownTime
        T2.EXC_Toverlap = T1.EXC_Toverlap
        T2.Use_EXC_Overlap = T1.Use_EXC_Overlap
        i = T1.SHIFT_Cost_F.GetUpperBound(0)
        ReDim Preserve T2.SHIFT_Cost_F(i)
        ReDim Preserve T2.SHIFT_EFF(i)
        ReDim Preserve T2.SHIFT_EFF_USE(i)
        For a = 0 To i
            T2.SHIFT_Cost_F(a) = T1.SHIFT_Cost_F(a)
            T2.SHIFT_EFF(a) = T1.SHIFT_EFF(a)
            T2.SHIFT_EFF_USE(a) = T1.SHIFT_EFF_USE(a)
        Next
        T2.TB_ChargeDownTime = T1.TB_ChargeDownTime
        T2.Slabs_Tcuring = T1.Slabs_Tcuring
        T2.SLABS_UseCuring = T1.SLABS_UseCuring
        T2.Use_Wall_Delay_ALL = T1.Use_Wall_Delay_ALL
        T2.Use_Wall_CONC_Delay = T1.Use_Wall_CONC_Delay
        T2.Wall_Tdelay = T1.Wall_Tdelay

        T2.SHIFTS_REG = T1.SHIFTS_REG
        T2.SHIFTS_SAT = T1.SHIFTS_SAT
        T2.SHIFTS_SUN = T1.SHIFTS_SUN
        T2.SAT_WORK = T1.SAT_WORK
        T2.SUN_WORK = T1.SUN_WORK
        T2.OVER_REG = T1.OVER_REG
        T2.OVER_REG_USE = T1.OVER_REG_USE
        T2.OVER_SAT = T1.OVER_SAT
        T2.OVER_SAT_USE = T1.OVER_SAT_USE
        T2.OVER_SUN = T1.OVER_SUN
        T2.OVER_SUN_USE = T1.OVER_SUN_USE
        i = T1.Crews.GetUpperBound(0)
        ' ReDim without Preserve empties T2's crew groups, so the Preserve calls below start from
        ' fresh arrays sized to T1.
        ReDim T2.Crews(i)
        For a = 0 To i
            Dim M1 As Integer = T1.Crews(a).SubCrews.GetUpperBound(0)

            ReDim Preserve T2.Crews(a).SubCrews(M1)
            T2.Crews(a).UseEFF = T1.Crews(a).UseEFF
            T2.Crews(a).EF0 = T1.Crews(a).EF0
            T2.Crews(a).EF1 = T1.Crews(a).EF1
            For j = 0 To M1
                Dim M As Integer = T1.Crews(a).SubCrews(j).Crews.GetUpperBound(0)
                ReDim Preserve T2.Crews(a).SubCrews(j).Crews(M)
                ReDim Preserve T2.Crews(a).SubCrews(j).Ncrews(M)
            Next j
        Next a
        ' A failure on one element is shown in a message box and copying carries on with the next
        ' element. Any failure outside that inner block is swallowed by the outer catch, leaving
        ' T2 partly copied.
        Try
            For a = 0 To i
                Dim M1 As Integer = T2.Crews(a).SubCrews.GetUpperBound(0)
                For j = 0 To M1
                    Dim M As Integer = T2.Crews(a).SubCrews(j).Crews.GetUpperBound(0)
                    For k = 0 To M
                        Try
                            T2.Crews(a).SubCrews(j).Ncrews(k) = T1.Crews(a).SubCrews(j).Ncrews(k)

                            T2.Crews(a).SubCrews(j).Crews(k) = T1.Crews(a).SubCrews(j).Crews(k)
                        Catch ex As Exception
                            MsgBox(ex.ToString)
                        End Try
                    Next k
                Next j
            Next a
        Catch EX As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Loads crew rows from the file at FileLocation2 into DT and binds DT to DGR. The file is read
    ''' into one string with CrLf line ends while i counts its lines. After the header, the loop
    ''' runs to i - 2, so a file with one header and five crew lines gives four calls to
    ''' Crew_From_String.
    ''' </summary>
    Public Sub Open_Default_ExcavationCrews(ByRef DT As DataTable, ByRef DGR As DataGrid, ByVal FileLocation2 As String, ByRef tempCUR As MOD_COST.Currency, ByRef MyI As Integer)
        Dim s As String = FileLocation2
        Dim Content As String
        Dim S1 As String
        Dim i As Integer
        Dim N As Integer

        DT.BeginLoadData()
        ' Clearing first means each call replaces the table's rows instead of appending to them.
        DT.Rows.Clear()
        Try
            Dim FF As Integer = 1
            Try
                ' File channel 1 is fixed. If opening fails, the channel is closed and the open is
                ' tried once more; a second failure leaves the procedure through the rethrow
                ' below.
                FileSystem.FileOpen(FF, s, OpenMode.Input)
            Catch ex As Exception
                FileSystem.FileClose(FF)
                FileSystem.FileOpen(FF, s, OpenMode.Input)
            End Try
            Do Until EOF(FF)
                S1 = LineInput(FF)
                i += 1
                Content += S1 & vbCrLf
            Loop
            FileSystem.FileClose(FF)
            Smart_DecimalStringReplace(Content, ".")
            N = Content.Length
        Catch ex As Exception
            Throw
        End Try

        Const tipo As String = "COST.CST"
        Dim vari As String = Content
        Dim CUR As MOD_COST.Currency
        Dim j As Integer = 0
        ' A failed read is rethrown above, so Content holds the file text here. The header line
        ' holds seven fields: the first two go into the local CUR, the third must be an integer,
        ' and the last ends on CrLf.
        Dim i1 As Integer = vari.IndexOf(ControlChars.Tab, j)
        Dim temp As String = vari.Substring(j, i1 - j)
        CUR.DES = temp
        j = j + temp.Length + 1

        i1 = vari.IndexOf(ControlChars.Tab, j)
        temp = vari.Substring(j, i1 - j)
        CUR.CONV = temp
        j = j + temp.Length + 1

        i1 = vari.IndexOf(ControlChars.Tab, j)
        temp = vari.Substring(j, i1 - j)
        Dim value1 As Integer = CInt(temp)
        j = j + temp.Length + 1

        i1 = vari.IndexOf(ControlChars.Tab, j)
        temp = vari.Substring(j, i1 - j)
        j = j + temp.Length + 1

        i1 = vari.IndexOf(ControlChars.Tab, j)
        temp = vari.Substring(j, i1 - j)

        j = j + temp.Length + 1
        i1 = vari.IndexOf(ControlChars.Tab, j)
        temp = vari.Substring(j, i1 - j)
        j = j + temp.Length + 1

        i1 = vari.IndexOf(ControlChars.CrLf, j)
        temp = vari.Substring(j, i1 - j)
        j = j + temp.Length + 2
        Dim CI As Integer
        Dim tempC As Crew
        Dim SV As String

        ' Each crew is parsed from vari at offset j with a tab separator. When MyI is 2, its units
        ' go through MODIFY_DatabaseCREW_UNITS with DEEP_COST(0) before the row is added.
        For CI = 1 To i - 2
            SV = ControlChars.Tab
            Crew_From_String(vari, j, tempC, SV)
            If MyI = 2 Then MODIFY_DatabaseCREW_UNITS(tempC, DEEP_COST(0), MyI)
            Crews_ADD_WorkRow(DT, tempC)
        Next CI

        ' The grid is bound only after every row is in place; AcceptChanges then marks all rows
        ' unchanged before EndLoadData ends the bulk load.
        DGR.DataSource = DT
        DT.AcceptChanges()
        DT.EndLoadData()

    End Sub

    ''' <summary>
    ''' Appends one row for C, with columns 0 to 6 holding ID, Name, DES, UN, MAT, INST and PROD.
    ''' Each column is set in its own Try, so a value the column rejects becomes a blank string in
    ''' the first four columns or 0 in the last three, and the row is still added. AcceptChanges
    ''' after each add leaves the new row in the unchanged state.
    ''' </summary>
    Public Sub Crews_ADD_WorkRow(ByRef DT As DataTable, ByRef C As Crew)
        Dim Row1 As DataRow = DT.NewRow()
        Try
            Row1(0) = C.ID
        Catch Ex As Exception
            Row1(0) = " "
        End Try

        Try
            Row1(1) = C.Name
        Catch Ex As Exception
            Row1(1) = " "
        End Try

        Try
            Row1(2) = C.DES
        Catch Ex As Exception
            Row1(2) = " "
        End Try

        Try
            Row1(3) = C.UN
        Catch Ex As Exception
            Row1(3) = " "
        End Try

        Try
            Row1(4) = C.MAT
        Catch Ex As Exception
            Row1(4) = 0
        End Try
        Try
            Row1(5) = C.INST
        Catch Ex As Exception
            Row1(5) = 0
        End Try

        Try
            Row1(6) = C.PROD
        Catch Ex As Exception
            Row1(6) = 0
        End Try

        DT.Rows.Add(Row1)
        DT.AcceptChanges()

    End Sub
    ''' <summary>
    ''' Loads crews the same way as Open_Default_ExcavationCrews, except that the crew loop runs to
    ''' i - 1, so one header and five crew lines give five calls to Crew_From_String. Here
    ''' EndLoadData runs before AcceptChanges.
    ''' </summary>
    Public Sub Open_Default_Crew(ByRef DT As DataTable, ByRef DGR As DataGrid, ByVal FileLocation2 As String, ByRef tempCUR As MOD_COST.Currency, ByRef MyI As Integer)
        Dim s As String = FileLocation2
        Dim Content As String
        Dim S1 As String
        Dim i As Integer
        Dim N As Integer


        DT.BeginLoadData()
        DT.Rows.Clear()

        Try
            Dim FF As Integer = 1
            Try

                FileSystem.FileOpen(FF, s, OpenMode.Input)
            Catch ex As Exception

                FileSystem.FileClose(FF)
                FileSystem.FileOpen(FF, s, OpenMode.Input)
            End Try

            Do Until EOF(FF)
                S1 = LineInput(FF)
                i += 1
                Content += S1 & vbCrLf
            Loop
            FileSystem.FileClose(FF)
            Smart_DecimalStringReplace(Content, ".")
            N = Content.Length
        Catch ex As Exception
            Throw
        End Try



        Const tipo As String = "COST.CST"


        Dim vari As String = Content
        Dim CUR As MOD_COST.Currency

        Dim j As Integer = 0
        ' The header is read as seven fields, and each field's length plus one moves j past its
        ' tab. The third field goes through CInt, so a non-integer there throws before any crew is
        ' read.
        Dim i1 As Integer = vari.IndexOf(ControlChars.Tab, j)
        Dim temp As String = vari.Substring(j, i1 - j)
        CUR.DES = temp
        j = j + temp.Length + 1

        i1 = vari.IndexOf(ControlChars.Tab, j)
        temp = vari.Substring(j, i1 - j)
        CUR.CONV = temp
        j = j + temp.Length + 1

        i1 = vari.IndexOf(ControlChars.Tab, j)
        temp = vari.Substring(j, i1 - j)
        Dim value1 As Integer = CInt(temp)
        j = j + temp.Length + 1

        i1 = vari.IndexOf(ControlChars.Tab, j)
        temp = vari.Substring(j, i1 - j)

        j = j + temp.Length + 1
        i1 = vari.IndexOf(ControlChars.Tab, j)
        temp = vari.Substring(j, i1 - j)
        j = j + temp.Length + 1

        i1 = vari.IndexOf(ControlChars.Tab, j)
        temp = vari.Substring(j, i1 - j)
        j = j + temp.Length + 1

        i1 = vari.IndexOf(ControlChars.CrLf, j)
        temp = vari.Substring(j, i1 - j)
        ' Adding two steps over the header's CrLf and puts j on the first crew line.
        j = j + temp.Length + 2
        Dim CI As Integer
        Dim tempC As Crew
        Dim SV As String
        ' The loop reads one crew per remaining line, parsing each with a tab separator and
        ' converting its units for MyI = 2 before its row is added.
        For CI = 1 To i - 1
            SV = ControlChars.Tab
            Crew_From_String(vari, j, tempC, SV)
            If MyI = 2 Then MODIFY_DatabaseCREW_UNITS(tempC, DEEP_COST(0), MyI)
            Crews_ADD_WorkRow(DT, tempC)
        Next CI

        DGR.DataSource = DT
        DT.EndLoadData()
        DT.AcceptChanges()

    End Sub
End Module
