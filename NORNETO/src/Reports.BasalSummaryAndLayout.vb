Imports CBIOS
Imports errorLogger.ErrorLog
Imports DEEPSOILS
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting
Imports System.Drawing

Partial Module Reports

#Region "extra routines"
    ''' <summary>
    ''' TableS is reallocated to 7 rows by 3 columns (label, stage, value), and any earlier contents
    ''' are discarded.
    ''' </summary>
    Public Sub DrawBasalFSsummary_new(ByRef TableS(,) As String, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef ST() As ModMain.Stage, ByRef MyI As MODprojectInfo.ProjectInformation, ByVal tempTittlADD As String)

        ' Start far above any real safety factor so the first calculated stage always replaces it;
        ' if no stage has FS_BasalIsCalculated set, mfs_stage stays -1 and row 0 keeps "N/C".
        Dim mfs As Double = 10000000000.0#
        Dim mfs_stage As Integer = -1

        ' Starting at 0 means only a positive DX_Clough can select a stage; with all deflections
        ' zero or negative, rows 1 to 3 stay "N/C".
        Dim maxd As Double = 0

        Dim stageNo_maxd As Integer = -1

        ' Starting at -1, unlike maxd, lets a zero DX_CloughP still select a stage.
        Dim pmaxd As Double = -1

        Dim pstageNo_maxd As Integer = -1

        Dim EI_pmaxd As Double = -1

        Dim FS_pmaxd As Double = -1

        Dim EI_maxd As Double = -1

        Dim FS_maxd As Double = -1

        Dim counter As Integer, stemp As String

        For counter = 0 To ST.GetUpperBound(0)

            If ST(counter).FS_BasalIsCalculated = True Then
                ' Strict less-than keeps the earliest stage when two stages share the same
                ' minimum.
                If ST(counter).FS_BasalStability < mfs Then
                    mfs_stage = counter
                    mfs = ST(counter).FS_BasalStability
                End If
            End If

            If ST(counter).Clough_IsCalculated = True Then
                If ST(counter).DX_Clough > maxd Then
                    stageNo_maxd = counter
                    maxd = ST(counter).DX_Clough
                    ' Stiffness and FS are taken from the same stage as the largest deflection, so
                    ' the three rows always describe one stage.
                    EI_maxd = ST(counter).EI_Stiff
                    FS_maxd = ST(counter).FS_Clouph
                End If

                If ST(counter).DX_CloughP > pmaxd Then
                    pstageNo_maxd = counter
                    pmaxd = ST(counter).DX_CloughP
                    EI_pmaxd = ST(counter).EI_Stiff
                    FS_pmaxd = ST(counter).FS_Clouph
                End If
            End If

        Next

        'new table with three columns and 7 rows
        ReDim TableS(6, 2)

        TableS(0, 0) = "1. FSmin"

        TableS(1, 0) = "2. DxMax " & "(" & MyI.UnitD & ")"
        TableS(2, 0) = "2. Stiffness"
        TableS(3, 0) = "2. FSbasal"

        TableS(4, 0) = "3. Dx/H (" & "%)"
        TableS(5, 0) = "3. Stiffness"
        TableS(6, 0) = "3. FSbasal"

        TableS(1, 1) = "@ stage "
        TableS(2, 1) = "@ DxMax"
        TableS(3, 1) = "@ DxMax"

        TableS(4, 1) = "@ stage "
        TableS(5, 1) = "@ Dx/H max"
        TableS(6, 1) = "@ Dx/H max"

        ' Every value defaults to "N/C", so a group with no calculated stage still shows a
        ' complete row.
        For counter = 0 To TableS.GetUpperBound(0)
            TableS(counter, 2) = "N/C"
        Next

        ''FSmin
        TableS(0, 1) = "@ stage "

        If mfs_stage < 0 Then
        Else
            stemp = TableS(0, 1)
            ' The stage appended is the 0-based array index, so ST(2) shows as "@ stage 2".
            TableS(0, 1) = stemp & CStr(mfs_stage)
            ' Math.Round rounds midpoints to even by default and CStr uses the current culture, so
            ' 1.23456 becomes "1.235" or "1,235".
            TableS(0, 2) = CStr(Math.Round(mfs, 3))
        End If

        ''maxd
        If stageNo_maxd < 0 Then
        Else
            stemp = TableS(1, 1)
            TableS(1, 1) = stemp & CStr(stageNo_maxd)

            TableS(1, 2) = CStr(Math.Round(maxd, 3))
            TableS(2, 2) = CStr(Math.Round(EI_maxd, 1))
            TableS(3, 2) = CStr(Math.Round(FS_maxd, 3))
        End If

        ''pmaxd
        If pstageNo_maxd < 0 Then
        Else
            stemp = TableS(4, 1)
            TableS(4, 1) = stemp & CStr(pstageNo_maxd)

            TableS(4, 2) = CStr(Math.Round(pmaxd, 3))
            TableS(5, 2) = CStr(Math.Round(EI_pmaxd, 3))
            TableS(6, 2) = CStr(Math.Round(FS_pmaxd, 3))
        End If

    End Sub

#End Region

#Region "subReport: summary page on index.htm"

    Partial Public Class SubReport

#Region "inti_sec: system structure: section dimensions"

        '*********************** SOME CONSTANTS AND ROUTINES **********************
        ' position for the title and text of each section:
        '   SECTION_TITLE_TOP          TOP
        '   SECTION_TITLE_LEFT

        '   SECTION_TEXT_TOP
        '   SECTION_TEXT_LEFT


        '   TABLE_TITLE_TOP            left = TABLE_TITLE_LEFT (fixed),
        '   TABLE_TITLE_HEIGHT         top  = dynamic
        '                               top(i+1) = top(i) + rowHeight * (nrows(i)+1) + SPACE_BETWEEN_TABLES (fixed)
        '                              i-1 is the number of current table (from 0...)

        Public Const SECTION_TITLE_TOP As Integer = 0   'top coordinate of section  
        Public Const SECTION_TITLE_LEFT As Integer = 24   'left coordinate of section title
        Public Const SECTION_TITLE_HEIGHT As Integer = 20   'height of section title
        Public Const SECTION_TITLE_WIDTH As Integer = 600   'width of section title
        Public Const SECTION_TITLE_LINE_WIDTH As Integer = 2
        Public Shared SECTION_TITLE_FONT As New Font("Calibri", 14, FontStyle.Bold)

        Public Const SECTION_TEXT_LEFT As Integer = 0     'left coordinate of section text
        Public Const SECTION_TEXT_HEIGHT As Integer = 14       'height of section text 
        Public Const SECTION_TEXT_WIDTH As Integer = 600      'width of section text
        Public Shared SECTION_TEXT_FONT As New Font("Calibri", 9.5, FontStyle.Regular)

        ' position for the title of each Table (if any):
        '   TABLE_TITLE_TOP      note: left = TABLE_TITLE_LEFT (fixed), top = dynamic
        '   TABLE_TITLE_HEIGHT
        Public Const TABLE_TITLE_TOP As Integer = 0    'top coordinate of table title
        Public Const TABLE_TITLE_LEFT As Integer = 16    'left coordinate of table title
        Public Const TABLE_TITLE_HEIGHT As Integer = 16      'height of table title   
        Public Const TABLE_TITLE_WIDTH As Integer = 500       ' width of table title
        Public Shared TABLE_TITLE_FONT As New Font("Calibri", 11, FontStyle.Regular)

        ' position of each table (if any) of each section):
        '   TABLE_TOP      note: left = TABLE_LEFT (fixed), top = dynamic
        Public Const TABLE_TOP As Integer = 0          'top coordinate for table
        Public Const TABLE_LEFT As Integer = 0         'left coordinate for table
        Public Const TABLE_ROW_HEIGHT As Integer = 16           'height of table row
        Public Const TABLE_WIDTH As Integer = 500             'width for table
        Public Shared TABLE_FONT As New Font("Calibri", 8, FontStyle.Regular)
        Public Shared TABLE_FONT2 As New Font("Calibri", 6, FontStyle.Regular)
        Public Shared TABLE_HEAD_BACKCOLOR As Object = Color.LightCyan
        Public Shared TABLE_BACKCOLOR1 As Object = Color.White
        Public Shared TABLE_BACKCOLOR2 As Object = Color.LightCyan

        ' Constants for STRUCTURAL MATERIAL CONSTANTS
        Public Const STRUCTURAL_MATERIAL_STEEL As Integer = 0
        Public Const STRUCTURAL_MATERIAL_CONCRETE As Integer = 1
        Public Const STRUCTURAL_MATERIAL_STEEL_REBAR As Integer = 2
        Public Const STRUCTURAL_MATERIAL_USER_MATERIALS As Integer = 3
        Public Const STRUCTURAL_MATERIAL_WOOD As Integer = 4
        ''' <summary>
        ''' This is one past the last code, so valid material codes run from 0 to
        ''' STRUCTURAL_MATERIAL_COUNT - 1.
        ''' </summary>
        Public Const STRUCTURAL_MATERIAL_COUNT As Integer = 5

        ' Constants for stage shading options
        Public Const SHADING_WATER_PRESSURE As Integer = 0
        Public Const SHADING_WATER_HEAD As Integer = 1
        Public Const SHADING_WATER_HEAD_GRID As Integer = 2
        Public Const SHADING_UPLIFT_FT As Integer = 3
        Public Const SHADING_TOTAL_VERTICAL_STRESS As Integer = 4
        Public Const SHADING_EFFECTIVE_VERTICAL_STRESS As Integer = 5

        '=================================
        ' function structuralMaterialString( mat As StructuralMaterial) As String
        '
        ' builds and returns a string for structural material in the form
        ' name: type
        ' =================================
        Public Shared Function structuralMaterialString(ByRef mat As MOD_Materials.StructuralMaterial) As String
            ' The type key is offset by 100, so a material of type 2 uses key "Str102"; types 0 to
            ' 4 map to Str100 to Str104.
            Return lstr("Str326") & mat.Name & ": " & lstr("Str327") & lstr("Str" & CStr(100 + mat.Type))
        End Function

        ' =================================
        ' sub initialize()
        '
        ' initializes variables on these functions
        ' =================================
        Public Shared Sub initialize()

        End Sub

#End Region

#Region "sub sections"

        Public Shared Function index(ByRef templ As ReportTemplate) As XtraReport

            Try

                Dim sc As XtraReport
                Dim builder As New XtraReportBuilder()

                Dim label = builder.addLine(SECTION_TITLE_LEFT, SECTION_TITLE_WIDTH, lstr(22), SECTION_TITLE_FONT)
                label.Borders = BorderSide.Bottom
                label.BorderWidth = SECTION_TITLE_LINE_WIDTH
                '
                Dim i As Integer
                ' With no sections, the page holds only the title and the page break.
                For i = 0 To templ.sections.count() - 1
                    builder.addLine(16, sstr(templ.sections.getSection(i)), TABLE_TITLE_FONT)
                Next
                ' The break makes the first section start on a new page after the index.
                builder.addPageBreak()
                sc = builder.getReport()

                Return sc

            Catch ex As Exception
                ' Any failure returns Nothing instead of a report, so callers must check for
                ' Nothing before using the result.
                Return Nothing
            End Try

        End Function

#End Region

    End Class

#End Region

End Module
