' Rebuilds one design section, along with the module-wide soils, borings, tiebacks, slabs, struts,
' reports, cost, building and soil-code tables, from a delimited text stream. It reads fixed
' blocks in a fixed order and gates later blocks on the file version MyVER. The cursor n walks
' InputText: each field is taken by GetTextToChar up to a line break or the divider, then n is
' pushed past the field and its delimiter, while record readers such as StringToWall or
' StringToStage take n and return the next position. Because n is ByRef, the caller gets back the
' cursor just after the blocks this version holds. Before and after reading, many globals and
' display settings are set to fixed defaults. Most optional blocks sit in Try blocks that swallow
' errors, fall back to defaults or show a message box and carry on.
Imports System.Math
Imports System.Xml.Serialization

Partial Module MOD_DesignSections

    ''' <summary>
    ''' DS is filled in place and n comes back pointing past the last block read. A field ending at
    ''' vbCrLf moves the cursor by its length plus 2, and a field ending at DIVchar moves it by its
    ''' length plus 1.
    ''' </summary>
    Public Sub StringToDesignSectionFromVersions7(ByRef DS As DesignSection, ByRef InputText As String, ByRef CharsInFile1 As String, ByRef MyVER As Double, ByRef n As Integer, ByRef DIVchar As String)
        Dim i1, i2 As Integer
        Dim k, j As Integer
        Dim TempString As String
        Dim DEEP_UNITS As Integer
        Dim Error1 As Exception
        ' Shared analysis options, Ka/Kp methods and the imported CPT logs are set to fixed values
        ' before anything is read, so the blocks below start from a known state.
        CPTlogs = Nothing
        DS.UpdateBitmapsNow = True
        DS.OptionNoTension = False
        ThrustModeAuto = False
        ThrustUserMode = False
        Use_GlobalKaKpMethod = False
        Global_KaMethod = GlobalEnumMethod.Rankine_EarthPressure
        Global_KpMethod = GlobalEnumMethod.Rankine_EarthPressure
        Show_SoilTestData = False
        EnableWallFrictionAdjust = True
        EnableSlopeAngleAdjust = True
        EnableEqKpChanges = True
        DS.Name = "Design Section"
        ' The three steel code lines come first. The cursor moves by the length of the value after
        ' ToString, so the stored text must match that form exactly; a 5-character line moves n by
        ' 7.
        DS.MySteelCode = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
        TempString = DS.MySteelCode.ToString
        n = n + TempString.Length + 2
        DS.MySupportSteelCodeALL = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
        TempString = DS.MySupportSteelCodeALL.ToString
        n = n + TempString.Length + 2
        DS.MySupportSteelCodeULT = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
        TempString = DS.MySupportSteelCodeULT.ToString
        n = n + TempString.Length + 2
        '###################################################################
        '
        ' VERSION3 changes
        '
        ' 1) Project info is moved to cover all sections in project: 
        '    Save the project info in a variable called projinfo
        '    after import, copy to ds.info and geninfo
        '

        n = StringToProjectInfo(InputText, n, DS.ProjectInfo, DIVchar)

        ' The project info just read is shared as DS.MyInfo and as the global GeneralInfo, and its
        ' UnitSystem picks the plot grid below.
        DS.MyInfo = DS.ProjectInfo
        GeneralInfo = DS.MyInfo
        DEEP_UNITS = DS.MyInfo.UnitSystem

        ' Unit system 1 gives a feet grid with major lines every 10 and minor lines every 2.5;
        ' unit system 2 gives a metre grid of 3 and 1. Any other value leaves the grid as it was.
        Select Case DEEP_UNITS
            Case 1
                DS.GlobalXY.MajorGridX = 10
                DS.GlobalXY.MinorGridX = 2.5
                DS.GlobalXY.MajorGridY = 10
                DS.GlobalXY.MinorGridY = 2.5
                DS.GlobalXY.Xtitle = "X (ft)"
                DS.GlobalXY.Ytitle = "Z (ft)"
            Case 2
                DS.GlobalXY.MajorGridX = 3
                DS.GlobalXY.MinorGridX = 1
                DS.GlobalXY.MajorGridY = 3
                DS.GlobalXY.MinorGridY = 1
                DS.GlobalXY.Xtitle = "X (m)"
                DS.GlobalXY.Ytitle = "Z (m)"
        End Select

        ' Recheck_Stages works on the stages DS already holds, because this text's stages are read
        ' further down. Any failure here is ignored, and SetDefaultGlobal still runs on the plot
        ' extents.
        Try
            DS.ProjectInfo = DS.MyInfo
            Recheck_Stages(DS.Stages, DS.MyWall, DS.ProjectInfo, DS)
            DS.GlobalXY.Xmin = DS.MyInfo.Left
            DS.GlobalXY.Xmax = DS.MyInfo.Right
            DS.GlobalXY.Ymax = DS.MyInfo.Top
            DS.GlobalXY.Ymin = DS.MyInfo.Bottom
        Catch Error1
        End Try
        SetDefaultGlobal(DS.GlobalXY, DS.MyInfo)


        ' Styles for the two surface entries and the layer line are set here and set again near
        ' the end with some different values; entry 0 gets mark style 5 here and 4 later.
        ReDim Preserve DS.SurfaceSettings(1)
        DS.SurfaceSettings(0).MyPen = New Pen(Color.Black, 2)
        DS.SurfaceSettings(0).BackColor = Color.White
        DS.SurfaceSettings(0).ForeColor = Color.Black
        DS.SurfaceSettings(0).MarkSize = 5
        DS.SurfaceSettings(0).UseBackColor = True
        DS.SurfaceSettings(0).MarkStyle = 5
        DS.SurfaceSettings(1).BackColor = Color.White
        DS.SurfaceSettings(1).ForeColor = Color.Magenta
        DS.SurfaceSettings(1).MarkSize = 0
        DS.SurfaceSettings(1).UseBackColor = False
        DS.SurfaceSettings(1).MarkStyle = 0
        DS.SurfaceSettings(1).UseLine = True
        DS.SurfaceSettings(1).MyPen = New Pen(DS.SurfaceSettings(1).ForeColor, 4)


        ReDim Preserve DS.LayerLineSettings(0)
        DS.LayerLineSettings(0).MyPen = New Pen(Color.LightGray, 1)
        DS.LayerLineSettings(0).MyPen.DashStyle = Drawing2D.DashStyle.Dash
        DS.LayerLineSettings(0).BackColor = Color.White
        DS.LayerLineSettings(0).ForeColor = Color.Black
        DS.LayerLineSettings(0).MarkSize = 5
        DS.LayerLineSettings(0).UseBackColor = True
        DS.LayerLineSettings(0).MarkStyle = 5

        ' Each list block starts with an upper bound, not a count: a stored 2 gives three records,
        ' indices 0 to 2. StringToWall is passed the upper bound of the stages DS holds before
        ' this text's stages are read.
        i2 = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
        TempString = i2.ToString
        n = n + TempString.Length + 2
        ReDim Preserve DS.MyWall(i2)
        For i1 = 0 To i2
            n = StringToWall(InputText, n, DS.MyWall(i1), MyVER, DIVchar, DS.Stages.GetUpperBound(0))
        Next i1
        '---------reading the soil data
        i2 = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
        ' Nsoils keeps the upper bound as read, so three soils leave it at 2.
        Nsoils = i2
        TempString = i2.ToString
        n = n + TempString.Length + 2
        ReDim Preserve Soils(i2)
        For i1 = 0 To i2
            n = StringToSoil(InputText, n, Soils(i1), DIVchar, MyVER)
        Next
        ' From version 6.13, one line holds two flags split by DIVchar: the auto Kp flag, then the
        ' Rankine/Caquot choice. Each goes both to DS and to its matching global.
        If MyVER >= 6.13 Then
            TempString = GetTextToChar(InputText, n, CharsInFile1, DIVchar, True)
            Auto_SoilKP = CBool(TempString)
            DS.Auto_SoilKp = CBool(TempString)
            n = n + TempString.Length + 1

            TempString = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
            DS.Auto_SoilKp_Caquot = CBool(TempString) ' choose between Rankine or Caquot Ka/Kp
            Auto_SoilKP_Caquot = CBool(TempString) ' choose between Rankine or Caquot Ka/Kp
            n = n + TempString.Length + 2
        End If
        '*****************
        ' reading the borings data
        i2 = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
        ' Borings fill from index 1, so index 0 of the resized array is not filled by this loop,
        ' and an upper bound of 0 reads none. BoringIndex is set to 1, the first filled slot.
        Nborings = i2
        TempString = i2.ToString
        n = n + TempString.Length + 2
        ReDim Preserve Borings(i2)
        For i1 = 1 To i2
            n = StringToBoring(InputText, n, Borings(i1), DIVchar)
        Next
        DS.BoringIndex = 1

        '----------reading the tieback data
        i2 = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
        TempString = i2.ToString
        n = n + TempString.Length + 2
        ' A negative bound such as -1 means no tiebacks and clears the global list. For slabs,
        ' struts and water, a negative bound leaves the previous arrays untouched.
        If i2 >= 0 Then
            ReDim Preserve Tiebacks(i2)
            For i1 = 0 To i2
                n = StringToTieback(InputText, n, Tiebacks(i1), DIVchar, MyVER)
            Next
        Else
            Try : Tiebacks = Nothing : Catch Error1 : End Try
        End If
        '-------------
        'slabs
        i2 = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
        TempString = i2.ToString
        n = n + TempString.Length + 2
        If i2 >= 0 Then
            ReDim Preserve Slabs(i2)
            For i1 = 0 To i2
                n = StringToSlab(InputText, n, Slabs(i1), DIVchar, MyVER)
            Next
        End If
        '--------------
        Try
            ' Rebar tables are rebuilt for the unit system just read. Errors are ignored so
            ' reading carries on.
            SetUpUSrebars(DS.ProjectInfo.UnitSystem)
            SetUpMETRICrebars(Rebars, DS.ProjectInfo.UnitSystem)
        Catch Error1
        End Try

        '----------reading the struts
        i2 = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
        TempString = i2.ToString
        n = n + TempString.Length + 2
        If i2 >= 0 Then
            ReDim Preserve Struts(i2)
            For i1 = 0 To i2
                n = StringToStrut(InputText, n, Struts(i1), DIVchar, MyVER)
            Next
        End If
        '----------reading the water data
        i2 = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
        TempString = i2.ToString
        n = n + TempString.Length + 2
        If i2 >= 0 Then
            ReDim Preserve DS.Water(i2)
            For i1 = 0 To i2
                n = StringToWater(InputText, n, DS.Water(i1), DIVchar, MyVER)
            Next
        End If
        '----------reading the supports
        i2 = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
        TempString = i2.ToString
        n = n + TempString.Length + 2
        If i2 >= 0 Then
            ReDim Preserve DS.Supports(i2)
            For i1 = 0 To i2
                ' ReDim Preserve keeps existing support entries, so the end wall index is reset to
                ' -1 before each one is read rather than keeping a value from an earlier load.
                DS.Supports(i1).WallIndexEnd = -1
                n = StringToSupport(InputText, n, DS.Supports(i1), DIVchar, MyVER)
            Next
        Else
            Try : DS.Supports = Nothing : Catch Error1 : End Try
        End If


        '----------reading the stages
        i2 = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
        TempString = i2.ToString
        n = n + TempString.Length + 2
        If i2 >= 0 Then
            ReDim Preserve DS.Stages(i2)
            For i1 = 0 To i2
                n = StringToStage(InputText, n, DS.Stages(i1), MyVER, DIVchar, DS)
                ' Files older than version 6 get UndrainedAnalysis set to 1 on every stage after
                ' it is read. Nstages holds the upper bound, like Nsoils.
                If MyVER < 6 Then DS.Stages(i1).UndrainedAnalysis = 1
            Next
            DS.Nstages = i2
        End If
        ' Version 6.01 adds a right-wall flag. When True, a second stage list follows for StagesR;
        ' when False, StagesR is cleared. Older files leave StagesR as it was.
        If (MyVER >= 6.01) Then
            TempString = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
            DS.UseRightWall = CBool(TempString)
            n = n + TempString.Length + 2
            If DS.UseRightWall = True Then
                '----------reading the stages
                i2 = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
                TempString = i2.ToString
                n = n + TempString.Length + 2
                If i2 >= 0 Then
                    ReDim Preserve DS.StagesR(i2)
                    For i1 = 0 To i2
                        n = StringToStage(InputText, n, DS.StagesR(i1), MyVER, DIVchar, DS)
                    Next
                End If
            Else
                Try : DS.StagesR = Nothing : Catch Error1 : End Try
            End If
        End If

        '----------reading the surcharges
        i2 = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
        TempString = i2.ToString
        n = n + TempString.Length + 2
        If i2 >= 0 Then
            ReDim Preserve DS.Surcharges(i2)
            For i1 = 0 To i2
                n = StringToSurcharge(InputText, n, DS.Surcharges(i1), DIVchar, MyVER)
            Next
        Else
            Try : DS.Surcharges = Nothing : Catch Error1 : End Try
        End If
        '----------reading the line loads
        i2 = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
        TempString = i2.ToString
        n = n + TempString.Length + 2
        If i2 >= 0 Then
            ReDim Preserve DS.LineLoads(i2)
            For i1 = 0 To i2
                n = StringToLineLoad(InputText, n, DS.LineLoads(i1), DIVchar, MyVER)
            Next
        Else
            Try : DS.LineLoads = Nothing : Catch Error1 : End Try
        End If

        '--------reading the report info
        Try
            ' The whole report block sits in one Try. Any failure, including a count CInt cannot
            ' convert, replaces the reports with defaults, and n keeps the position it reached
            ' before the failure.
            TempString = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
            i2 = CInt(TempString)
            n = n + TempString.Length + 2
            If i2 >= 0 Then
                ReDim Preserve MyReports(i2)
                For i1 = 0 To i2
                    n = String_ToPrintReport(MyReports(i1), n, InputText, DIVchar)
                Next
            End If
        Catch Error1
            SetDefaultPrintReports(MyReports)
        End Try
        '--------------------------------
        ' new slope stability input
        If MyVER >= 2 Then
            ' Version 2 adds one slope-stability flag per stage, written into DS.Stages by index,
            ' so the stored upper bound must not exceed the stage upper bound. SlopeSR is
            ' redimensioned without Preserve, so earlier search entries are dropped.
            TempString = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
            i2 = CInt(TempString)
            n = n + TempString.Length + 2
            For i1 = 0 To i2
                TempString = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
                DS.Stages(i1).AnalyzeSlopeStability = CBool(TempString)
                n = n + TempString.Length + 2
            Next
            TempString = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
            i2 = CInt(TempString)
            n = n + TempString.Length + 2
            ReDim DS.SlopeSR(i2)

            For i1 = 0 To i2
                n = String_ToSlopeSearch(DS.SlopeSR(i1), InputText, n, MyVER, DIVchar)
            Next
        End If
        ' print detail for slope stability
        If MyVER >= 2 Then
            ' Slope detail levels are written into MyReports by index, which needs MyReports to
            ' have at least that many entries, whether read above or set by defaults.
            TempString = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
            i2 = CInt(TempString)
            n = n + TempString.Length + 2
            If i2 >= 0 Then
                For i1 = 0 To i2
                    TempString = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
                    MyReports(i1).PrintSlopeDetail = CInt(TempString)
                    n = n + TempString.Length + 2
                Next
            End If
        End If
        '----------------
        ' new force redesign messages
        If MyVER >= 3 Then
            ' The redesign flags advance n by the length of their Boolean ToString, so the stored
            ' text must read True or False: True moves n by 6 and False by 7.
            DS.Auto_Redesign_Supports = CBool(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
            TempString = DS.Auto_Redesign_Supports.ToString
            n = n + TempString.Length + 2
            DS.Auto_Redesign_Wall = CBool(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
            TempString = DS.Auto_Redesign_Wall.ToString
            n = n + TempString.Length + 2
            i2 = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
            TempString = i2.ToString
            n = n + TempString.Length + 2
            ReDim Preserve DS.DEEP_RED(i2)
            For i1 = 0 To i2
                n = StringToRedesign(InputText, n, DS.DEEP_RED(i1), DIVchar, MyVER)
            Next
        End If
        ' Footings need version 4 or later, while the cost blocks below need a version strictly
        ' greater than 4, so a 4.0 file has footings but no cost data.
        If MyVER >= 4 Then
            ' reading footings
            i2 = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
            TempString = i2.ToString
            n = n + TempString.Length + 2
            If i2 >= 0 Then
                ReDim Preserve Footings(i2)
                For i1 = 0 To i2
                    n = StringToFooting(InputText, Footings(i1), n, MyVER, DIVchar)
                Next
            Else
                Try : Footings = Nothing : Catch Error1 : End Try
            End If
        End If
        ' Errors in the cost option and general cost readers are shown in a message box, and
        ' reading continues from whatever position n then holds.
        If MyVER > 4 Then
            Try ' Updated deep cost
                String_To_Deep_Cost_Options(MyVER, InputText, DEEP_COST(0), n, DIVchar)
            Catch ERROR_CATCH As Exception
                MsgBox(ERROR_CATCH.ToString, , "DEEP: OPENING ERROR GENERAL COST OPTIONS DATA")
            End Try
        End If
        Try ' Updated deep cost
            If MyVER > 4 Then _
            GeneneralCost_From_String(DEEP_COST(0), InputText, n, DEEP_COST(0).CUR, DS.ProjectInfo.UnitSystem, DIVchar)
        Catch ERROR_CATCH As Exception
            MsgBox(ERROR_CATCH.ToString, , "DEEP: OPENING ERROR GENERAL COST DATA")
        End Try

        ' Besides the stage dates, files before 4.1 also get default expenses, and the expense
        ' block below is read only for versions above 4.
        If MyVER < 4.1 Then ' must set all dates to empty (initial version had dates)
            Set_Default_Dates(DS.Stages, DS)
            SetDefaultExpenses()
        End If

        ' Reading Expense data track data ***
        Try
            If MyVER > 4 Then
                StringToGeneralExpenses(Expenses, InputText, n, DIVchar)
            End If
        Catch ERROR_CATCH As Exception
            MsgBox(ERROR_CATCH.ToString, , "DEEP: ERROR READING EXPENSE TRACK DATA")
        End Try
        ' Reading Structural Team
        Try
            If MyVER >= 4.2 Then
                TEAM_From_String(InputText, n, TEAM, DIVchar)
            End If
        Catch ERROR_CATCH As Exception
            MsgBox(ERROR_CATCH.ToString, , "DEEP: ERROR READING CONSTRUCTION TEAM DATA")
        End Try

        '--------- READING BUILDINGS
        Try
            If MyVER >= 5.13 Then
                i2 = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
                TempString = i2.ToString
                n = n + TempString.Length + 2
                If i2 >= 0 Then
                    ReDim Buildings(i2)
                    For i1 = 0 To i2
                        ' Buildings are redimensioned without Preserve, and each is read against
                        ' the project info. BuildingUsed becomes a building-by-stage table of
                        ' True; a building bound of 1 and a stage bound of 3 give a 2-by-4 table.
                        String_ToBuilding(InputText, n, Buildings(i1), DS.ProjectInfo, MyVER, DIVchar)
                    Next
                    ReDim DS.BuildingUsed(i2, DS.Stages.GetUpperBound(0))
                    For i1 = 0 To i2
                        For j = 0 To DS.Stages.GetUpperBound(0)
                            DS.BuildingUsed(i1, j) = True
                        Next
                    Next
                Else
                    Buildings = Nothing
                    DS.BuildingUsed = Nothing
                End If
            End If
        Catch ERROR_CATCH As Exception
            ' The message appears only when i2 holds a non-negative value at the time of failure,
            ' so an error after a negative bound passes silently.
            If i2 >= 0 Then MsgBox(ERROR_CATCH.ToString, , "DEEP: ERROR OPENING BUILDING DATA")
        End Try
        '-- reading prescribed loads
        Try
            ' Prescribed loads are cleared both for a negative bound and on any read error, so a
            ' partial list is not kept.
            If MyVER >= 6.0 Then
                i2 = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
                TempString = i2.ToString
                n = n + TempString.Length + 2
                If i2 >= 0 Then
                    ReDim Preserve DS.PrescribedLoads(i2)
                    For i1 = 0 To i2
                        StringToPrescribedLoad(InputText, n, DS.PrescribedLoads(i1), DIVchar)
                    Next
                Else
                    DS.PrescribedLoads = Nothing
                End If
            End If

        Catch ERROR_CATCH As Exception
            DS.PrescribedLoads = Nothing
        End Try
        If MyVER >= 6.15 Then
            Try
                i2 = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
                TempString = i2.ToString
                n = n + TempString.Length + 2
                ' A negative count clears the soil changes and throws only to skip the loop. The
                ' Catch below absorbs it, and any failure leaves no partial list.
                If i2 < 0 Then
                    DS.Soil_Changes = Nothing
                    Throw New Exception
                End If

                ReDim Preserve DS.Soil_Changes(i2)
                For i1 = 0 To i2
                    String_ToSoilChange(DS.Soil_Changes(i1), InputText, n, DIVchar, MyVER)
                Next
            Catch ERROR_CATCH As Exception
                DS.Soil_Changes = Nothing
            End Try
        End If
        Try
            ' StringToStatistics returns the next position. If it throws, n stays where it was and
            ' reading goes on.
            n = StringToStatistics(InputText, n, DIVchar, MyVER, DS.STAT_Use, DS.STAT_nITER, DS.STAT_Confidence, DS.STAT_AutoSTRconfidence)
        Catch ERROR_CATCH As Exception
        End Try
        Try
            If MyVER >= 7.1 Then
                StringToSoilCodes(InputText, n, UserSoilCodes, DIVchar, MyVER)
            Else
                Reset_SoilCode(UserSoilCodes)
            End If
        Catch ERROR_CATCH As Exception
        End Try
        Try
            ' Soil codes are read from version 7.1 on and reset for older files. This check also
            ' catches exactly 7.1, cutting UserSoilCodes down to index 0, so of three codes read
            ' from a 7.1 file only the first is kept.
            If MyVER <= 7.1 Then
                ReDim Preserve UserSoilCodes(0)
            End If
        Catch
        End Try

        ' From here on, display styles, links, load-combination and concrete code choices are set
        ' to fixed values regardless of what was read, and the section is marked as not
        ' calculated.
        ReDim Preserve DS.SurfaceSettings(1)
        DS.SurfaceSettings(0).BackColor = Color.White
        DS.SurfaceSettings(0).ForeColor = Color.Black
        DS.SurfaceSettings(0).MarkSize = 5
        DS.SurfaceSettings(0).MarkStyle = 4
        DS.SurfaceSettings(0).UseBackColor = True
        DS.IsCalculated = False

        DS.SurfaceSettings(1).BackColor = Color.White
        DS.SurfaceSettings(1).ForeColor = Color.Magenta
        DS.SurfaceSettings(1).MarkSize = 0
        DS.SurfaceSettings(1).UseBackColor = False
        DS.SurfaceSettings(1).MarkStyle = 0
        DS.SurfaceSettings(1).UseLine = True
        ' Pen is disposable, so the old pens are disposed before being replaced, releasing their
        ' drawing resources.
        If DS.SurfaceSettings(1).MyPen IsNot Nothing Then DS.SurfaceSettings(1).MyPen.Dispose()
        DS.SurfaceSettings(1).MyPen = New Pen(DS.SurfaceSettings(1).ForeColor, 4)

        ReDim Preserve DS.WaterSettings(0)
        DS.WaterSettings(0).MyPen = New Pen(Color.Blue, 2)
        DS.WaterSettings(0).BackColor = Color.White
        DS.WaterSettings(0).ForeColor = Color.Black
        DS.WaterSettings(0).MarkSize = 5
        DS.WaterSettings(0).UseBackColor = True
        DS.WaterSettings(0).MarkStyle = 5

        ReDim Preserve DS.LayerLineSettings(0)
        If DS.LayerLineSettings(0).MyPen IsNot Nothing Then DS.LayerLineSettings(0).MyPen.Dispose()
        DS.LayerLineSettings(0).MyPen = New Pen(Color.LightGray, 1)
        DS.LayerLineSettings(0).MyPen.DashStyle = Drawing2D.DashStyle.Dash
        DS.LayerLineSettings(0).BackColor = Color.White
        DS.LayerLineSettings(0).ForeColor = Color.Black
        DS.LayerLineSettings(0).MarkSize = 5
        DS.LayerLineSettings(0).UseBackColor = True
        DS.LayerLineSettings(0).MarkStyle = 5
        ' Left stacking type is -1 and right is 1. A LinkIndex and LoadCombinationIndex of -1 go
        ' with the link and load-combination switches being off.
        DS.StackDiagramsTypeL = -1
        DS.StackDiagramsTypeR = 1
        DS.LinkToDesignSection = False
        DS.LinkIndex = -1
        DS.ConcCodeIndex = 0
        ' Both support concrete codes follow the section's concrete code index, which has just
        ' been reset to 0.
        DS.MySupportConcCodeALL = DS.ConcCodeIndex
        DS.MySupportConcCodeULT = DS.ConcCodeIndex
        DS.UseLoadCombination = False
        DS.LoadCombinationIndex = -1
        DS.Auto_SoikKo_Paratie = False
        DS.DoNotPerformStructuralDesign = False
        DS.ExamineHighSeismicReinfRequire = False
        Try
            LoadCombinations = Nothing
        Catch
        End Try

        Try
            SetDefaultWales(WaleSections)
        Catch Error1
        End Try

        '---------------
        Try
            ' Each default-setting call sits in its own Try, so one failure does not stop the
            ' calls after it.
            SetDefault3D(DS)
        Catch Error1
        End Try
        Try
            Reset_PileSettings(DS.ProjectInfo.UnitSystem)
        Catch Error1
        End Try
        Try
            UniformAreaSurcharges = Nothing
        Catch Error1
        End Try
        Try
            SurchargeGrids = Nothing
        Catch Error1
        End Try
        Try
            PointLoads = Nothing
        Catch Error1
        End Try
        Try
            Vehicles = Nothing
        Catch Error1
        End Try

        ' Every wall gets one IsActive flag per stage, all True, sized from the final stage upper
        ' bound; k = 3 gives four flags per wall.
        k = DS.Stages.GetUpperBound(0)
        For i2 = 0 To DS.MyWall.GetUpperBound(0)
            ReDim DS.MyWall(i2).IsActive(k)
            For i1 = 0 To k
                DS.MyWall(i2).IsActive(i1) = True
            Next
        Next

        ' For files before 8.079, every entry in the global DesignSections, not only DS, has its
        ' wall index arrays resized to its wall upper bound. The wall and gravity-wall section
        ' lists are then cleared and rebuilt from them. The outer loop is outside any Try, so
        ' DesignSections must not be Nothing here.
        If MyVER < 8.079 Then
            For i2 = 0 To DesignSections.GetUpperBound(0)
                k = DesignSections(i2).MyWall.GetUpperBound(0)
                ReDim Preserve DesignSections(i2).MyWallIndex(k)
                ReDim Preserve DesignSections(i2).MyRT_WallIndex(k)
                ReDim Preserve DesignSections(i2).UseRT_Wall(k)
            Next
            Try : WallSections = Nothing : Catch Error1 : End Try
            Try : RT_WallSections = Nothing : Catch Error1 : End Try
            Try : DesignSections_WallsToWallSections(DesignSections, WallSections, RT_WallSections) : Catch Error1 : End Try
            ' The loop is skipped when RT_WallSections is Nothing, because it is outside any Try. The
            ' names become "Gravity wall 0", "Gravity wall 1" and so on.
            If RT_WallSections IsNot Nothing Then
                For i1 = 0 To RT_WallSections.GetUpperBound(0)
                    RT_WallSections(i1).Name = "Gravity wall " & i1
                Next
            End If
        Else
            ' do nothing
        End If

        '-------
        EnableWallFrictionAdjust = True
        EnableSlopeAngleAdjust = True
        Try
            ' Timber lagging, concrete lagging and helical anchor defaults take their unit
            ' settings from GeneralInfo, which was set from this file's project info near the top.
            SetDefaultTimberLagging(TimberLaggingSections, GeneralInfo)
        Catch Error1
        End Try
        Try
            SetDefaultConcreteLagging(ConcreteLaggingSections, GeneralInfo)
        Catch Error1
        End Try

        Try
            SetDefaultConcreteCodes()
        Catch Error1
        End Try

        Try
            FRM_Reports.defaultTemplate.defaultTemplate()
        Catch Error1
        End Try
        '
        ' helical anchors
        '
        Try
            SetDefault_HelicalAnchors(HelicalAnchors, GeneralInfo.UnitSystem)
        Catch Error1
        End Try
        '
        ' reset imported cpt logs
        '
        Try
            ' Clearing CPTlogs again at the end leaves it Nothing whatever the readers above did.
            CPTlogs = Nothing
        Catch Error1
        End Try
    End Sub

    '--------------------------------------

End Module
