' Builds DevExpress subreports that tabulate structural member properties: every strut used in the
' design sections, every slab used in them, or one slab passed in by the caller. Each shared
' function creates its own XtraReportBuilder and adds content in the same order: a title line with
' a bottom rule, a spacer, an intro text block, a string table and a legend block. The title,
' intro and legend come from ReportContent. The table is a two-dimensional string array indexed
' (column, row): row 0 holds item headers, row 1 holds unit headers, and each later row holds one
' member. Data is read from ModMain.Struts, ModMain.Slabs, DesignSections and the GeneralInfo unit
' strings, and none of it is written back. Any exception inside a function makes it return Nothing
' instead of a report.
Imports System.Drawing.Text
Imports DevExpress.XtraReports.UI
Imports System.Drawing.Printing 'impresora
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.Parameters
Imports Microsoft.Office.Interop

Imports NORNETO.Reports

Partial Module Reports

    '***************************************************************************************************************************************************
    Partial Public Class SubReport

        'define font sizes settings --------------------------------------------------------------------------------------------------------------------

        '************************************************************************************************************************************************
        'DESIGN SECTIONS---------------------------------------------------------------------------------------------------------------------------------
        '************************************************************************************************************************************************
        '------------------------------------------------------------------------------------------------------------------------------------------------
        'STRUTS

        'subreport for print struts data
        Public Shared Function struts() As DevExpress.XtraReports.UI.XtraReport

            ' Fresh builder per call, so each struts report starts empty and holds only what this
            ' function adds; the finished report is taken from it by getReport at the end.
            Dim rb As New XtraReportBuilder

            'checks

            Dim n As Integer
            ' Receives the indexes into ModMain.Struts of the struts found in use. It stays
            ' Nothing until UsedStrutsInAllDesignSections runs.
            Dim used() As Integer
            ' Index into ModMain.Struts of the strut that the current table row describes.
            Dim u As Integer

            ' Everything below is inside the Try, so any failure (a Nothing array, an index out of
            ' range, a builder error) ends in the Catch and the caller gets Nothing.
            Try

                ' Throws if ModMain.Struts is Nothing, which sends control to the Catch before any
                ' content is built.
                n = ModMain.Struts.GetUpperBound(0)

                'find the number of different Struts used
                If Not UsedStrutsInAllDesignSections(DesignSections, used) Then Throw New Exception
                ' n is the last index of used, so n + 1 struts are listed and the table needs n +
                ' 3 rows: two header rows plus one per strut. For example, used = {0, 3, 5} gives
                ' n = 2, DESCRIPTION(17, 0 To 4), and data in rows 2 to 4.
                n = used.GetUpperBound(0)

                'add the title
                With rb.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("Struts", "title"), SECTION_TITLE_FONT)
                    ' addLine returns the control it placed, so the With block can give the title
                    ' a bottom border 2 wide without keeping a separate reference.
                    .Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                    .BorderWidth = 2
                End With

                'introductory text
                rb.addSpace(4)
                ' The first argument is 0 here, where the title used SECTION_TITLE_LEFT. The text
                ' block is looked up by section name "Struts" and part "text", the same keys
                ' pattern used later for "legend".
                rb.addLines(0, ReportContent.getBlock("Struts", "text"), SECTION_TEXT_FONT)

                'table with Struts data

                'first fill column widths √•absolute values as %%
                Dim cw() As Integer = {45, 62, 35, 35, 30, 30, 35, 35, 35, 35, 35, 35, 35, 35, 35, 30, 30, 35}

                'create arrays for table text contents
                Dim DESCRIPTION(17, 0 To n + 2) As String

                'row I: item headers
                DESCRIPTION(0, 0) = "Name"
                ' DESCRIPTION is indexed (column, row) with 18 columns (0 to 17), which matches
                ' the 18 widths in cw. If a column is added or removed, both cw and the first
                ' bound of DESCRIPTION must change together.
                DESCRIPTION(1, 0) = "Section"
                DESCRIPTION(2, 0) = "W"
                DESCRIPTION(3, 0) = "A"
                DESCRIPTION(4, 0) = "D"
                ' Column 5 is shared. Beam and custom rows put tw here and pipe rows put tP, hence
                ' the combined header.
                DESCRIPTION(5, 0) = "tw tP"
                DESCRIPTION(6, 0) = "bf"
                DESCRIPTION(7, 0) = "tf"
                DESCRIPTION(8, 0) = "K"
                DESCRIPTION(9, 0) = "Ixx"
                DESCRIPTION(10, 0) = "Sxx"
                DESCRIPTION(11, 0) = "rX"
                DESCRIPTION(12, 0) = "Iyy"
                DESCRIPTION(13, 0) = "Syy"
                DESCRIPTION(14, 0) = "rY"
                DESCRIPTION(15, 0) = "rT"
                DESCRIPTION(16, 0) = "Cw"
                DESCRIPTION(17, 0) = "fy"

                'row II: unit headers
                DESCRIPTION(0, 1) = ""
                ' Name and Section carry no unit, so their unit cells are empty strings rather
                ' than left as Nothing.
                DESCRIPTION(1, 1) = ""
                ' Units are read from GeneralInfo when the report is built, so the headers follow
                ' whatever unit settings are current at that moment.
                DESCRIPTION(2, 1) = "(" & GeneralInfo.UnitWL & ")"
                DESCRIPTION(3, 1) = "(" & GeneralInfo.UnitA & ")"
                DESCRIPTION(4, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(5, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(6, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(7, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(8, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(9, 1) = "(" & GeneralInfo.UnitI & ")"
                DESCRIPTION(10, 1) = "(" & GeneralInfo.UnitSxx & ")"
                DESCRIPTION(11, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(12, 1) = "(" & GeneralInfo.UnitI & ")"
                DESCRIPTION(13, 1) = "(" & GeneralInfo.UnitSxx & ")"
                DESCRIPTION(14, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(15, 1) = "(" & GeneralInfo.UnitD & ")"
                ' The length unit gets a literal "6" appended: if GeneralInfo.UnitD were "in",
                ' this header would read "(in6)".
                DESCRIPTION(16, 1) = "(" & GeneralInfo.UnitD & "6)"
                DESCRIPTION(17, 1) = "(" & GeneralInfo.UnitFy & ")"

                ' i walks the used list and maps to table row i + 2, while u is the actual
                ' position in ModMain.Struts. With used = {0, 3, 5}, i = 1 fills row 3 from
                ' ModMain.Struts(3).
                For i = 0 To n
                    u = used(i)
                    DESCRIPTION(0, i + 2) = ModMain.Struts(u).Name
                    DESCRIPTION(1, i + 2) = ModMain.Struts(u).Section
                    ' Beam and custom struts fill all 16 numeric columns. Or does not
                    ' short-circuit, so IsCustom is evaluated even when IsBeam is already True.
                    If (ModMain.Struts(u).IsBeam Or ModMain.Struts(u).IsCustom) Then
                        ' Math.Round with a digit count rounds halves to even, so 2.25 becomes
                        ' 2.2. ToString uses the current culture, so the decimal separator follows
                        ' the machine's settings.
                        DESCRIPTION(2, i + 2) = Math.Round(ModMain.Struts(u).W, 1).ToString
                        DESCRIPTION(3, i + 2) = Math.Round(ModMain.Struts(u).A, 2).ToString
                        DESCRIPTION(4, i + 2) = Math.Round(ModMain.Struts(u).D, 1).ToString
                        DESCRIPTION(5, i + 2) = Math.Round(ModMain.Struts(u).tw, 3).ToString
                        DESCRIPTION(6, i + 2) = Math.Round(ModMain.Struts(u).bf, 3).ToString
                        DESCRIPTION(7, i + 2) = Math.Round(ModMain.Struts(u).tf, 3).ToString
                        DESCRIPTION(8, i + 2) = Math.Round(ModMain.Struts(u).k, 3).ToString
                        ' Ixx and Iyy are rounded to whole numbers; 1234.5 becomes 1234 under the
                        ' round-half-to-even rule.
                        DESCRIPTION(9, i + 2) = Math.Round(ModMain.Struts(u).Ixx, 0).ToString
                        DESCRIPTION(10, i + 2) = Math.Round(ModMain.Struts(u).Sxx, 1).ToString
                        DESCRIPTION(11, i + 2) = Math.Round(ModMain.Struts(u).rX, 2).ToString
                        DESCRIPTION(12, i + 2) = Math.Round(ModMain.Struts(u).Iyy, 0).ToString
                        DESCRIPTION(13, i + 2) = Math.Round(ModMain.Struts(u).Syy, 1).ToString
                        DESCRIPTION(14, i + 2) = Math.Round(ModMain.Struts(u).rY, 2).ToString
                        DESCRIPTION(15, i + 2) = Math.Round(ModMain.Struts(u).rT, 2).ToString
                        DESCRIPTION(16, i + 2) = Math.Round(ModMain.Struts(u).Cw, 1).ToString
                        DESCRIPTION(17, i + 2) = Math.Round(ModMain.Struts(u).Fy, 1).ToString
                    ElseIf (ModMain.Struts(u).IsPipe) Then

                        ' Pipe rows reuse the beam columns except for four. Column 5 takes tP
                        ' instead of tw, and bf, tf, K and Cw are left blank.
                        DESCRIPTION(2, i + 2) = Math.Round(ModMain.Struts(u).W, 1).ToString
                        DESCRIPTION(3, i + 2) = Math.Round(ModMain.Struts(u).A, 2).ToString
                        DESCRIPTION(4, i + 2) = Math.Round(ModMain.Struts(u).D, 1).ToString
                        DESCRIPTION(5, i + 2) = Math.Round(ModMain.Struts(u).tP, 3).ToString
                        DESCRIPTION(6, i + 2) = ""
                        DESCRIPTION(7, i + 2) = ""
                        DESCRIPTION(8, i + 2) = ""
                        DESCRIPTION(9, i + 2) = Math.Round(ModMain.Struts(u).Ixx, 0).ToString
                        DESCRIPTION(10, i + 2) = Math.Round(ModMain.Struts(u).Sxx, 1).ToString
                        DESCRIPTION(11, i + 2) = Math.Round(ModMain.Struts(u).rX, 2).ToString
                        DESCRIPTION(12, i + 2) = Math.Round(ModMain.Struts(u).Iyy, 0).ToString
                        DESCRIPTION(13, i + 2) = Math.Round(ModMain.Struts(u).Syy, 1).ToString
                        DESCRIPTION(14, i + 2) = Math.Round(ModMain.Struts(u).rY, 2).ToString
                        DESCRIPTION(15, i + 2) = Math.Round(ModMain.Struts(u).rT, 2).ToString
                        DESCRIPTION(16, i + 2) = ""
                        DESCRIPTION(17, i + 2) = Math.Round(ModMain.Struts(u).Fy, 1).ToString
                    Else
                        ' A strut that is neither beam, custom nor pipe shows only its name and
                        ' section. The other 16 cells get empty strings, so every cell in its row
                        ' still holds a string.
                        For j = 2 To 17
                            DESCRIPTION(j, i + 2) = ""
                        Next
                    End If
                Next

                'then pass the controls to the subroutine addtable and get everything done
                rb.addTable(0, cw, DESCRIPTION, DevExpress.XtraPrinting.BorderSide.All, SECTION_TEXT_FONT, 2, True)

                'legend
                rb.addLines(0, ReportContent.getBlock("Struts", "legend"), SECTION_TEXT_FONT)

                'assign the report belonging to the xtrareportbuilder object vto the dxxtraReport object given by the function
                Return rb.getReport

            Catch ex As Exception
                ' The exception is discarded, and any content already added to rb is dropped with
                ' it. Callers must check for Nothing.
                Return Nothing
            End Try

        End Function

        '-----------------------------------------------------------------------------------------------------------------------------------------------------
        'SLABS

        'subreport for print Slabs data
        Public Shared Function slabs() As DevExpress.XtraReports.UI.XtraReport

            ' Slab counterpart of struts: it lists each slab that UsedSlabsInAllDesignSections
            ' reports as used, in the order of the used array.
            Dim rb As New XtraReportBuilder

            'checks
            Dim n As Integer
            ' Receives the indexes into ModMain.Slabs of the slabs in use. It stays Nothing until
            ' UsedSlabsInAllDesignSections runs.
            Dim used() As Integer

            ' As in struts, any failure below is caught and turned into a Nothing result.
            Try
                ' Throws if ModMain.Slabs is Nothing, which sends control to the Catch.
                n = ModMain.Slabs.GetUpperBound(0)

                'find the number of different Slabs used
                If Not UsedSlabsInAllDesignSections(DesignSections, used) Then Throw New Exception
                ' n + 1 slabs are listed and DESCRIPTION gets n + 3 rows, so two used slabs give n
                ' = 1 and rows 0 to 3.
                n = used.GetUpperBound(0)

                'add the title
                With rb.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("Slabs", "title"), SECTION_TITLE_FONT)
                    ' Same bottom-ruled title as the struts report, 2 wide.
                    .Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                    .BorderWidth = 2
                End With

                'introductory text
                rb.addSpace(4)
                ' Intro text comes from the "Slabs" section of ReportContent.
                rb.addLines(0, ReportContent.getBlock("Slabs", "text"), SECTION_TEXT_FONT)

                'table with Slabs data

                'first fill column widths √•absolute values as %%
                Dim cw() As Integer = {50, 50, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40}

                'create arrays for table text contents
                Dim DESCRIPTION(14, 0 To n + 2) As String
                'row I: item headers
                DESCRIPTION(0, 0) = "Name"
                ' 15 columns here (0 to 14), matching the 15 widths in cw. Headers sit in row 0
                ' and units in row 1.
                DESCRIPTION(1, 0) = "Shape"
                DESCRIPTION(2, 0) = "Fy"
                DESCRIPTION(3, 0) = "Fc'"
                DESCRIPTION(4, 0) = "D"
                DESCRIPTION(5, 0) = "B"
                DESCRIPTION(6, 0) = "Bw"
                DESCRIPTION(7, 0) = "tf"
                DESCRIPTION(8, 0) = "Ctop"
                DESCRIPTION(9, 0) = "Cbot"
                DESCRIPTION(10, 0) = "AsTop"
                DESCRIPTION(11, 0) = "AsBot"
                DESCRIPTION(12, 0) = "A"
                DESCRIPTION(13, 0) = "Pmax"
                DESCRIPTION(14, 0) = "Mmax"

                'row II: unit headers
                DESCRIPTION(0, 1) = ""
                DESCRIPTION(1, 1) = ""
                ' Fy and Fc' share the UnitFy unit string.
                DESCRIPTION(2, 1) = "(" & GeneralInfo.UnitFy & ")"
                DESCRIPTION(3, 1) = "(" & GeneralInfo.UnitFy & ")"
                DESCRIPTION(4, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(5, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(6, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(7, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(8, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(9, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(10, 1) = "(" & GeneralInfo.UnitA & ")"
                DESCRIPTION(11, 1) = "(" & GeneralInfo.UnitA & ")"
                DESCRIPTION(12, 1) = "(" & GeneralInfo.UnitA & ")"
                ' The last two columns use force and moment units, so they change with
                ' GeneralInfo.UnitF and GeneralInfo.UnitM.
                DESCRIPTION(13, 1) = "(" & GeneralInfo.UnitF & ")"
                DESCRIPTION(14, 1) = "(" & GeneralInfo.UnitM & ")"


                ' s is the position in ModMain.Slabs and i + 2 is the table row, the same mapping
                ' as u in struts.
                For i = 0 To n
                    Dim s As Integer = used(i)
                    DESCRIPTION(0, i + 2) = ModMain.Slabs(s).Name
                    ' Flags are tested in order, so a slab with both IsRect and IsTbeam set shows
                    ' as "Rect", and one with neither shows as "Custom".
                    If ModMain.Slabs(s).IsRect Then
                        DESCRIPTION(1, i + 2) = "Rect"
                    ElseIf ModMain.Slabs(s).IsTbeam Then
                        DESCRIPTION(1, i + 2) = "T-beam"
                    Else
                        DESCRIPTION(1, i + 2) = "Custom"
                    End If
                    ' Fc is kept to 2 decimals while Fy gets 1.
                    DESCRIPTION(2, i + 2) = Math.Round(ModMain.Slabs(s).Fy, 1).ToString
                    DESCRIPTION(3, i + 2) = Math.Round(ModMain.Slabs(s).Fc, 2).ToString
                    DESCRIPTION(4, i + 2) = Math.Round(ModMain.Slabs(s).D, 1).ToString
                    DESCRIPTION(5, i + 2) = Math.Round(ModMain.Slabs(s).Bf, 1).ToString
                    ' Only T-beams have Bw and tf values printed. Every other shape shows "N/A" in
                    ' those two columns, where the struts table used blank cells.
                    If ModMain.Slabs(s).IsTbeam Then
                        DESCRIPTION(6, i + 2) = Math.Round(ModMain.Slabs(s).Bw, 2).ToString
                        DESCRIPTION(7, i + 2) = Math.Round(ModMain.Slabs(s).Tf, 2).ToString
                    Else
                        DESCRIPTION(6, i + 2) = "N/A"
                        DESCRIPTION(7, i + 2) = "N/A"
                    End If
                    ' Only element 0 of Ctop, Cbot, AsTop and AsBot is printed. If one of these
                    ' arrays is Nothing or empty, the access throws and the whole report comes
                    ' back as Nothing.
                    DESCRIPTION(8, i + 2) = Math.Round(ModMain.Slabs(s).Ctop(0), 1).ToString
                    DESCRIPTION(9, i + 2) = Math.Round(ModMain.Slabs(s).Cbot(0), 1).ToString
                    DESCRIPTION(10, i + 2) = Math.Round(ModMain.Slabs(s).AsTop(0), 1).ToString
                    DESCRIPTION(11, i + 2) = Math.Round(ModMain.Slabs(s).AsBot(0), 1).ToString
                    DESCRIPTION(12, i + 2) = Math.Round(ModMain.Slabs(s).A, 1).ToString
                    ' The column headed Pmax is filled from Fmax and labelled with the force unit.
                    DESCRIPTION(13, i + 2) = Math.Round(ModMain.Slabs(s).Fmax, 1).ToString
                    DESCRIPTION(14, i + 2) = Math.Round(ModMain.Slabs(s).Mmax, 1).ToString

                Next

                'then pass the controls to the subroutine addtable and get everything done
                rb.addTable(0, cw, DESCRIPTION, DevExpress.XtraPrinting.BorderSide.All, SECTION_TEXT_FONT, 2, True)

                'legend
                rb.addLines(0, ReportContent.getBlock("Slabs", "legend"), SECTION_TEXT_FONT)

                'assign the report belonging to the xtrareportbuilder object vto the dxxtraReport object given by the function
                Return rb.getReport

            Catch ex As Exception
                ' Same failure behaviour as struts: the partial report is dropped and Nothing is
                ' returned.
                Return Nothing
            End Try

        End Function

        '-----------------------------------------------------------------------------------------------------------------------------------------------------
        'Slab TEXT only
        'SLAB LIMITED---------------------------------------------------------------
        'subreport for print specific slab data
        Public Shared Function slab(ByRef MyS As MOD_Slabs.Slab) As DevExpress.XtraReports.UI.XtraReport

            ' Builds the slab table for the one slab passed in, without consulting ModMain.Slabs
            ' or the used-slab list. Title, intro and legend use the same "Slabs" blocks as the
            ' slabs report, so only the table differs.
            Dim rb As New XtraReportBuilder

            ' A failure anywhere below, including in reading MyS, returns Nothing.
            Try

                'add the title
                With rb.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("Slabs", "title"), SECTION_TITLE_FONT)
                    ' Same bottom-ruled title, 2 wide, as the other subreports.
                    .Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                    .BorderWidth = 2
                End With

                'introductory text
                rb.addSpace(4)
                ' Intro text from the "Slabs" block, identical to the multi-slab report.
                rb.addLines(0, ReportContent.getBlock("Slabs", "text"), SECTION_TEXT_FONT)

                'table with Slabs data
                'first fill column widths √•absolute values as %%
                Dim cw() As Integer = {50, 50, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40}

                'create arrays for table text contents
                Dim DESCRIPTION(14, 0 To 2) As String
                'row I: item headers
                DESCRIPTION(0, 0) = "Name"
                ' Columns 0 to 11 match the slabs report. Columns 12 to 14 show Ashear, Sh and Sv
                ' in place of A, Pmax and Mmax, and DESCRIPTION has exactly three rows (0 To 2).
                DESCRIPTION(1, 0) = "Shape"
                DESCRIPTION(2, 0) = "Fy"
                DESCRIPTION(3, 0) = "Fc'"
                DESCRIPTION(4, 0) = "D"
                DESCRIPTION(5, 0) = "B"
                DESCRIPTION(6, 0) = "Bw"
                DESCRIPTION(7, 0) = "tf"
                DESCRIPTION(8, 0) = "Ctop"
                DESCRIPTION(9, 0) = "Cbot"
                DESCRIPTION(10, 0) = "AsTop"
                DESCRIPTION(11, 0) = "AsBot"
                DESCRIPTION(12, 0) = "Ashear"
                DESCRIPTION(13, 0) = "Sh"
                DESCRIPTION(14, 0) = "Sv"

                'row II: unit headers
                DESCRIPTION(0, 1) = ""
                DESCRIPTION(1, 1) = ""
                DESCRIPTION(2, 1) = "(" & GeneralInfo.UnitFy & ")"
                DESCRIPTION(3, 1) = "(" & GeneralInfo.UnitFy & ")"
                DESCRIPTION(4, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(5, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(6, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(7, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(8, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(9, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(10, 1) = "(" & GeneralInfo.UnitA & ")"
                DESCRIPTION(11, 1) = "(" & GeneralInfo.UnitA & ")"
                DESCRIPTION(12, 1) = "(" & GeneralInfo.UnitA & ")"
                ' Sh and Sv are labelled with the length unit, and Ashear with the area unit.
                DESCRIPTION(13, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(14, 1) = "(" & GeneralInfo.UnitD & ")"

                ' i stays 0, so i + 2 always addresses row 2, the single data row. The cell
                ' expressions mirror the slabs loop body with MyS in place of ModMain.Slabs(s).
                Dim i As Integer = 0
                DESCRIPTION(0, i + 2) = MyS.Name
                ' Shape is chosen in the same order as in slabs: Rect first, then T-beam,
                ' otherwise Custom.
                If MyS.IsRect Then
                    DESCRIPTION(1, i + 2) = "Rect"
                ElseIf MyS.IsTbeam Then
                    DESCRIPTION(1, i + 2) = "T-beam"
                Else
                    DESCRIPTION(1, i + 2) = "Custom"
                End If
                DESCRIPTION(2, i + 2) = Math.Round(MyS.Fy, 1).ToString
                DESCRIPTION(3, i + 2) = Math.Round(MyS.Fc, 2).ToString
                DESCRIPTION(4, i + 2) = Math.Round(MyS.D, 1).ToString
                DESCRIPTION(5, i + 2) = Math.Round(MyS.Bf, 1).ToString
                ' Bw and tf are printed only for a T-beam; other shapes get "N/A".
                If MyS.IsTbeam Then
                    DESCRIPTION(6, i + 2) = Math.Round(MyS.Bw, 2).ToString
                    DESCRIPTION(7, i + 2) = Math.Round(MyS.Tf, 2).ToString
                Else
                    DESCRIPTION(6, i + 2) = "N/A"
                    DESCRIPTION(7, i + 2) = "N/A"
                End If
                ' As in slabs, only element 0 of each reinforcement array is shown; an empty array
                ' sends control to the Catch.
                DESCRIPTION(8, i + 2) = Math.Round(MyS.Ctop(0), 1).ToString
                DESCRIPTION(9, i + 2) = Math.Round(MyS.Cbot(0), 1).ToString
                DESCRIPTION(10, i + 2) = Math.Round(MyS.AsTop(0), 1).ToString
                DESCRIPTION(11, i + 2) = Math.Round(MyS.AsBot(0), 1).ToString
                ' Ashear is read through the slab's Rv member, so a failure reading Rv.Ast also
                ' ends in the Catch.
                DESCRIPTION(12, i + 2) = Math.Round(MyS.Rv.Ast, 1).ToString
                DESCRIPTION(13, i + 2) = Math.Round(MyS.Sh, 1).ToString
                DESCRIPTION(14, i + 2) = Math.Round(MyS.Sv, 1).ToString

                'then pass the controls to the subroutine addtable and get everything done
                rb.addTable(0, cw, DESCRIPTION, DevExpress.XtraPrinting.BorderSide.All, SECTION_TEXT_FONT, 2, True)

                'legend
                rb.addLines(0, ReportContent.getBlock("Slabs", "legend"), SECTION_TEXT_FONT)

                'assign the report belonging to the xtrareportbuilder object vto the dxxtraReport object given by the function
                Return rb.getReport

            Catch ex As Exception
                ' The caller receives Nothing and no partial report.
                Return Nothing
            End Try

        End Function

        '-----------------------------------------------------------------------------------------------------------------------------------
        'subreport for print specific slab data
        Public Shared Function slabFULL(ByRef MyS As MOD_Slabs.Slab) As DevExpress.XtraReports.UI.XtraReport

            ' Produces the same title, intro, table and legend as slab, cell for cell, for the one
            ' slab passed in.
            Dim rb As New XtraReportBuilder

            ' Any failure below returns Nothing, as in slab.
            Try

                'add the title
                With rb.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("Slabs", "title"), SECTION_TITLE_FONT)
                    ' Title keeps the 2-wide bottom rule.
                    .Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                    .BorderWidth = 2
                End With

                'introductory text
                rb.addSpace(4)
                ' Same "Slabs" intro block as the other slab reports.
                rb.addLines(0, ReportContent.getBlock("Slabs", "text"), SECTION_TEXT_FONT)

                'table with Slabs data
                'first fill column widths √•absolute values as %%
                Dim cw() As Integer = {50, 50, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40}

                'create arrays for table text contents
                Dim DESCRIPTION(14, 0 To 2) As String
                'row I: item headers
                DESCRIPTION(0, 0) = "Name"
                ' Same 15-column, three-row layout as slab, with Ashear, Sh and Sv in the last
                ' three columns.
                DESCRIPTION(1, 0) = "Shape"
                DESCRIPTION(2, 0) = "Fy"
                DESCRIPTION(3, 0) = "Fc'"
                DESCRIPTION(4, 0) = "D"
                DESCRIPTION(5, 0) = "B"
                DESCRIPTION(6, 0) = "Bw"
                DESCRIPTION(7, 0) = "tf"
                DESCRIPTION(8, 0) = "Ctop"
                DESCRIPTION(9, 0) = "Cbot"
                DESCRIPTION(10, 0) = "AsTop"
                DESCRIPTION(11, 0) = "AsBot"
                DESCRIPTION(12, 0) = "Ashear"
                DESCRIPTION(13, 0) = "Sh"
                DESCRIPTION(14, 0) = "Sv"

                'row II: unit headers
                DESCRIPTION(0, 1) = ""
                DESCRIPTION(1, 1) = ""
                DESCRIPTION(2, 1) = "(" & GeneralInfo.UnitFy & ")"
                DESCRIPTION(3, 1) = "(" & GeneralInfo.UnitFy & ")"
                DESCRIPTION(4, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(5, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(6, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(7, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(8, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(9, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(10, 1) = "(" & GeneralInfo.UnitA & ")"
                DESCRIPTION(11, 1) = "(" & GeneralInfo.UnitA & ")"
                DESCRIPTION(12, 1) = "(" & GeneralInfo.UnitA & ")"
                DESCRIPTION(13, 1) = "(" & GeneralInfo.UnitD & ")"
                DESCRIPTION(14, 1) = "(" & GeneralInfo.UnitD & ")"

                ' The single data row is row 2, because i is fixed at 0.
                Dim i As Integer = 0
                DESCRIPTION(0, i + 2) = MyS.Name
                If MyS.IsRect Then
                    DESCRIPTION(1, i + 2) = "Rect"
                ElseIf MyS.IsTbeam Then
                    DESCRIPTION(1, i + 2) = "T-beam"
                Else
                    DESCRIPTION(1, i + 2) = "Custom"
                End If
                DESCRIPTION(2, i + 2) = Math.Round(MyS.Fy, 1).ToString
                DESCRIPTION(3, i + 2) = Math.Round(MyS.Fc, 2).ToString
                DESCRIPTION(4, i + 2) = Math.Round(MyS.D, 1).ToString
                DESCRIPTION(5, i + 2) = Math.Round(MyS.Bf, 1).ToString
                ' Non-T-beam shapes print "N/A" for Bw and tf.
                If MyS.IsTbeam Then
                    DESCRIPTION(6, i + 2) = Math.Round(MyS.Bw, 2).ToString
                    DESCRIPTION(7, i + 2) = Math.Round(MyS.Tf, 2).ToString
                Else
                    DESCRIPTION(6, i + 2) = "N/A"
                    DESCRIPTION(7, i + 2) = "N/A"
                End If
                ' Only index 0 of each reinforcement array is printed.
                DESCRIPTION(8, i + 2) = Math.Round(MyS.Ctop(0), 1).ToString
                DESCRIPTION(9, i + 2) = Math.Round(MyS.Cbot(0), 1).ToString
                DESCRIPTION(10, i + 2) = Math.Round(MyS.AsTop(0), 1).ToString
                DESCRIPTION(11, i + 2) = Math.Round(MyS.AsBot(0), 1).ToString
                DESCRIPTION(12, i + 2) = Math.Round(MyS.Rv.Ast, 1).ToString
                DESCRIPTION(13, i + 2) = Math.Round(MyS.Sh, 1).ToString
                DESCRIPTION(14, i + 2) = Math.Round(MyS.Sv, 1).ToString

                'then pass the controls to the subroutine addtable and get everything done
                rb.addTable(0, cw, DESCRIPTION, DevExpress.XtraPrinting.BorderSide.All, SECTION_TEXT_FONT, 2, True)

                'legend
                rb.addLines(0, ReportContent.getBlock("Slabs", "legend"), SECTION_TEXT_FONT)

                'assign the report belonging to the xtrareportbuilder object vto the dxxtraReport object given by the function
                Return rb.getReport

            Catch ex As Exception
                ' Failure anywhere above yields Nothing, so callers must test the result before
                ' using it.
                Return Nothing
            End Try

        End Function

    End Class

End Module
