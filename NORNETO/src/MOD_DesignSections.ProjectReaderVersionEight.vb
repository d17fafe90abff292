' Rebuilds a whole project from InputText by moving one character cursor, n, through the text.
' Each field is taken up to its delimiter, and n then advances by the text length plus 2 for CR-LF
' or plus 1 for DIVchar. The order of reads is the file layout. Project-wide tables come first,
' then one block per design section that refills DS, then further project-wide collections, the
' report template, and final footing and link checks. MyVER decides which fields exist; older
' files get fixed defaults in place of the missing fields. Because positions are never stored, a
' skipped or extra read shifts every read after it.
Imports NORNETO.FRM_Reports
Imports NORNETO.MOD_CustomGraphs
Imports System.Drawing.Drawing2D
Imports CBIOS4NET

Imports NORNETO.ModMain
Partial Module MOD_DesignSections


    ''' <summary>
    ''' Fills module-level collections and a fresh DS array from InputText, starting at cursor n and
    ''' leaving n past the last field read. DIVchar separates values within a line and CR-LF ends a
    ''' line. CharsInFile1 is passed unchanged to every GetTextToChar call. ResultsExistB,
    ''' ResultsFileS and TimeSave1 are written only for files at 8.13 or later; otherwise they keep
    ''' the caller's values.
    ''' </summary>
    Public Sub StringToDesignSectionFromVersions8(ByRef DS() As DesignSection, ByRef GI As ProjectInformation, _
                                           ByRef InputText As String, ByRef CharsInFile1 As String, _
                                           ByRef MyVER As Double, ByRef n As Integer, ByRef DIVchar As String, _
                                           ByRef ResultsExistB As Boolean, ByRef ResultsFileS As String, _
                                           ByRef TimeSave1 As String)

        ' ipaper is used only while slicing the report template near the end.
        Dim ipaper As Integer
        Dim i As Integer
        Dim j As Integer
        Dim m As Integer
        ' temp1 and temp2 are reused throughout, sometimes as an array upper bound and sometimes
        ' as the IndexOf position of the next delimiter. Their value at any line is whatever the
        ' last read that set them left.
        Dim temp1 As Integer
        Dim temp2 As Integer
        Dim k As Integer
        Dim Stext As String
        Dim A3 As String
        Try
            ' Cleared inside a Try whose empty Catch ignores any failure, so loading always goes
            ' on to the project information.
            CPTlogs = Nothing
        Catch ex As Exception
        End Try


        ' StringToProjectInfo returns the cursor after the project block. ResetProjectInfo then
        ' runs with the unit system just parsed, which the rebar setup below also depends on.
        n = StringToProjectInfo(InputText, n, GI, DIVchar)
        ResetProjectInfo(GI, GI.UnitSystem)

        ' Concrete Codes and Sections
        SetDefaultConcreteCodes()

        ' Soils
        m = CInt(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
        ' The stored count is an upper bound, not a size: m = 2 gives Soils(0..2), three soils,
        ' and Nsoils holds 2.
        Nsoils = m
        ' The cursor step comes from m.ToString, so the count must appear exactly as
        ' Integer.ToString writes it. A stored "3" advances n by 1 + 2 for the CR-LF. A stored
        ' "03" parses to 3 but would advance n by 3 instead of 4.
        Stext = m.ToString
        n = n + Stext.Length + 2
        ReDim Preserve Soils(m)
        For i = 0 To m
            n = StringToSoil(InputText, n, Soils(i), DIVchar, MyVER)
        Next i

        ' From 8.01 the two automatic Kp flags share one line. The first ends at DIVchar (step +1,
        ' so DIVchar is taken as one character) and the second at CR-LF. Older files leave both
        ' globals unchanged; every design section copies them further down.
        If MyVER >= 8.01 Then
            Stext = GetTextToChar(InputText, n, CharsInFile1, DIVchar, True)
            Auto_SoilKP = CBool(Stext)
            n = n + Stext.Length + 1
            Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
            Auto_SoilKP_Caquot = CBool(Stext)
            n = n + Stext.Length + 2
        End If

        ' Boring Logs
        m = CInt(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
        ' Nborings also holds the upper bound.
        Nborings = m
        Stext = m.ToString
        n = n + Stext.Length + 2
        ReDim Preserve Borings(m)
        ' Borings are read from index 1, so Borings(0) keeps whatever ReDim Preserve kept and is
        ' never filled from the file. m = 3 reads Borings(1..3).
        For i = 1 To m
            n = StringToBoring(InputText, n, Borings(i), DIVchar)
        Next i

        ' Tiebacks (if any)
        m = CInt(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
        Stext = m.ToString
        n = n + Stext.Length + 2
        ' A negative count means no tiebacks, and the array is set to Nothing. Otherwise m + 1
        ' records follow, each read by StringToTieback, whose return value becomes the new cursor.
        If m >= 0 Then
            ReDim Preserve Tiebacks(m)
            For i = 0 To m
                n = StringToTieback(InputText, n, Tiebacks(i), DIVchar, MyVER)
            Next i
        Else
            Try : Tiebacks = Nothing : Catch ex As Exception : End Try
        End If

        Try
            ' Both rebar tables are rebuilt for the project unit system. Any exception from either
            ' call is swallowed, so loading continues with whatever rebar data exists.
            SetUpUSrebars(GI.UnitSystem)
            SetUpMETRICrebars(Rebars, GI.UnitSystem)
        Catch ex As Exception

        End Try

        ' Slabs (if any)
        m = CInt(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
        Stext = m.ToString
        n = n + Stext.Length + 2
        ' Unlike tiebacks, a negative slab count leaves Slabs as it was instead of clearing it.
        ' Struts below follow the same rule.
        If m >= 0 Then
            ReDim Preserve Slabs(m)
            For i = 0 To m
                n = StringToSlab(InputText, n, Slabs(i), DIVchar, MyVER)
            Next i
        End If

        ' Struts (if any)
        m = CInt(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
        Stext = m.ToString
        n = n + Stext.Length + 2
        If m >= 0 Then
            ReDim Preserve Struts(m)
            For i = 0 To m
                n = StringToStrut(InputText, n, Struts(i), DIVchar, MyVER)
            Next i
        End If
        ' Soil codes exist only from 7.1; older files reset UserSoilCodes to defaults. The call's
        ' result is not assigned to n, so the next read starts wherever n stands after the call.
        Try ' Soil Codes 
            If MyVER >= 7.1 Then
                StringToSoilCodes(InputText, n, UserSoilCodes, DIVchar, MyVER)
            Else
                Reset_SoilCode(UserSoilCodes)
            End If
        Catch ex As Exception

        End Try
        ' Budget section header
        Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
        ' Only this line's length matters: it moves n to the start of the next line.
        n = n + Stext.Length + 2

        If MyVER >= 2 Then
            'read budget section
            Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
            ' The report count is an upper bound. A negative value falls back to
            ' SetDefaultPrintReports. Otherwise String_ToPrintReport takes the record first and
            ' the cursor second, an order unlike the other record readers.
            m = CInt(Stext)
            n = n + Stext.Length + 2
            If m >= 0 Then
                ReDim Preserve MyReports(m)
                For j = 0 To m
                    n = String_ToPrintReport(MyReports(j), n, InputText, DIVchar)
                Next
            Else
                SetDefaultPrintReports(MyReports)
            End If


            'read slope detail from version 2
            Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
            m = CInt(Stext)
            n = n + Stext.Length + 2
            ' Slope-detail values are stored into MyReports by position, so this count may not
            ' exceed the report array's upper bound. Each value sits on a line of its own.
            If m >= 0 Then
                For i = 0 To m
                    Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
                    MyReports(i).PrintSlopeDetail = CInt(Stext)
                    n = n + Stext.Length + 2
                Next
            End If


        End If

        ' Footings (if any)
        m = CInt(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
        Stext = m.ToString
        n = n + Stext.Length + 2
        ' Footing records go through StringToFooting, which takes the record before the cursor and
        ' returns the new cursor. A negative count clears Footings.
        If m >= 0 Then
            ReDim Preserve Footings(m)
            For i = 0 To m
                n = StringToFooting(InputText, Footings(i), n, MyVER, DIVchar)
            Next i
        Else
            Try : Footings = Nothing : Catch ex As Exception : End Try
        End If
        ' The line after the footings is consumed without using its text.
        Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
        n = n + Stext.Length + 2
        ' Cost options are read into DEEP_COST(0) for every file version. A failure shows the
        ' exception text in a message box, and loading then continues from wherever n stands.
        Try
            '----------------------------------------------------------------
            '2016: add GENERAL COST OPTIONS to DEEP COST class
            '---------------------------------------------------------------
            String_To_Deep_Cost_Options(MyVER, InputText, DEEP_COST(0), n, DIVchar)
        Catch ex As Exception
            MsgBox(ex.ToString, , "DEEP: OPENING ERROR GENERAL COST OPTIONS DATA")
        End Try
        '----------------------------------------------------------------------------

        If MyVER >= 8.073 Then
            Try
                ' DS still holds the caller's sections at this point; it is rebuilt only at
                ' the design-section count. The unit system therefore comes from the project
                ' information read at the start of this file.
                Dim uidx As Integer = GI.UnitSystem
                GeneneralCost_From_String(DEEP_COST(0), InputText, n, DEEP_COST(0).CUR, uidx, DIVchar)
            Catch ex As Exception
                MsgBox(ex.ToString, , "DEEP: OPENING ERROR FULL COST DATA")
            End Try
        End If
        '-------------------------------------------

        '******** 2016  ExpensesTrack **************
        Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
        ' An unused line precedes the expense data. The expense and team readers are guarded
        ' separately, so a failure in one shows a message box and still lets the next one run.
        n = n + Stext.Length + 2
        Try
            StringToGeneralExpenses(Expenses, InputText, n, DIVchar)
        Catch ex As Exception
            MsgBox(ex.ToString, , "DEEP: ERROR READING EXPENSE TRACK DATA")
        End Try

        '******************* TEAM ********************
        Try
            TEAM_From_String(InputText, n, TEAM, DIVchar)

        Catch ex As Exception
            MsgBox(ex.ToString, , "DEEP: ERROR READING CONSTRUCTION TEAM DATA")
        End Try
        ' Project-level wall sections exist from 8.08. The layout is a discarded line, a count
        ' line and the wall records, then another discarded line, a count line and the RT wall
        ' records, and a final discarded line.
        If MyVER >= 8.08 Then
            Dim a As Integer
            ' Here the cursor moves by IndexOf and Substring instead of GetTextToChar. If no CR-LF
            ' follows n, IndexOf returns -1, Substring gets a negative length and throws, and
            ' nothing in this method catches it.
            temp1 = InputText.IndexOf(vbCrLf, n)
            Stext = InputText.Substring(n, temp1 - n)
            n = n + Stext.Length + 2
            temp1 = InputText.IndexOf(vbCrLf, n)
            Stext = InputText.Substring(n, temp1 - n)
            temp2 = CInt(Stext)
            n = n + Stext.Length + 2
            ' ReDim Preserve keeps the existing elements, and every index from 0 to the count is
            ' then overwritten by StringToWall.
            ReDim Preserve WallSections(temp2)

            For a = 0 To temp2
                ' These walls pass -1 as the last argument, while the design-section walls further
                ' down pass 0.
                n = StringToWall(InputText, n, WallSections(a), MyVER, DIVchar, -1)
            Next a

            temp1 = InputText.IndexOf(vbCrLf, n)
            Stext = InputText.Substring(n, temp1 - n)
            n = n + Stext.Length + 2
            temp1 = InputText.IndexOf(vbCrLf, n)
            Stext = InputText.Substring(n, temp1 - n)
            temp2 = CInt(Stext)
            n = n + Stext.Length + 2
            ReDim Preserve RT_WallSections(temp2)

            For a = 0 To temp2
                ' Every project-level RT wall is read against WallSections(0), so at least one
                ' wall section must exist whenever this count is non-negative.
                n = StringToRT_wall(RT_WallSections(a), n, InputText, WallSections(0), DIVchar, MyVER, GeneralInfo)
            Next a

            temp1 = InputText.IndexOf(vbCrLf, n)
            Stext = InputText.Substring(n, temp1 - n)
            n = n + Stext.Length + 2
        Else
            ' Older files get one-element wall arrays whose first element is kept by Preserve.
            ReDim Preserve WallSections(0)
            ReDim Preserve RT_WallSections(0)
        End If


        ' The design-section count is an upper bound: m = 0 builds one section. From here every
        ' read fills DS(j) until the loop ends.
        Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
        m = CInt(Stext)
        n = n + Stext.Length + 2
        ReDim DS(m)
        For j = 0 To m
            ' Each section starts with its bitmaps flagged for redraw and a line whose text is
            ' skipped. Default graph styles are then set before any of its own data is read.
            DS(j).UpdateBitmapsNow = True
            Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
            n = n + Stext.Length + 2

            '---------------------------------------------
            ' Set custom surface and water lines
            ReDim Preserve DS(j).SurfaceSettings(1)
            DS(j).SurfaceSettings(0).BackColor = Color.White
            DS(j).SurfaceSettings(0).ForeColor = Color.Black
            DS(j).SurfaceSettings(0).MarkSize = 5
            DS(j).SurfaceSettings(0).UseBackColor = True
            DS(j).SurfaceSettings(0).MarkStyle = 5

            DS(j).SurfaceSettings(1).BackColor = Color.White
            DS(j).SurfaceSettings(1).ForeColor = Color.Magenta
            DS(j).SurfaceSettings(1).MarkSize = 0
            DS(j).SurfaceSettings(1).UseBackColor = False
            DS(j).SurfaceSettings(1).MarkStyle = 0
            DS(j).SurfaceSettings(1).UseLine = True
            DS(j).SurfaceSettings(1).MyPen = New Pen(DS(j).SurfaceSettings(1).ForeColor, 4)

            ReDim Preserve DS(j).WaterSettings(0)
            ' Water lines default to a 2-pixel blue pen, and layer lines below to a dashed
            ' light-gray pen 1 pixel wide.
            DS(j).WaterSettings(0).MyPen = New Pen(Color.Blue, 2)

            DS(j).WaterSettings(0).BackColor = Color.White
            DS(j).WaterSettings(0).ForeColor = Color.Black
            DS(j).WaterSettings(0).MarkSize = 5
            DS(j).WaterSettings(0).UseBackColor = True
            DS(j).WaterSettings(0).MarkStyle = 5

            ReDim Preserve DS(j).LayerLineSettings(0)
            DS(j).LayerLineSettings(0).MyPen = New Pen(Color.LightGray, 1)
            DS(j).LayerLineSettings(0).MyPen.DashStyle = Drawing2D.DashStyle.Dash
            DS(j).LayerLineSettings(0).BackColor = Color.White
            DS(j).LayerLineSettings(0).ForeColor = Color.Black
            DS(j).LayerLineSettings(0).MarkSize = 5
            DS(j).LayerLineSettings(0).UseBackColor = True
            DS(j).LayerLineSettings(0).MarkStyle = 5
            Try
                DS(j).UseCustomLineMode = False
                ' Custom line mode is switched off and layer lines cleared, so the section has no
                ' custom layer lines until the custom-surface readers near the loop's end supply
                ' them.
                DS(j).LayerLines = Nothing
            Catch ex As Exception

            End Try

            ' Name, angle from Y and steel code each fill a whole line.
            Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
            DS(j).Name = Stext
            n = n + Stext.Length + 2
            Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
            DS(j).AngleFromY = CDbl(Stext)
            n = n + Stext.Length + 2
            ' The steel code's step also comes from ToString, and the code is copied to
            ' SteelCodeIndex, so both fields start equal in every loaded section.
            DS(j).MySteelCode = CInt(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
            Stext = DS(j).MySteelCode.ToString
            n = n + Stext.Length + 2
            DS(j).SteelCodeIndex = DS(j).MySteelCode
            '-----------------------------------------
            DS(j).MySupportSteelCodeALL = CInt(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
            Stext = DS(j).MySupportSteelCodeALL.ToString
            n = n + Stext.Length + 2
            DS(j).MySupportSteelCodeULT = CInt(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
            Stext = DS(j).MySupportSteelCodeULT.ToString
            n = n + Stext.Length + 2
            '-----------------------------------------
            If MyVER >= 8.113 Then
                '-----------------------------------------
                temp1 = InputText.IndexOf(vbCrLf, n)
                ' From 8.113 this flag has its own line; older files default it to True.
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).UseServiceConcreteCodeIfApplicable = CBool(Stext)
                n = n + Stext.Length + 2
                '-----------------------------------------
            Else
                DS(j).UseServiceConcreteCodeIfApplicable = True
            End If

            '-----------------------------------------------------
            '2017 Feb
            '-----------------------------------------------------
            If MyVER >= 8.178 Then
                ' From 8.178 the driving-side flag and the problem type share one line split by
                ' DIVchar. Older files default to no driving side and the first problem type.
                temp1 = InputText.IndexOf(DIVchar, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).UserDrivingSide = CBool(Stext)
                n = n + Stext.Length + 1

                temp1 = InputText.IndexOf(vbCrLf, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).ProblemType = CInt(Stext)
                n = n + Stext.Length + 2
            Else
                DS(j).UserDrivingSide = False
                DS(j).ProblemType = CBIOS4NET.CBIOS.PROBLEM_TYPE.FIRST
            End If

            ' Each section carries its own project information, parsed and reset the same way as
            ' GI. MyInfo is assigned from it.
            n = StringToProjectInfo(InputText, n, DS(j).ProjectInfo, DIVchar)
            ResetProjectInfo(DS(j).ProjectInfo, DS(j).ProjectInfo.UnitSystem)
            DS(j).MyInfo = DS(j).ProjectInfo
            ' GeneralInfo.UnitSystem is overwritten for every section, so after the loop it holds
            ' the last section's unit system. The later material defaults use that value.
            GeneralInfo.UnitSystem = DS(j).MyInfo.UnitSystem
            SetDefaultGlobal(DS(j).GlobalXY, DS(j).MyInfo)
            ' Unit system 1 gets foot grids, major 10 and minor 2.5. Unit system 2 or higher gets
            ' metre grids, major 3 and minor 1. Any other value keeps what SetDefaultGlobal set.
            Select Case DS(j).MyInfo.UnitSystem
                Case 1
                    DS(j).GlobalXY.MajorGridX = 10
                    DS(j).GlobalXY.MinorGridX = 2.5
                    DS(j).GlobalXY.MajorGridY = 10
                    DS(j).GlobalXY.MinorGridY = 2.5
                    DS(j).GlobalXY.Xtitle = "X (ft)"
                    DS(j).GlobalXY.Ytitle = "Z (ft)"
                Case Is >= 2
                    DS(j).GlobalXY.MajorGridX = 3
                    DS(j).GlobalXY.MinorGridX = 1
                    DS(j).GlobalXY.MajorGridY = 3
                    DS(j).GlobalXY.MinorGridY = 1
                    DS(j).GlobalXY.Xtitle = "X (m)"
                    DS(j).GlobalXY.Ytitle = "Z (m)"
            End Select

            Try
                DS(j).ProjectInfo = DS(j).MyInfo
                ' Stages are rechecked against the walls, and the plot limits are taken from the
                ' section extents, with Top as Ymax and Bottom as Ymin. Any failure is ignored and
                ' the limits keep their earlier values.
                Recheck_Stages(DS(j).Stages, DS(j).MyWall, DS(j).ProjectInfo, DS(j))
                DS(j).GlobalXY.Xmin = DS(j).MyInfo.Left
                DS(j).GlobalXY.Xmax = DS(j).MyInfo.Right
                DS(j).GlobalXY.Ymax = DS(j).MyInfo.Top
                DS(j).GlobalXY.Ymin = DS(j).MyInfo.Bottom
            Catch ex As Exception

            End Try

            ' SetDefaultGlobal runs a second time after the limits are copied; which values it
            ' keeps or replaces is decided inside it.
            SetDefaultGlobal(DS(j).GlobalXY, DS(j).MyInfo)

            'SOIL LINE SLOPE
            ReDim Preserve DS(j).SurfaceSettings(0)
            ' SurfaceSettings has just been shrunk to one element. Its soil-line style replaces
            ' the earlier defaults except the white BackColor.
            DS(j).SurfaceSettings(0).AutoLine = True
            DS(j).SurfaceSettings(0).UseLine = True
            DS(j).SurfaceSettings(0).UseBackColor = False
            DS(j).SurfaceSettings(0).Title = " "
            DS(j).SurfaceSettings(0).ForeColor = Color.Black
            DS(j).SurfaceSettings(0).MarkSize = 5
            DS(j).SurfaceSettings(0).ShowYvalues = False
            DS(j).SurfaceSettings(0).ShowXvalues = False
            DS(j).SurfaceSettings(0).MarkStyle = MODgraphs.Symbol_Mine.Etar
            DS(j).SurfaceSettings(0).MyPen = New Pen(Color.Black)
            DS(j).SurfaceSettings(0).MyPen.Width = 2

            temp1 = CInt(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
            Stext = temp1.ToString
            n = n + Stext.Length + 2
            ' The section walls must be read before the RT walls, PARATIE_Mesh, and moment loads,
            ' which all index MyWall.
            ReDim Preserve DS(j).MyWall(temp1)
            For i = 0 To temp1
                n = StringToWall(InputText, n, DS(j).MyWall(i), MyVER, DIVchar, 0)
            Next i

            If MyVER >= 8.03 Then
                Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
                temp1 = CInt(Stext)
                n = n + Stext.Length + 2
                If temp1 >= 0 Then
                    ReDim Preserve DS(j).RT_Wal(temp1)
                    For i = 0 To temp1
                        ' RT walls pair with walls by index, so the RT count may not exceed the
                        ' wall upper bound. For an existing-block wall, the wall length L is then
                        ' set from the RT wall height H.
                        n = StringToRT_wall(DS(j).RT_Wal(i), n, InputText, DS(j).MyWall(i), DIVchar, MyVER, GeneralInfo)
                        If DS(j).MyWall(i).WallType = WALL_TYPE.EXISTING_BLOCK Then
                            DS(j).MyWall(i).L = DS(j).RT_Wal(i).H
                        End If
                    Next i
                Else
                    ' A negative RT count builds one default RT wall per section wall instead, so
                    ' both arrays end with equal upper bounds.
                    temp1 = DS(j).MyWall.GetUpperBound(0)
                    ReDim Preserve DS(j).RT_Wal(temp1)
                    For i = 0 To temp1
                        Set_Default_RTwall(DS(j).RT_Wal(i), DS(j).MyWall(i), DS(j).ProjectInfo)
                    Next
                End If
            End If


            '---------------------------------------
            'Add wall sections of a Design section
            '---------------------------------------
            If MyVER >= 8.08 Then
                Call String_ToDS_WallSections(DS(j), InputText, n, DIVchar)
            End If
            '---------------------------------------

            DS(j).Auto_SoilKp = Auto_SoilKP
            ' The project-wide automatic Kp flags read near the top are copied into each section
            ' here.
            DS(j).Auto_SoilKp_Caquot = Auto_SoilKP_Caquot

            ' Groundwater
            temp1 = CInt(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
            Stext = temp1.ToString
            n = n + Stext.Length + 2
            ' A negative groundwater count leaves Water as it was; unlike supports and surcharges,
            ' it is not cleared.
            If temp1 >= 0 Then
                ReDim Preserve DS(j).Water(temp1)
                For i = 0 To temp1
                    n = StringToWater(InputText, n, DS(j).Water(i), DIVchar, MyVER)
                Next i
            End If ' Water Table

            ' Tieback Supports
            temp1 = CInt(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
            Stext = temp1.ToString
            n = n + Stext.Length + 2
            If temp1 >= 0 Then
                ReDim Preserve DS(j).Supports(temp1)
                For i = 0 To temp1
                    ' WallIndexEnd is preset to -1 before parsing, so a record that does not set
                    ' it keeps -1.
                    DS(j).Supports(i).WallIndexEnd = -1
                    n = StringToSupport(InputText, n, DS(j).Supports(i), DIVchar, MyVER)
                Next i
            Else
                Try : DS(j).Supports = Nothing : Catch ex As Exception : End Try
            End If ' Tiebacks

            ' Construction stages
            temp1 = CInt(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
            Stext = temp1.ToString
            n = n + Stext.Length + 2
            If temp1 >= 0 Then
                ReDim Preserve DS(j).Stages(temp1)
                For i = 0 To temp1
                    n = StringToStage(InputText, n, DS(j).Stages(i), MyVER, DIVchar, DS(j))
                    ' Files before 6.0 force the unmodified undrained option on each left-side
                    ' stage after it is read.
                    If MyVER < 6.0 Then DS(j).Stages(i).UndrainedAnalysis = UNDRAINED_ANALYSIS.UN_MODIFIED 'UD
                Next i
                ' Nstages stores the upper bound: stages 0..4 give Nstages = 4. A negative count
                ' leaves Nstages unwritten.
                DS(j).Nstages = temp1
            End If 'Stages

            If MyVER >= 6.01 Then
                ' Right side
                Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
                DS(j).UseRightWall = CBool(Stext)
                n = n + Stext.Length + 2
                ' Right-side stages exist from 6.01 and only when UseRightWall is true; otherwise
                ' StagesR is cleared.
                If DS(j).UseRightWall Then
                    temp1 = CInt(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
                    Stext = temp1.ToString
                    n = n + Stext.Length + 2
                    If temp1 >= 0 Then
                        ReDim Preserve DS(j).StagesR(temp1)
                        For i = 0 To temp1
                            n = StringToStage(InputText, n, DS(j).StagesR(i), MyVER, DIVchar, DS(j))
                        Next i
                    End If
                Else
                    Try : DS(j).StagesR = Nothing : Catch ex As Exception : End Try
                End If 'Right side
            End If

            ' For files up to 8.16, IsActive of wall 0, and of wall 1 when a right wall is used,
            ' is rebuilt with every entry True. Its upper bound is temp1, which here holds the
            ' right-stage count if the right side was read and the left-stage count otherwise.
            If MyVER <= 8.16 Then
                'the DS(j).MyWall(i).IsActive(k) were 
                'not initilized for existing bocks
                Try
                    ReDim DS(j).MyWall(0).IsActive(temp1)
                    For k = 0 To temp1
                        DS(j).MyWall(0).IsActive(k) = True
                    Next
                    If DS(j).UseRightWall Then
                        ReDim DS(j).MyWall(1).IsActive(temp1)
                        For k = 0 To temp1
                            DS(j).MyWall(1).IsActive(k) = True
                        Next
                    End If
                Catch ex As Exception
                End Try
            End If

            'surcharges
            temp1 = CInt(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
            Stext = temp1.ToString
            n = n + Stext.Length + 2
            ' Surcharges and line loads share one layout: an upper bound, then the records, or
            ' Nothing for a negative count.
            If temp1 >= 0 Then
                ReDim Preserve DS(j).Surcharges(temp1)
                For i = 0 To temp1
                    n = StringToSurcharge(InputText, n, DS(j).Surcharges(i), DIVchar, MyVER)
                Next i
            Else
                Try : DS(j).Surcharges = Nothing : Catch ex As Exception : End Try
            End If 'surcharges

            ' Line loads (if any)
            temp1 = CInt(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
            Stext = temp1.ToString
            n = n + Stext.Length + 2
            If temp1 >= 0 Then
                ReDim Preserve DS(j).LineLoads(temp1)
                For i = 0 To temp1
                    n = StringToLineLoad(InputText, n, DS(j).LineLoads(i), DIVchar, MyVER)
                Next i
            Else
                Try : DS(j).LineLoads = Nothing : Catch ex As Exception : End Try
            End If ' Line loads


            '------------------------------------------------------------------------
            ' Do we analyze the slope stability in each stage and layering of soils?
            '------------------------------------------------------------------------
            Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
            temp1 = CInt(Stext)
            n = n + Stext.Length + 2
            ' Slope-stability flags are stored by stage index, so this count may not exceed the
            ' stage upper bound. For files before 8.168 each flag is still read, which keeps n
            ' moving, and then forced to False.
            For i = 0 To temp1
                Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
                DS(j).Stages(i).AnalyzeSlopeStability = CBool(Stext)
                n = n + Stext.Length + 2
                If MyVER < 8.168 Then
                    DS(j).Stages(i).AnalyzeSlopeStability = False
                End If
            Next i


            ' Search Slope Stability Surfaces
            Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
            temp1 = CInt(Stext)
            n = n + Stext.Length + 2
            ' SlopeSR is recreated without Preserve, and one search record is read for each index.
            ReDim DS(j).SlopeSR(temp1)

            For i = 0 To temp1
                n = String_ToSlopeSearch(DS(j).SlopeSR(i), InputText, n, MyVER, DIVchar)
            Next i

            ' The step length comes from the Boolean's ToString, "True" or "False", so the file
            ' must hold those spellings. A stored "1" parses as True but moves n by 6 instead of
            ' 3. Auto_Redesign_Wall below has the same rule.
            DS(j).Auto_Redesign_Supports = CBool(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
            Stext = DS(j).Auto_Redesign_Supports.ToString
            n = n + Stext.Length + 2

            DS(j).Auto_Redesign_Wall = CBool(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
            Stext = DS(j).Auto_Redesign_Wall.ToString
            n = n + Stext.Length + 2

            temp1 = CInt(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
            Stext = temp1.ToString
            n = n + Stext.Length + 2
            ' Redesign records are not guarded against a negative count; -1 gives an empty array,
            ' and the loop reads nothing.
            ReDim Preserve DS(j).DEEP_RED(temp1)

            For i = 0 To temp1
                n = StringToRedesign(InputText, n, DS(j).DEEP_RED(i), DIVchar, MyVER)
            Next i

            '****************************************
            'Prescribed loads
            '****************************************
            Try
                ' Prescribed loads exist from 6.0. Each record call does not reassign n, so the
                ' next record starts wherever n stands after it. Any exception clears the whole
                ' array.
                If MyVER >= 6.0 Then
                    temp1 = CInt(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
                    Stext = temp1.ToString
                    n = n + Stext.Length + 2
                    If temp1 >= 0 Then
                        ReDim Preserve DS(j).PrescribedLoads(temp1)
                        For i = 0 To temp1
                            StringToPrescribedLoad(InputText, n, DS(j).PrescribedLoads(i), DIVchar)
                        Next
                    Else
                        DS(j).PrescribedLoads = Nothing
                    End If
                End If
            Catch ex As Exception
                DS(j).PrescribedLoads = Nothing
            End Try

            ' Soil changes
            If MyVER >= 6.15 Then
                Try

                    ' A negative soil-change count clears the array and then throws, which sends
                    ' control to the Catch. That same Catch leaves the array as Nothing after any
                    ' parse failure.
                    temp1 = CInt(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
                    Stext = temp1.ToString
                    n = n + Stext.Length + 2
                    If temp1 < 0 Then
                        DS(j).Soil_Changes = Nothing
                        Throw New Exception
                    End If
                    ReDim Preserve DS(j).Soil_Changes(temp1)
                    For i = 0 To temp1
                        String_ToSoilChange(DS(j).Soil_Changes(i), InputText, n, DIVchar, MyVER)
                    Next i
                Catch ex As Exception
                    DS(j).Soil_Changes = Nothing
                End Try
            End If
            '*********************************************

            Try
                '*********************************
                'LOS()
                n = StringToStatistics(InputText, n, DIVchar, MyVER, DS(j).STAT_Use, DS(j).STAT_nITER, _
                                       DS(j).STAT_Confidence, DS(j).STAT_AutoSTRconfidence)

            Catch ex As Exception
            End Try


            ' If StringToStatistics raised, n was never assigned from it, so this read starts at
            ' the cursor from before that call.
            Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
            DS(j).BoringIndex = CInt(Stext)
            n = n + Stext.Length + 2

            ' Other data input

            Stext = GetTextToChar(InputText, n, CharsInFile1, DIVchar, True)
            ' BuildingUsed is a grid of temp1 + 1 rows with temp2 + 1 flags each, and its two
            ' dimensions share one line. In each row every flag but the last ends at DIVchar and
            ' the last at CR-LF. With temp1 = 1, temp2 = 2 and DIVchar "|", two lines such as
            ' "True|False|True" follow.
            temp1 = CInt(Stext)
            n = n + Stext.Length + 1
            Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
            temp2 = CInt(Stext)
            n = n + Stext.Length + 2
            ' A negative dimension on either side skips the grid and clears BuildingUsed. And
            ' evaluates both tests, which does no harm here.
            If temp1 >= 0 And temp2 >= 0 Then
                ReDim DS(j).BuildingUsed(temp1, temp2)
                For i = 0 To temp1
                    For k = 0 To temp2
                        If k < temp2 Then
                            Stext = GetTextToChar(InputText, n, CharsInFile1, DIVchar, True)
                            DS(j).BuildingUsed(i, k) = CBool(Stext)
                            n = n + Stext.Length + 1
                        Else
                            Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
                            DS(j).BuildingUsed(i, k) = CBool(Stext)
                            n = n + Stext.Length + 2
                        End If
                    Next k
                Next i
            Else
                DS(j).BuildingUsed = Nothing
            End If


            ' FootingUsed uses the same grid layout and the same negative-dimension rule as
            ' BuildingUsed.
            Stext = GetTextToChar(InputText, n, CharsInFile1, DIVchar, True)
            temp1 = CInt(Stext)
            n = n + Stext.Length + 1
            Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
            temp2 = CInt(Stext)
            n = n + Stext.Length + 2
            If temp1 >= 0 And temp2 >= 0 Then
                ReDim DS(j).FootingUsed(temp1, temp2)
                For i = 0 To temp1
                    For k = 0 To temp2
                        If k < temp2 Then
                            Stext = GetTextToChar(InputText, n, CharsInFile1, DIVchar, True)
                            DS(j).FootingUsed(i, k) = CBool(Stext)
                            n = n + Stext.Length + 1
                        Else
                            Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
                            DS(j).FootingUsed(i, k) = CBool(Stext)
                            n = n + Stext.Length + 2
                        End If
                    Next k
                Next i
            Else
                DS(j).FootingUsed = Nothing
            End If

            'Do We Perform Slope Stability in Each Stage?
            Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
            ' A second list of per-stage slope-stability flags follows and overwrites the values
            ' set above; for files before 8.168 both lists end up False.
            temp1 = CInt(Stext)
            n = n + Stext.Length + 2
            For i = 0 To temp1
                Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
                DS(j).Stages(i).AnalyzeSlopeStability = CBool(Stext)
                If MyVER < 8.168 Then
                    DS(j).Stages(i).AnalyzeSlopeStability = False
                End If
                n = n + Stext.Length + 2
            Next i

            ' From here each option is tied to a file version: newer files read it, older files
            ' get a fixed default, and the default branch reads nothing, so n stays where it was.
            If MyVER >= 8.074 Then
                Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
                DS(j).UseSlopeFSforClough = CBool(Stext)
                n = n + Stext.Length + 2
            Else
                DS(j).UseSlopeFSforClough = True
            End If

            If MyVER >= 8.082 Then
                Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
                DS(j).UseSoilBonds = CBool(Stext)
                n = n + Stext.Length + 2
            Else
                DS(j).UseSoilBonds = False
            End If

            If MyVER >= 8.084 Then
                Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
                DS(j).SizeStandard = CInt(Stext)
                n = n + Stext.Length + 2
            Else
                DS(j).SizeStandard = CBIOS.SIZE_STANDARD.ASD
            End If

            If MyVER >= 8.086 Then
                Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
                DS(j).CopyParatieDirectory = CBool(Stext)
                n = n + Stext.Length + 2
            Else
                DS(j).CopyParatieDirectory = False
            End If

            If MyVER >= 8.089 Then
                Stext = GetTextToChar(InputText, n, CharsInFile1, DIVchar, True)
                DS(j).PARATIE_Iterations = CInt(Stext)
                n = n + Stext.Length + 1
                Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
                DS(j).PARATIE_Mesh = CDbl(Stext)
                n = n + Stext.Length + 2
            Else
                ' Older files get 200 iterations and the first wall's DELTA as mesh size, so
                ' MyWall must already hold at least one wall.
                DS(j).PARATIE_Iterations = 200
                DS(j).PARATIE_Mesh = DS(j).MyWall(0).DELTA
            End If

            If MyVER < 8.09 Then
                Try
                    DS(j).MAT_Changes = Nothing
                Catch ex As Exception
                End Try
            Else
                Try
                    temp1 = InputText.IndexOf(vbCrLf, n)
                    Stext = InputText.Substring(n, temp1 - n)
                    temp2 = CInt(Stext)
                    n = n + Stext.Length + 2
                    If temp2 >= 0 Then
                        ReDim Preserve DS(j).MAT_Changes(temp2)
                        For k = 0 To temp2
                            ' Each material change is built with its index and -1 values, then
                            ' filled by FromString. n is not reassigned, and a failure is
                            ' swallowed, keeping the entries filled so far.
                            DS(j).MAT_Changes(k) = New MaterialChange(k, -1, -1, -1, -1)
                            DS(j).MAT_Changes(k).FromString(InputText, n, MyVER, DIVchar)
                        Next
                    Else
                        DS(j).MAT_Changes = Nothing
                    End If
                Catch ex As Exception
                End Try
            End If

            If MyVER >= 8.098 Then
                Stext = GetTextToChar(InputText, n, CharsInFile1, DIVchar, True)
                DS(j).AutoTiebackMethod = CInt(Stext)
                n = n + Stext.Length + 1
                Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
                DS(j).AutoTiebackZuser = CDbl(Stext)
                n = n + Stext.Length + 2
            Else
                DS(j).AutoTiebackMethod = CBIOS.AUTO_REDESIGN_TIEBACK_METHOD.NONE
                DS(j).AutoTiebackZuser = 0.0#
            End If

            If MyVER >= 8.099 Then
                Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
                DS(j).UseActualKpEquationsInParatie = CBool(Stext)
                n = n + Stext.Length + 2
            Else
                DS(j).UseActualKpEquationsInParatie = False
            End If

            ' Stack diagram types are set only for files up to 8.101; newer files do not touch
            ' them here.
            If MyVER <= 8.101 Then
                DS(j).StackDiagramsTypeL = CBIOS.STACK_DIAGRAMS_TYPE.NONE
                DS(j).StackDiagramsTypeR = CBIOS.STACK_DIAGRAMS_TYPE.TABLE
            End If

            If MyVER >= 8.102 Then
                temp1 = InputText.IndexOf(DIVchar, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).LinkToDesignSection = CBool(Stext)
                n = n + Stext.Length + 1
                temp1 = InputText.IndexOf(vbCrLf, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).LinkIndex = CInt(Stext)
                n = n + Stext.Length + 2
            Else
                DS(j).LinkToDesignSection = False
                DS(j).LinkIndex = -1
            End If

            If MyVER >= 8.105 Then
                temp1 = InputText.IndexOf(vbCrLf, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).ConcCodeIndex = CInt(Stext)
                n = n + Stext.Length + 2
            Else
                DS(j).ConcCodeIndex = 0
            End If

            If MyVER >= 8.106 Then
                temp1 = InputText.IndexOf(DIVchar, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).MySupportConcCodeALL = CInt(Stext)
                n = n + Stext.Length + 1
                temp1 = InputText.IndexOf(vbCrLf, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).MySupportConcCodeULT = CInt(Stext)
                n = n + Stext.Length + 2
            Else
                ' Without a line of their own, both support concrete codes fall back to
                ' ConcCodeIndex, which is why ConcCodeIndex is resolved just before.
                DS(j).MySupportConcCodeALL = DS(j).ConcCodeIndex
                DS(j).MySupportConcCodeULT = DS(j).ConcCodeIndex
            End If

            If MyVER >= 8.109 Then
                temp1 = InputText.IndexOf(vbCrLf, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).IncludeInReport = CBool(Stext)
                n = n + Stext.Length + 2
            Else
                DS(j).IncludeInReport = True
            End If
            ' 10/20/2018
            If MyVER >= 8.11 Then
                temp1 = InputText.IndexOf(DIVchar, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).UseLoadCombination = CBool(Stext)
                n = n + Stext.Length + 1
                temp1 = InputText.IndexOf(vbCrLf, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).LoadCombinationIndex = CInt(Stext)
                n = n + Stext.Length + 2
            Else
                DS(j).UseLoadCombination = False
                DS(j).LoadCombinationIndex = -1
            End If
            '---------------------------------------------------------------------------
            ' 2018 December
            ' Automatic soil Ko option for the PARATIE analysis
            '----------------------------------------------------------------------------
            If MyVER >= 8.111 Then
                temp1 = InputText.IndexOf(vbCrLf, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).Auto_SoikKo_Paratie = CBool(Stext)
                n = n + Stext.Length + 2
            Else
                DS(j).Auto_SoikKo_Paratie = False
            End If

            '------------------------------------------------------------------------
            ' DEEP options to stop at user's selected construction stages
            ' if we want to perform the check and quit in a specific stage
            ' 01 March 2019


            If MyVER >= 8.114 Then
                temp1 = InputText.IndexOf(DIVchar, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).OptionSolveUntilStage = CBool(Stext)
                n = n + Stext.Length + 1
                temp1 = InputText.IndexOf(vbCrLf, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).OptionSolveUntilStageNumber = CInt(Stext)
                n = n + Stext.Length + 2
            Else
                DS(j).OptionSolveUntilStage = False
                DS(j).OptionSolveUntilStageNumber = 0
            End If

            '************************************************************************************
            ' Add option to perform structural design or not
            '
            ' 3/9/2019
            '*************************************************************************************

            If MyVER >= 8.126 Then
                temp1 = InputText.IndexOf(vbCrLf, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).DoNotPerformStructuralDesign = CBool(Stext)
                n = n + Stext.Length + 2
            Else
                DS(j).DoNotPerformStructuralDesign = False
            End If

            '****************************************************************
            ' Add option to examine the seismic reinforcement requirements 
            '
            ' 3/9/2019
            '*****************************************************************

            If MyVER >= 8.127 Then
                temp1 = InputText.IndexOf(vbCrLf, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).ExamineHighSeismicReinfRequire = CBool(Stext)
                n = n + Stext.Length + 2
            Else
                DS(j).ExamineHighSeismicReinfRequire = False
            End If

            '*****************************************************************
            If MyVER >= 8.133 Then
                temp1 = InputText.IndexOf(vbCrLf, n)
                Stext = InputText.Substring(n, temp1 - n)
                temp2 = CInt(Stext)
                n = n + Stext.Length + 2
                If temp2 >= 0 Then
                    ReDim DS(j).MomentLoads(temp2)
                    For k = 0 To temp2
                        ' Moment loads are created against MyWall(0) and read with the stage upper
                        ' bound, so Stages must be filled before this point.
                        DS(j).MomentLoads(k) = New MomentLoad(" ", 0, 0, 0, 0, DS(j).MyWall(0))
                        DS(j).MomentLoads(k).FromString(DS(j).MomentLoads(k), InputText, n, DIVchar, MyVER, DS(j).Stages.GetUpperBound(0))
                    Next
                Else
                    Try : DS(j).MomentLoads = Nothing : Catch ex As Exception : End Try
                End If
            Else
                Try : DS(j).MomentLoads = Nothing : Catch ex As Exception : End Try
            End If

            If MyVER >= 8.138 Then
                temp1 = InputText.IndexOf(DIVchar, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).Crack_AllowWidth_LongTerm = CDbl(Stext)
                n = n + Stext.Length + 1
                temp1 = InputText.IndexOf(vbCrLf, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).Crack_AllowWidth_ShortTerm = CDbl(Stext)
                n = n + Stext.Length + 2
            Else
                DS(j).Crack_AllowWidth_LongTerm = 0.2 ' INCH
                DS(j).Crack_AllowWidth_ShortTerm = 0.3 ' INCH
            End If

            'added for soil nail
            SoilNailsFromString(InputText, n, DS(j), DIVchar, MyVER)


            '********************************************************
            ' Wall elements are stored from release 8.160
            '********************************************************
            If MyVER <= 8.159 Then
                Try : DS(j).WallElements = Nothing : Catch ex As Exception : End Try
            Else
                'the design section wall is divided into elements
                WallElementsFromString(InputText, DS(j).WallElements, DIVchar, MyVER, n, DS(j))
            End If
            '*********************************************************

            '***********************************************************************************************
            If MyVER >= 8.167 Then
                temp1 = InputText.IndexOf(vbCrLf, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).ControlESP = CBool(Stext)
                n = n + Stext.Length + 2
            Else
                DS(j).ControlESP = False
            End If


            ' Custom line mode is reset again just before the custom surface lines, which exist
            ' from 8.171. The slope-surface and pore-pressure readers run for every file version
            ' and receive MyVER to decide their own fields.
            DS(j).UseCustomLineMode = False
            If MyVER >= 8.171 Then
                StringToCustomSurfaceLines(InputText, n, DS(j), DIVchar, MyVER)
            End If
            StringToCustumSlopeSurfaces(InputText, n, DS(j), DIVchar, MyVER)

            ' Get Pore Pressure option
            StringToCustomPorePressureLines(InputText, n, DS(j), DIVchar, MyVER)

            ' 8.179
            If MyVER >= 8.179 Then
                'Walebeams( Aug 2020)
                WalebeamsFromString(InputText, DS(j).WaleBeams, DIVchar, MyVER, n, DS(j))
            Else
                DS(j).WaleBeams = Nothing
            End If

            ' 8.183
            'StringTo NoTension (Aug 2020)
            If MyVER < 8.183 Then
                DS(j).OptionNoTension = False
            Else
                ' From 8.183 the no-tension flag is read through GetTextToCharNew, which gets only
                ' the text and the cursor.
                DS(j).OptionNoTension = CBool(GetTextToCharNew(InputText, n))
            End If
            ' 8.188
            'Sep 2020
            If MyVER >= 8.188 Then
                ' From 8.188 three values share one line: the table position, the custom-axis
                ' flag, then the elevation difference ending at CR-LF.
                temp1 = InputText.IndexOf(DIVchar, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).CustomSoilLineTablePosition = CInt(Stext)
                n = n + Stext.Length + 1
                temp1 = InputText.IndexOf(DIVchar, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).UseCustomResultAxisElevation = CBool(Stext)
                n = n + Stext.Length + 1
                temp1 = InputText.IndexOf(vbCrLf, n)
                Stext = InputText.Substring(n, temp1 - n)
                DS(j).CustomAxisElevationDifference = CDbl(Stext)
                n = n + Stext.Length + 2
            Else
                DS(j).CustomSoilLineTablePosition = 0
                DS(j).UseCustomResultAxisElevation = False
                DS(j).CustomAxisElevationDifference = 0.0#
            End If

            ' December 2020 SoilReinforcement Analysis
            If MyVER <= 9.02 Then
                ' Files up to 9.02 hold no soil reinforcement data. The soil-nail facing reader
                ' that follows runs for every file version.
                DS(j).MSEwalls = Nothing
                DS(j).SoilReinforcements = Nothing
            Else
                SoilReinfFromString(InputText, n, DS(j), DIVchar, MyVER)
            End If

            ' December 2020 SoilNailFacing

            SoilNailFacingsFromString(InputText, n, MyVER, DS(j).SoilNailFacings, DIVchar)

            ' If a custom surface reader turned custom mode on, the first layer line checks the
            ' borings against this section. A missing LayerLines array makes the call throw, and
            ' the exception is ignored.
            If DS(j).UseCustomLineMode Then
                Try
                    DS(j).LayerLines(0).CheckBoringWhenCustomLayerIsDeselected(DS(j))
                Catch ex As Exception
                End Try
            End If

            '---------------------------------------
            If MyVER >= 8.14 Then
                ' From 8.14 each section ends with one more line that is consumed without use.
                temp1 = InputText.IndexOf(vbCrLf, n)
                Stext = InputText.Substring(n, temp1 - n)
                n = n + Stext.Length + 2
            End If
            ' Every loaded section, and the global flag, is marked as not calculated.
            DS(j).IsCalculated = False
            IsCalculated = False
        Next j


        ' Thrust options follow the last design section.
        StringToThrustOptions(InputText, n, DIVchar, MyVER)
        ' For files up to 8.154 whose global DesignSections(0) uses the Eurocode support steel
        ' code, tiebacks are adjusted. Each tieback with AllSTR above the constant, both rounded
        ' to three decimals, has Fall scaled by constant / AllSTR and rounded to three decimals.
        ' AllSTR is then replaced by the Eurocode Rtb. AllSTR = 1.0 and Fall = 100 give Fall =
        ' 86.957.
        If MyVER <= 8.154 And DesignSections(0).MySupportSteelCodeALL = CBIOS.STEEL_CODE.EUROCODE Then
            Try
                Dim upIndex As Integer = ModMain.Tiebacks.GetUpperBound(0)
                For j = 0 To upIndex

                    If Math.Round(ModMain.Tiebacks(j).AllSTR, 3) > Math.Round(0.8695652173913044, 3) Then
                        ModMain.Tiebacks(j).Fall *= (0.8695652173913044 / ModMain.Tiebacks(j).AllSTR)
                        ModMain.Tiebacks(j).Fall = Math.Round(ModMain.Tiebacks(j).Fall, 3)
                        ModMain.Tiebacks(j).AllSTR = ModMain.SteelCodes(CBIOS.STEEL_CODE.EUROCODE).Rtb
                    End If
                Next
            Catch ex As Exception

            End Try
        End If

        ' One more line is consumed before the building data.
        Stext = GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True)
        n = n + Stext.Length + 2
        ' ************************************************************
        ' Add buildings
        ' ************************************************************
        ' Buildings for foundation analysis
        Try
            temp1 = CInt(GetTextToChar(InputText, n, CharsInFile1, vbCrLf, True))
            Stext = temp1.ToString
            n = n + Stext.Length + 2
            If temp1 >= 0 Then
                ReDim Buildings(temp1)
                For i = 0 To temp1
                    ' n is not reassigned from String_ToBuilding, so each building starts wherever
                    ' the previous one left n.
                    String_ToBuilding(InputText, n, Buildings(i), GI, MyVER, DIVchar)
                Next i
            Else
                Buildings = Nothing
            End If ' Buildings
        Catch ex As Exception
            ' The message shows only for a non-negative count. If the count itself failed to
            ' parse, temp1 still holds an earlier value, and that value decides.
            If temp1 >= 0 Then MsgBox(ex.ToString, , "DEEP: ERROR OPENING BUILDING DATA")
        End Try

        '-------------------------------------------------------
        '2017  Apr 20
        '-------------------------------------------------------------------
        If MyVER >= 8.14 Then
            ' From 8.14 another unused line separates the buildings from the wale data.
            temp1 = InputText.IndexOf(vbCrLf, n)
            Stext = InputText.Substring(n, temp1 - n)
            n = n + Stext.Length + 2
        End If

        '--------------------------------------------------------
        ' Wales
        '-----------------------------------------------------------
        If MyVER >= 8.063 Then
            ' Wale sections exist from 8.063: a discarded line, a count line, then the records. A
            ' negative count clears the array, and older files get default wales.
            temp1 = InputText.IndexOf(vbCrLf, n)
            Stext = InputText.Substring(n, temp1 - n)
            n = n + Stext.Length + 2

            temp1 = InputText.IndexOf(vbCrLf, n)
            Stext = InputText.Substring(n, temp1 - n)
            temp2 = CInt(Stext)
            n = n + Stext.Length + 2


            If temp2 >= 0 Then
                ReDim WaleSections(temp2)
                For k = 0 To temp2
                    StringToWaleSection(InputText, n, WaleSections(k), DIVchar, MyVER)
                Next k
            Else
                Try : WaleSections = Nothing : Catch ex As Exception : End Try
            End If
        Else
            Try : SetDefaultWales(WaleSections) : Catch ex As Exception : End Try
        End If

        ' From 8.063 the 3D plan data follows one discarded line and fills the plan module's
        ' nodes, perimeters, struts, anchors, slabs, wale segments and surfaces in a single call.
        ' Older files get defaults built from DS(0), so at least one section must exist.
        If MyVER >= 8.063 Then
            temp1 = InputText.IndexOf(vbCrLf, n)
            Stext = InputText.Substring(n, temp1 - n)
            n = n + Stext.Length + 2

            Try
                MOD_Draw2DPlan.StringToStructures3D(InputText, n, DIVchar, MyVER, MOD_Draw2DPlan.NODES, _
                                                    MOD_Draw2DPlan.NODES_VAR, _
                                                    MOD_Draw2DPlan.WallPerimeters, MOD_Draw2DPlan.Struts3D, _
                                                    MOD_Draw2DPlan.Anchors3D, MOD_Draw2DPlan.Slabs3D, _
                                                    MOD_Draw2DPlan.WaleSegments, _
                                                    MOD_Draw2DPlan.Surfaces3D, _
                                                    MOD_Draw2DPlan.Perimeters3D)

            Catch ex As Exception
            End Try
        Else
            Try : SetDefault3D(DS(0)) : Catch ex As Exception : End Try
        End If
        ' Pile settings are reset for files up to 8.067, using DS(0)'s unit system; later files
        ' read them into PileSettings(0). Both paths ignore exceptions.
        If MyVER <= 8.067 Then
            Try : MOD_Piles.Reset_PileSettings(DS(0).ProjectInfo.UnitSystem) : Catch ex As Exception : End Try
        ElseIf MyVER > 8.067 Then
            Try : MOD_Piles.PileSettings(0).StringToPileSetting(InputText, n, MOD_Piles.PileSettings(0), DIVchar, MyVER) : Catch ex As Exception : End Try
        End If

        ' Area surcharges, surcharge grids, point loads and vehicles start at 8.075, 8.076, 8.077
        ' and 8.078 in turn. Older files clear each one, and read failures are ignored.
        If MyVER < 8.075 Then
            Try : MOD_Surcharges.UniformAreaSurcharges = Nothing : Catch ex As Exception : End Try
        ElseIf MyVER >= 8.075 Then
            Try
                MOD_Surcharges.UniformAreaSurcharges_FromString(InputText, n, _
                                                                    MOD_Surcharges.UniformAreaSurcharges, _
                                                                    DIVchar, MyVER)
            Catch ex As Exception
            End Try
        End If
        If MyVER < 8.076 Then
            Try : MOD_Surcharges.SurchargeGrids = Nothing : Catch ex As Exception : End Try
        Else
            Try
                MOD_Surcharges.SurchargeGrids_FromString(InputText, n, MOD_Surcharges.SurchargeGrids, DIVchar, MyVER)
            Catch ex As Exception
            End Try
        End If
        If MyVER < 8.077 Then
            Try : MOD_Surcharges.PointLoads = Nothing : Catch ex As Exception : End Try
        Else
            Try
                MOD_Surcharges.PointLoads_FromString(InputText, n, MOD_Surcharges.PointLoads, DIVchar, MyVER)
            Catch ex As Exception
            End Try
        End If
        If MyVER < 8.078 Then
            Try : MOD_Surcharges.Vehicles = Nothing : Catch ex As Exception : End Try
        Else
            Try : MOD_Surcharges.Vehicles_FromString(InputText, n, MOD_Surcharges.Vehicles, DIVchar, MyVER) : Catch ex As Exception : End Try
        End If
        If MyVER <= 8.079 Then
            SetDefaultMaterials(GeneralInfo.UnitSystem)
            ' Files up to 8.079 get default materials for the GeneralInfo unit system, which the
            ' loop left at the last section's value, and DS is then passed to
            ' Get_DStoVersion2009Compatible.
            Get_DStoVersion2009Compatible(DS, True, True)
        Else
            'Materials of the global database will be read

        End If
        If MyVER >= 8.08 Then
            Try : String_ToMaterials(InputText, n, DIVchar, MyVER, GeneralInfo.UnitSystem) : Catch ex As Exception : End Try
        End If
        If MyVER >= 8.094 Then
            'these options are read from version 8.094
            Try
                ' From 8.094 three global options share one line. If any read fails, all three
                ' become True, including ones already read, and n may then stand partway through
                ' the line.
                temp1 = InputText.IndexOf(DIVchar, n)
                Stext = InputText.Substring(n, temp1 - n)
                EnableSlopeAngleAdjust = CBool(Stext)
                n = n + Stext.Length + 1

                temp1 = InputText.IndexOf(DIVchar, n)
                Stext = InputText.Substring(n, temp1 - n)
                EnableEqKpChanges = CBool(Stext)
                n = n + Stext.Length + 1

                temp1 = InputText.IndexOf(vbCrLf, n)
                Stext = InputText.Substring(n, temp1 - n)
                EnableWallFrictionAdjust = CBool(Stext)
                n = n + Stext.Length + 2
            Catch ex As Exception
                EnableSlopeAngleAdjust = True
                EnableWallFrictionAdjust = True
                EnableEqKpChanges = True
            End Try
        Else
            ' Older files get all three flags set to True.
            EnableSlopeAngleAdjust = True
            EnableWallFrictionAdjust = True
            EnableEqKpChanges = True
        End If
        IsCalculated = False
        '**************************************************
        Try
            ' Both lagging collections are cleared first. From 8.1 each is read and falls back to
            ' defaults on failure; older files always get defaults.
            TimberLaggingSections = Nothing
        Catch ex As Exception
        End Try
        Try
            ConcreteLaggingSections = Nothing
        Catch ex As Exception
        End Try
        If MyVER >= 8.1 Then
            Try
                TimberLaggings_FromString(InputText, n, _
                                          TimberLaggingSections, _
                                          DIVchar, MyVER)
            Catch ex As Exception
                SetDefaultTimberLagging(TimberLaggingSections, GeneralInfo)
            End Try
            Try
                ConcreteLaggings_FromString(InputText, n, ConcreteLaggingSections, _
                                            DIVchar, MyVER)
            Catch ex As Exception
                SetDefaultConcreteLagging(ConcreteLaggingSections, GeneralInfo)
            End Try
        Else
            Try : SetDefaultTimberLagging(TimberLaggingSections, GeneralInfo) : Catch ex As Exception : End Try
            Try : SetDefaultConcreteLagging(ConcreteLaggingSections, GeneralInfo) : Catch ex As Exception : End Try
        End If

        '**************************************************
        If MyVER >= 8.11 Then
            ' Load combinations are read from 8.11, and a failure keeps whatever the reader had
            ' set.
            Try
                StringToLoadCombinations(LoadCombinations, n, InputText, DIVchar, MyVER)

            Catch ex As Exception
            End Try
        Else
            Try : LoadCombinations = Nothing : Catch ex As Exception : End Try
        End If

        ' From 8.112 the code-mode flag and its index share one line; older files default to off
        ' and index 0.
        If MyVER >= 8.112 Then
            temp1 = InputText.IndexOf(DIVchar, n)
            Stext = InputText.Substring(n, temp1 - n)
            UseCodeMode = CBool(Stext)
            n = n + Stext.Length + 1

            temp1 = InputText.IndexOf(vbCrLf, n)
            Stext = InputText.Substring(n, temp1 - n)
            CodeModeIndex = CInt(Stext)
            n = n + Stext.Length + 2
        Else
            UseCodeMode = False
            CodeModeIndex = 0
        End If

        ' Tiebacks
        Try : RecheckTiebackCapacity(DS) : Catch ex As Exception : End Try

        ' Tieback capacity has just been rechecked across DS. From 8.13 one line holds a
        ' results-exist flag, the results file text and a saved time, all returned through the
        ' ByRef parameters.
        If MyVER >= 8.13 Then
            temp1 = InputText.IndexOf(DIVchar, n)
            Stext = InputText.Substring(n, temp1 - n)
            ResultsExistB = False
            A3 = Stext.Replace(" ", "-").ToUpper
            ' The flag is matched as text instead of with CBool: spaces become dashes and the
            ' result is uppercased, so "true" in any letter case counts, while " true" becomes
            ' "-TRUE" and stays False.
            If A3 = "TRUE" Then ResultsExistB = True
            n = n + Stext.Length + 1

            temp1 = InputText.IndexOf(DIVchar, n)
            Stext = InputText.Substring(n, temp1 - n)
            ResultsFileS = Stext
            n = n + Stext.Length + 1

            temp1 = InputText.IndexOf(vbCrLf, n)
            Stext = InputText.Substring(n, temp1 - n)
            TimeSave1 = Stext
            n = n + Stext.Length + 2

        End If

        If MyVER <= 8.145 Then
            Try
                SetDefault_HelicalAnchors(HelicalAnchors, GeneralInfo.UnitSystem)
            Catch ex As Exception

            End Try
        Else
            ' Helical anchors get defaults up to 8.145 and are read afterwards. Unlike the default
            ' path, the read is not wrapped in Try.
            StringToHelicals(InputText, HelicalAnchors, n, DIVchar, MyVER)
        End If

        If MyVER >= 8.181 Then
            ' CPT logs are read from 8.181 and cleared for older files.
            MOD_ImportCPT.CPTFromString(InputText, MOD_ImportCPT.CPTlogs, DIVchar, MyVER, n)
        Else
            MOD_ImportCPT.CPTlogs = Nothing
        End If
        '----------------------------------------------------------------------------------
        ' Oct 12 2018
        '----------------------------------------------------------------------------------
        ' NOTE: SlurryCombinations are NOT part of DEEP_DESIGN_Section
        ' The slurry trench combinations are read once for all the design sections.
        If MyVER >= 9.01 Then
            ' From 9.01 slurry combinations are read into SLcomb through a new SlurryCombination;
            ' that object's own state is not used further here.
            Dim slr As New SlurryCombination
            slr.OpenCombsFromString(InputText, n, SLcomb, MyVER, DIVchar)
        Else
            SLcomb = Nothing
        End If

        '**************************************************
        'from DEEP version 9.03
        '************************************************
        If MyVER >= 9.03 Then
            ' From 9.03 steel strips, geogrids and geotextiles are read in this fixed order. The
            ' bearing-plate, paper-option and user-graph readers that follow run for every file
            ' version, each given MyVER.
            MOD_Geogrids.SteelStripsFromString(InputText, MOD_Geogrids.SteelStrips, DIVchar, MyVER, n)
            MOD_Geogrids.GeoGridsFromString(InputText, MOD_Geogrids.GeoGrids, DIVchar, MyVER, n)
            MOD_Geogrids.GeoTextilesFromString(InputText, MOD_Geogrids.Geotextiles, DIVchar, MyVER, n)
        End If
        '**************************************************
        'Bearing Plates For each wall (first and second wall)
        '**************************************************
        MOD_SlopeStabl.BearingPlatesFromString(InputText, BearingPlates, n, MyVER, DIVchar, GeneralInfo)
        '**************************************************
        'Paper options
        '**************************************************
        PaperStyleOptionsFromString(InputText, n, DIVchar, MyVER)


        '**************************************************
        'User Custom Graphs
        '**************************************************
        MOD_CustomGraphs.UserCustomGraphsFromString(InputText, DIVchar, n, MyVER, CustomUserGraphs)

        ' From 8.14 one more unused line precedes the report template.
        If MyVER >= 8.14 Then
            temp1 = InputText.IndexOf(vbCrLf, n)
            Stext = InputText.Substring(n, temp1 - n)
            n = n + Stext.Length + 2
        End If


        If MyVER >= 8.111 Then
            '*****************************************************
            ' 8.111 December 2018 Report Document Template with XML
            ' reports custom options

            Try

                ' The report template is XML between form-feed characters. Reading starts three
                ' characters after the first form feed and stops one character before the next.
                ' Form feeds at 100 and 500 give the substring from 103 through 498, 396
                ' characters.
                temp1 = InputText.IndexOf(vbFormFeed, n)
                temp1 += 3
                temp2 = InputText.IndexOf(vbFormFeed, temp1)
                ipaper = temp2 - 1
                Stext = InputText.Substring(temp1, ipaper - temp1)
                FRM_Reports.defaultTemplate.readXMLString(Stext)
            Catch ex As Exception
            End Try
            ' n moves two characters past the closing form feed. This line is outside the Try, so
            ' it uses whatever temp2 holds even when reading the XML failed.
            n = temp2 + 2
        Else
            Try
                ' Older files get the default template, and any failure is ignored.
                FRM_Reports.defaultTemplate.defaultTemplate()
            Catch ex As Exception

            End Try
        End If

        '*****************************************************
        Footings_RecheckStages(DS, ModMain.Footings)
        ' After footing stages are rechecked against DS, each section that is not itself linked
        ' runs ExamineAllLinks with its index against the module's DesignSections. Failures are
        ' ignored for each section.
        For j = 0 To DS.GetUpperBound(0)
            Try
                If DS(j).LinkToDesignSection = False Then
                    ExamineAllLinks(j, ModMain.DesignSections)
                End If
            Catch ex As Exception
            End Try
        Next

        ' The last step reads Steel(0).E into the local Stext. A Steel array that is unset or
        ' empty makes this raise out of the method.
        Stext = CStr(Steel(0).E)
    End Sub


End Module
