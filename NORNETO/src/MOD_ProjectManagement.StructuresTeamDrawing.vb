Imports System.Drawing.Printing

Partial Module MOD_ProjectManagement

#Region "STRUCTURES"
    ' STRUCTURE USED FOR THE CREATION OF CONSTRUCTON TEAMS
#Region "Create and expense a construction crew based on alternatives' components"

    ''' <summary>
    ''' Crew values are printed one row each by Draw_ConstructionTeamP, and INST, PROD and the
    ''' matching Ncrews entry feed the weighted average in SubCrewAverageCost.
    ''' </summary>
    Public Structure Crew
        Public ID As String                        ' SID code of crew
        Public Name As String                        ' Name of this specific crew
        Public DES As String                        ' A short description of the crew for printout purposes
        Public GenType As Integer                   ' Crew general type: Wall (1), Exc. (2), Tiebacks (3), Struts (4), Wale (5), slabs (6)
        Public SubType As Integer                   ' Crew sub type: soldier pile (1), secant pile (2), tangent pile (3), soil & rock exc. (4 & 5, used for both pile & trench walls), trech. exc (6 & 7, for both soil & rock), soil exc (8) , rock exc (9) ,
        Public MAT As Double                        ' Material cost associated with this crew
        Public INST As Double                       ' Crew installation cost expressed in daily crew unit cost
        Public UN As String                         ' Crew unit of production
        Public PROD As Double                       ' Crew production based on structures' geometric characteristics. In units/day expressed by UN
        Public HasMAT As Boolean                    ' True if this crew cost includes material
        Public IsActive() As Boolean                ' True if this crew is active. A crew is inactive when it has no production based on structures' geometry
    End Structure
    ' CREW BASED ON THEIER GENERAL TYPE (1: Wall, 2: Exc, 3: tiebacks, struts, slabs, wales)
    Public Structure GeneralCrew
        ''' <summary>
        ''' The position of a GeneralCrew in ConstructionTeam.Crews is what the printout and cost
        ''' transfer go by: 0 is wall, 1 is excavation, 2 is supports.
        ''' </summary>
        Public GenType As Integer
        ' 0: Wall (piles or SW), 1: Exc (Soil, rock, backfill), 2: Tiebacks (soil  or  rock) 3: Struts/Wales 4: Slabs
        Public EF0 As Integer
        ''' <summary>
        ''' EF0 and EF1 are printed as an area per crew in ft^2 or m^2, at zero and at 100%
        ''' production efficiency.
        ''' </summary>
        Public EF1 As Integer
        Public UseEFF As Boolean
        Public SubCrews() As SubCrew
        Public IsActive() As Boolean
    End Structure
    ' SUB CREW BASED ON THEIER SUBTYPE (1: Soldier pile, 2: Secant pile, 3: Tangent pile, etc...
    Public Structure SubCrew
        ''' <summary>
        ''' Crews and Ncrews are parallel arrays: Ncrews(i) is the number of crews of kind Crews(i),
        ''' so Ncrews needs at least as many entries as Crews.
        ''' </summary>
        Public Crews() As Crew
        Public Ncrews() As Integer
        Public IsActive() As Boolean
    End Structure
#End Region
    ' SCHEDULING COST ANALYSIS VARIABLES
    Public Structure ConstructionTeam
        ' LABOR WORK SHIFT OPTIONS
        Public Crews() As GeneralCrew
        ' Labor efficiency at 2nd shift for 2nd, 3rd shifts, weekend shifts is combined here  (Efficiency is only at 2nd shift, 3rd shifts, weekend shifts)
        Public SHIFT_EFF_USE() As Boolean
        ''' <summary>
        ''' Entries 0, 1 and 2 hold the Mon-Fri 2nd shift, the Mon-Fri 3rd shift and the weekend
        ''' shifts, each printed only when the SHIFT_EFF_USE entry at the same index is True.
        ''' </summary>
        Public SHIFT_EFF() As Double
        Public SHIFT_Cost_F() As Double
        Public Use_Wall_CONC_Delay As Boolean    ' Use concrete curing delay for pile and SW walls using concrete?
        Public Use_Wall_Delay_ALL As Boolean      ' Start all walls Xx days later
        Public Wall_Tdelay As Double
        Public Use_EXC_Overlap As Boolean         ' Start Excav. prior to wall/struts construction?
        Public EXC_Toverlap As Double
        Public EXC_ChargeDownTime As Boolean       ' true to charge downtime to excavating and hauling crews
        Public SLABS_UseCuring As Boolean        ' Delay slabs after final struts/wale for Xx days (for curing)
        Public Slabs_Tcuring As Double
        Public TB_ChargeDownTime As Boolean		 ' true to charge downtime to tiebacks and grouting crews
        Public SHIFTS_REG As Double               ' Regular number of shifts per normal working week
        Public SHIFTS_SAT As Double               ' Shifts number of shifts worked for Saturdays(regular and OT)(>=0)
        Public SHIFTS_SUN As Double               ' Number of shifts worked for Sundays (regular and OT)(>=0)
        Public SAT_WORK As Boolean
                              ' true, if weekend activity can be considered for Saturdays
        Public SUN_WORK As Boolean
                               ' true, if weekend activity can be considered for Sundays
        Public OVER_REG As Double               ' OverTime factor during the week for shifts beyond the first
        Public OVER_SAT As Double                ' OverTime factor for Saturday Shifts
        Public OVER_SUN As Double               ' OverTime factor for Sundays shivts
        Public OVER_REG_USE As Boolean          ' true: To indicate that there is overtime during the week
        Public OVER_SAT_USE As Boolean         ' true: To indicate that there is overtime for Saturdays
        Public OVER_SUN_USE As Boolean         ' true: To indicate that there is overtime for Sundays

    End Structure


    ' DAILY CREWS EXPENSE STUDY 
    ' EXPENSE CREW: available crews for expense from which the user can generate a construction crew. Expense crews can have one or more resources
    Public Structure Expense
        Public OrderNo As String
        Public Name As String
        Public Edate As Date
        Public Type As String
        Public Quantity As String
        Public Unit As String
        Public Cost As Double
        Public Contact As String
        Public ContactCompany As String
        Public ContactTel As String
        Public ContactEmail As String
    End Structure

    Public Structure ExpenseTracking
        Public Dates() As Date
        Public TotalCost() As Double
        Public DayCost() As Double
    End Structure

    Public Structure GeneralExpense
        Public EXP() As Expense
    End Structure


#End Region

#Region "REPORT PRINTOUTS - Construction team daily cost"


    ''' <summary>
    ''' The wall subcrew index (m) comes from the wall type: 0 standard soldier pile, 1 large
    ''' soldier pile, 2 driven sheet pile, 3 vibrated sheet pile, 4 secant, 5 tangent, 6 soil
    ''' trench, 7 rock trench. Pass_SelectedCrews_ToBasicCost uses the same mapping, so the two must
    ''' be changed together. The table height is added to MyYo so the next item prints below it.
    ''' </summary>
    Public Sub Draw_ConstructionTeamP(ByRef target As PrintPageEventArgs, ByRef MyFontSize As Integer, ByVal MyWidth As Integer, ByVal MyHeight As Integer,
                                      ByRef MyN As Integer, ByRef T As ConstructionTeam, ByRef MyW As Wall, ByRef C As COST, ByVal MyXo As Integer, ByRef MyYo As Integer, ByRef MyI As ProjectInformation)
        '*******************************************************************
        '   This Subroutine generates a construction team summary table
        '   listing the crews of each crew category (wall, excavation, supports)
        '   with their installation unit cost, daily production and number of crews.
        '*******************************************************************

        'dim a table in landscape
        Dim MYTABLE(6, 20) As String


        Dim KCREW As Integer
        Dim L As Integer

        Dim KMAT As Integer
        Dim iC As Integer
        Dim mySTR As String
        Dim mySTR2 As String
        Dim TITLE As String
        ' prepare the table of data
        Select Case MyI.UnitSystem
            Case Is = 1 ' "English" system
                mySTR2 = "Ft"
                mySTR = "C.Y"
            Case Is = 2 ' Metric system

                mySTR = "m3"
                mySTR2 = "m"
        End Select

        Dim w As Integer

        TITLE = "Construction Team Basic Cost Summary "

        ' prepare the table of data
        MYTABLE(0, 0) = "Crew"
        MYTABLE(1, 0) = "Crew Description"
        MYTABLE(2, 0) = "Install. Unit"
        MYTABLE(3, 0) = "Daily"
        MYTABLE(4, 0) = "Unit"
        MYTABLE(5, 0) = "Crew"
        MYTABLE(6, 0) = "No. of"


        ' Rows 0 and 1 together form a two-line column header, so crew rows start at 2. KMAT is
        ' incremented before each crew row is written.
        KMAT = 1
        MYTABLE(0, KMAT) = "Type"
        MYTABLE(1, KMAT) = " - "
        MYTABLE(2, KMAT) = "Cost (" & C.CUR.DES & ")"
        MYTABLE(3, KMAT) = "Production"
        MYTABLE(4, KMAT) = " "
        MYTABLE(5, KMAT) = "Des."
        MYTABLE(6, KMAT) = "Crews"


        Dim m As Integer
        ' CrewsTOT picks the general crew group: 0 wall, 1 excavation, 2 supports.
        Dim j, nCrews, CrewsTOT As Integer
        Dim mySTR3 As String
        ' Crew names are cut to 33 characters so the description column keeps its width.
        Dim nCharacters As Integer = 33
        ' Draw construction team WALL crew(s)
        CrewsTOT = 0
        Select Case MyW.WallType
            Case 0 ' SOLIDER PILE WALL
                ' Any SP_Type other than 0 or 1 leaves m at its initial 0, which means the
                ' standard soldier pile subcrew.
                Select Case C.C_WALL.SP_Type
                    Case 0
                        ' standard diameter soldier pile (be sure MyCost.SP_Type = 0 for a standard D = 24" shaft diameter
                        m = 0
                    Case 1
                        ' increased shaft diameter SOLDIER PILES (>= 36 " or 900 mm)
                        m = 1

                End Select


                ' GetUpperBound gives -1 for an empty Crews array, so a subcrew with no crews adds
                ' no rows.
                nCrews = T.Crews(CrewsTOT).SubCrews(m).Crews.GetUpperBound(0)
                For w = 0 To nCrews
                    KMAT = KMAT + 1
                    ' The array is resized to exactly KMAT rows, which can also shrink the initial
                    ' 20. MYTABLE.GetUpperBound(1) is therefore the last filled row once any crew
                    ' has been added.
                    ReDim Preserve MYTABLE(6, KMAT)
                    MYTABLE(0, KMAT) = "Soldier Pile"
                    mySTR3 = T.Crews(CrewsTOT).SubCrews(m).Crews(w).Name
                    If mySTR3.Length > nCharacters Then
                        mySTR3 = mySTR3.Substring(0, nCharacters)
                    End If
                    MYTABLE(1, KMAT) = mySTR3
                    MYTABLE(2, KMAT) = System.Math.Round(T.Crews(CrewsTOT).SubCrews(m).Crews(w).INST, 3)
                    MYTABLE(3, KMAT) = System.Math.Round(T.Crews(CrewsTOT).SubCrews(m).Crews(w).PROD, 3)
                    MYTABLE(4, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Crews(w).UN
                    MYTABLE(5, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Crews(w).DES
                    MYTABLE(6, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Ncrews(w)
                Next w

            Case 1 ' sheet pile WALL
                Select Case C.C_WALL.SHP_Type
                    Case 0
                        ' drive sheet pile
                        m = 2
                    Case 1
                        ' vibrate sheet pile
                        m = 3
                End Select


                nCrews = T.Crews(CrewsTOT).SubCrews(m).Crews.GetUpperBound(0)
                For w = 0 To nCrews
                    KMAT = KMAT + 1
                    ReDim Preserve MYTABLE(6, KMAT)
                    MYTABLE(0, KMAT) = "Sheet Pile"
                    mySTR3 = T.Crews(CrewsTOT).SubCrews(m).Crews(w).Name
                    If mySTR3.Length > nCharacters Then
                        mySTR3 = mySTR3.Substring(0, nCharacters)
                    End If
                    MYTABLE(1, KMAT) = mySTR3
                    MYTABLE(2, KMAT) = System.Math.Round(T.Crews(CrewsTOT).SubCrews(m).Crews(w).INST, 3)
                    MYTABLE(3, KMAT) = System.Math.Round(T.Crews(CrewsTOT).SubCrews(m).Crews(w).PROD, 3)
                    MYTABLE(4, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Crews(w).UN
                    MYTABLE(5, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Crews(w).DES
                    MYTABLE(6, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Ncrews(w)
                Next w

            Case 2 ' SECANT PILE WALL

                m = 4
                nCrews = T.Crews(CrewsTOT).SubCrews(m).Crews.GetUpperBound(0)
                For w = 0 To nCrews
                    KMAT = KMAT + 1
                    ReDim Preserve MYTABLE(6, KMAT)
                    MYTABLE(0, KMAT) = "Secant Pile"
                    mySTR3 = T.Crews(CrewsTOT).SubCrews(m).Crews(w).Name
                    If mySTR3.Length > nCharacters Then
                        mySTR3 = mySTR3.Substring(0, nCharacters)
                    End If
                    MYTABLE(1, KMAT) = mySTR3
                    MYTABLE(2, KMAT) = System.Math.Round(T.Crews(CrewsTOT).SubCrews(m).Crews(w).INST, 3)
                    MYTABLE(3, KMAT) = System.Math.Round(T.Crews(CrewsTOT).SubCrews(m).Crews(w).PROD, 3)
                    MYTABLE(4, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Crews(w).UN
                    MYTABLE(5, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Crews(w).DES
                    MYTABLE(6, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Ncrews(w)
                Next w

            Case 3 ' TANGENT PILE WALL
                m = 5
                nCrews = T.Crews(CrewsTOT).SubCrews(m).Crews.GetUpperBound(0)
                For w = 0 To nCrews
                    KMAT = KMAT + 1
                    ReDim Preserve MYTABLE(6, KMAT)
                    MYTABLE(0, KMAT) = "Tangent Pile"
                    mySTR3 = T.Crews(CrewsTOT).SubCrews(m).Crews(w).Name
                    If mySTR3.Length > nCharacters Then
                        mySTR3 = mySTR3.Substring(0, nCharacters)
                    End If
                    MYTABLE(1, KMAT) = mySTR3
                    MYTABLE(2, KMAT) = System.Math.Round(T.Crews(CrewsTOT).SubCrews(m).Crews(w).INST, 3)
                    MYTABLE(3, KMAT) = System.Math.Round(T.Crews(CrewsTOT).SubCrews(m).Crews(w).PROD, 3)
                    MYTABLE(4, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Crews(w).UN
                    MYTABLE(5, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Crews(w).DES
                    MYTABLE(6, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Ncrews(w)
                Next w

            ' Slurry walls and soil-cement walls both list the soil trench subcrew (6) and the
            ' rock trench subcrew (7).
            Case 4 ' SLURRY WALL
                m = 6
                nCrews = T.Crews(CrewsTOT).SubCrews(m).Crews.GetUpperBound(0)
                For w = 0 To nCrews
                    KMAT = KMAT + 1
                    ReDim Preserve MYTABLE(6, KMAT)
                    MYTABLE(0, KMAT) = "Trench. soil"
                    mySTR3 = T.Crews(CrewsTOT).SubCrews(m).Crews(w).Name
                    If mySTR3.Length > nCharacters Then
                        mySTR3 = mySTR3.Substring(0, nCharacters)
                    End If
                    MYTABLE(1, KMAT) = mySTR3
                    MYTABLE(2, KMAT) = System.Math.Round(T.Crews(CrewsTOT).SubCrews(m).Crews(w).INST, 3)
                    MYTABLE(3, KMAT) = System.Math.Round(T.Crews(CrewsTOT).SubCrews(m).Crews(w).PROD, 3)
                    MYTABLE(4, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Crews(w).UN
                    MYTABLE(5, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Crews(w).DES
                    MYTABLE(6, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Ncrews(w)
                Next w
                m = 7
                nCrews = T.Crews(CrewsTOT).SubCrews(m).Crews.GetUpperBound(0)
                For w = 0 To nCrews
                    KMAT = KMAT + 1
                    ReDim Preserve MYTABLE(6, KMAT)
                    MYTABLE(0, KMAT) = "Trench. rock"
                    mySTR3 = T.Crews(CrewsTOT).SubCrews(m).Crews(w).Name
                    If mySTR3.Length > nCharacters Then
                        mySTR3 = mySTR3.Substring(0, nCharacters)
                    End If
                    MYTABLE(1, KMAT) = mySTR3
                    MYTABLE(2, KMAT) = System.Math.Round(T.Crews(CrewsTOT).SubCrews(m).Crews(w).INST, 3)
                    MYTABLE(3, KMAT) = System.Math.Round(T.Crews(CrewsTOT).SubCrews(m).Crews(w).PROD, 3)
                    MYTABLE(4, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Crews(w).UN
                    MYTABLE(5, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Crews(w).DES
                    MYTABLE(6, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Ncrews(w)
                Next w
            Case 5 ' SOIL CEMENT WALL
                m = 6
                nCrews = T.Crews(CrewsTOT).SubCrews(m).Crews.GetUpperBound(0)
                For w = 0 To nCrews
                    KMAT = KMAT + 1
                    ReDim Preserve MYTABLE(6, KMAT)
                    MYTABLE(0, KMAT) = "Trench. soil"
                    mySTR3 = T.Crews(CrewsTOT).SubCrews(m).Crews(w).Name
                    If mySTR3.Length > nCharacters Then
                        mySTR3 = mySTR3.Substring(0, nCharacters)
                    End If
                    MYTABLE(1, KMAT) = mySTR3
                    MYTABLE(2, KMAT) = System.Math.Round(T.Crews(CrewsTOT).SubCrews(m).Crews(w).INST, 3)
                    MYTABLE(3, KMAT) = System.Math.Round(T.Crews(CrewsTOT).SubCrews(m).Crews(w).PROD, 3)
                    MYTABLE(4, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Crews(w).UN
                    MYTABLE(5, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Crews(w).DES
                    MYTABLE(6, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Ncrews(w)
                Next w
                m = 7
                nCrews = T.Crews(CrewsTOT).SubCrews(m).Crews.GetUpperBound(0)
                For w = 0 To nCrews
                    KMAT = KMAT + 1
                    ReDim Preserve MYTABLE(6, KMAT)
                    MYTABLE(0, KMAT) = "Trench. rock"
                    mySTR3 = T.Crews(CrewsTOT).SubCrews(m).Crews(w).Name
                    If mySTR3.Length > nCharacters Then
                        mySTR3 = mySTR3.Substring(0, nCharacters)
                    End If
                    MYTABLE(1, KMAT) = mySTR3
                    MYTABLE(2, KMAT) = System.Math.Round(T.Crews(CrewsTOT).SubCrews(m).Crews(w).INST, 3)
                    MYTABLE(3, KMAT) = System.Math.Round(T.Crews(CrewsTOT).SubCrews(m).Crews(w).PROD, 3)
                    MYTABLE(4, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Crews(w).UN
                    MYTABLE(5, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Crews(w).DES
                    MYTABLE(6, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Ncrews(w)
                Next w
        End Select

        'Draw construction team EXCAVATION crew(s)
        CrewsTOT = 1
        nCrews = T.Crews(CrewsTOT).SubCrews.GetUpperBound(0)
        For m = 0 To nCrews

            KCREW = T.Crews(CrewsTOT).SubCrews(m).Crews.GetUpperBound(0)
            For w = 0 To KCREW
                KMAT = KMAT + 1
                ReDim Preserve MYTABLE(6, KMAT)
                ' Excavation subcrews are labelled by position: 0 soil, 1 rock, 2 backfill, 3
                ' hauling. Any position beyond 3 gets an empty type cell.
                Select Case m
                    Case = 0
                        ' soil excavation
                        MYTABLE(0, KMAT) = "Soil exc."
                    Case = 1
                        ' rock excavation
                        MYTABLE(0, KMAT) = "Rock exc."
                    Case = 2
                        ' backfill
                        MYTABLE(0, KMAT) = "Backfill"
                    Case = 3
                        ' hauling
                        MYTABLE(0, KMAT) = "Hauling"

                End Select
                mySTR3 = T.Crews(CrewsTOT).SubCrews(m).Crews(w).Name
                If mySTR3.Length > nCharacters Then
                    mySTR3 = mySTR3.Substring(0, nCharacters)
                End If
                MYTABLE(1, KMAT) = mySTR3
                MYTABLE(2, KMAT) = System.Math.Round(T.Crews(CrewsTOT).SubCrews(m).Crews(w).INST, 3)
                MYTABLE(3, KMAT) = System.Math.Round(T.Crews(CrewsTOT).SubCrews(m).Crews(w).PROD, 3)
                MYTABLE(4, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Crews(w).UN
                MYTABLE(5, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Crews(w).DES
                MYTABLE(6, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Ncrews(w)
            Next w
        Next m

        'Draw construction team SUPPORTS crew(s)
        CrewsTOT = 2
        nCrews = T.Crews(CrewsTOT).SubCrews.GetUpperBound(0)
        For m = 0 To nCrews

            KCREW = T.Crews(CrewsTOT).SubCrews(m).Crews.GetUpperBound(0)
            For w = 0 To KCREW
                KMAT = KMAT + 1
                ReDim Preserve MYTABLE(6, KMAT)
                ' Support subcrews are labelled by position: 0 soil tiebacks, 1 rock tiebacks, 2
                ' struts and wales, 3 slabs.
                Select Case m
                    Case = 0
                        ' soil tieback (grout)
                        MYTABLE(0, KMAT) = "Tiebacks soil"
                    Case = 1
                        ' rock tieback (grout)
                        MYTABLE(0, KMAT) = "Tiebacks rock"
                    Case = 2
                        ' struts,wales
                        MYTABLE(0, KMAT) = "Struts & wales"
                    Case = 3
                        ' slabs
                        MYTABLE(0, KMAT) = "Slabs"

                End Select
                mySTR3 = T.Crews(CrewsTOT).SubCrews(m).Crews(w).Name
                If mySTR3.Length > nCharacters Then
                    mySTR3 = mySTR3.Substring(0, nCharacters)
                End If
                MYTABLE(1, KMAT) = mySTR3
                MYTABLE(2, KMAT) = System.Math.Round(T.Crews(CrewsTOT).SubCrews(m).Crews(w).INST, 3)
                MYTABLE(3, KMAT) = System.Math.Round(T.Crews(CrewsTOT).SubCrews(m).Crews(w).PROD, 3)
                MYTABLE(4, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Crews(w).UN
                MYTABLE(5, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Crews(w).DES
                MYTABLE(6, KMAT) = T.Crews(CrewsTOT).SubCrews(m).Ncrews(w)
            Next w
        Next m
        ' The rows run from 0 to the last row index, so both header rows are drawn with the crew
        ' rows.
        MyYo += DrawTableP(target, True, 0, MYTABLE.GetUpperBound(1), 1, MyXo, MyYo, MYTABLE, True, TITLE, MyFontSize)

    End Sub

    ''' <summary>
    ''' All text goes out in one DrawString call at MyXo, MyYo. MyYo is not advanced here, so the
    ''' caller must leave room below this block.
    ''' </summary>
    Public Sub Draw_ContructionTeamDATA(ByRef target As PrintPageEventArgs, ByRef MyFontSize As Integer, ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByRef ST() As Stage, ByRef T As ConstructionTeam, ByRef C As COST, ByVal MyXo As Integer, ByRef MyYo As Integer, ByRef MyI As ProjectInformation)
        '******************************************************************
        ' DEEP EXCAVATION CONSTRUCTION TEAM TEXT
        '******************************************************************
        Dim G As Graphics
        Dim I, J As Integer
        G = target.Graphics
        Dim pn As New Pen(Color.Black)
        Dim myFont As Font
        Dim myBrush As New SolidBrush(Color.Black)

        pn.Width = 1
        myFont = New Font("Arial", MyFontSize, FontStyle.Regular)
        Dim MyBrushRgb As New SolidBrush(Color.Black)
        Dim mySTR As String
        Dim CUR As String
        Dim mySTR2 As String

        CUR = DEEP_COST(0).CUR.DES
        ' mySTR2 is the area unit printed after the EF0 and EF1 values.
        Select Case MyI.UnitSystem
            Case 1 ' "English" system
                mySTR2 = " ft^2"
            Case 2 ' Metric system

                mySTR2 = " m^2"
        End Select




        mySTR = "WORK SHIFTS, OVERTIME FACTORS, & EFFICIENCY OPTIONS" & vbCrLf

        mySTR = mySTR & "Work shifts during Mon-Fri: " & T.SHIFTS_REG & vbCrLf
        ' Saturday and Sunday shift counts are listed only when work on that day is enabled.
        If T.SAT_WORK = True Then mySTR = mySTR & "Work shifts during Saturdays: " & T.SHIFTS_SAT & vbCrLf
        If T.SUN_WORK = True Then mySTR = mySTR & "Work shifts during Sundays: " & T.SHIFTS_SUN & vbCrLf
        If T.OVER_REG_USE = True Then mySTR = mySTR & "Overtime factor (beyond 1st shift) for Mon-Fri: " & T.OVER_REG & vbCrLf
        If T.OVER_SAT_USE = True Then mySTR = mySTR & "Overtime factor for Saturday shifts: " & T.OVER_SAT & vbCrLf
        If T.OVER_SUN_USE = True Then mySTR = mySTR & "Overtime factor for Sunday shifts: " & T.OVER_SUN & vbCrLf

        ' SHIFT_EFF_USE and SHIFT_EFF are read at indexes 0 to 2, so both arrays need at least
        ' three entries.
        If T.SHIFT_EFF_USE(0) = True Then mySTR = mySTR & "Work efficiency for Mon-Fri 2nd shift overtime: " & T.SHIFT_EFF(0) & vbCrLf
        If T.SHIFT_EFF_USE(1) = True Then mySTR = mySTR & "Work efficiency for Mon-Fri 3rd shift overtime: " & T.SHIFT_EFF(1) & vbCrLf
        If T.SHIFT_EFF_USE(2) = True Then mySTR = mySTR & "Work efficiency for Weekend shifts: " & T.SHIFT_EFF(2) & vbCrLf

        ' efficiency options
        If T.Crews(0).UseEFF = True Then
            mySTR = mySTR & "Wall crew area efficiency option is used." & vbCrLf
            mySTR = mySTR & "Zero wall production efficiency at: " & Math.Round(T.Crews(0).EF0, 3) & mySTR2 & "/crew, 100% efficiency at " & Math.Round(T.Crews(0).EF1, 3) & mySTR2 & "/crew" & vbCrLf
        End If

        ' Efficiency thresholds are read from Crews(1) and Crews(2), so T.Crews needs at least
        ' three general crews.
        If T.Crews(1).UseEFF = True Then
            mySTR = mySTR & "Excavation crews area efficiency option is used." & vbCrLf
            mySTR = mySTR & "Zero excavation production efficiency at: " & Math.Round(T.Crews(1).EF0, 3) & mySTR2 & "/crew, 100% efficiency at " & Math.Round(T.Crews(1).EF1, 3) & mySTR2 & "/crew" & vbCrLf
        End If

        If T.Crews(2).UseEFF = True Then
            mySTR = mySTR & "Support (tieback/struts/slabs) crew area efficiency option is used." & vbCrLf
            mySTR = mySTR & "Zero support production efficiency at: " & Math.Round(T.Crews(2).EF0, 3) & mySTR2 & "/crew, 100% efficiency at " & Math.Round(T.Crews(2).EF1, 3) & mySTR2 & "/crew" & vbCrLf
        End If


        mySTR = mySTR & vbCrLf

        mySTR = mySTR & "AUTOSCHEDULING TIME & COST OPTIONS" & vbCrLf
        If T.Use_Wall_CONC_Delay = True Then mySTR = mySTR & "Wall costruction finish date for walls using concrete is delayed by " & System.Math.Round(T.Slabs_Tcuring, 3) & " days for curing." & vbCrLf
        If T.Use_Wall_Delay_ALL = True Then mySTR = mySTR & "Stage 1 start date as defined by user is offset by " & System.Math.Round(T.Wall_Tdelay, 3) & " days, from end of Stage 0" & vbCrLf
        If T.Use_EXC_Overlap = True Then mySTR = mySTR & "Excavation crews start work " & System.Math.Round(T.EXC_Toverlap, 3) & " days before supports for stage are completed." & vbCrLf
        If T.SLABS_UseCuring = True Then mySTR = mySTR & "Slab construction is delayed by " & System.Math.Round(T.Slabs_Tcuring, 3) & " days for curing." & vbCrLf
        If T.EXC_ChargeDownTime = True Then mySTR = mySTR & "Downtime (0% production) is charged for either excavation or hauling crews when the other is idle" & vbCrLf
        If T.TB_ChargeDownTime = True Then mySTR = mySTR & "Downtime (0% production) is charged for tieback crews when they are idle." & vbCrLf

        Dim nStages As Integer
        Dim mySTR0 As String

        ' ST must hold at least one stage. Only stages with UseAutoSchedule set are listed.
        nStages = ST.GetUpperBound(0)
        mySTR = mySTR & vbCrLf
        mySTR = mySTR & "AUTOSCHEDULING & COST ESTIMATION BASED ON CREW OPTIONS USED FOR STAGES:" & vbCrLf

        mySTR0 = "Stages #: "
        For i = 0 To nStages
            If ST(i).UseAutoSchedule = True Then
                ' Every listed stage but the last gets a trailing " ," separator, and the last
                ' stage ends the line.
                If i < nStages Then
                    mySTR0 += CStr(i) & " ,"
                Else
                    mySTR0 += CStr(i) & vbCrLf
                End If

                ' When the pending line passes 60 characters it is flushed and restarted, so long
                ' stage lists wrap over several lines.
                If mySTR0.Length > 60 And i < nStages Then
                    mySTR += mySTR0 & vbCrLf
                    mySTR0 = "Stages #: "
                End If

                If i = nStages Then
                    mySTR += mySTR0 & vbCrLf
                End If
            End If
        Next i
        If Not ST(nStages).UseAutoSchedule AndAlso mySTR0.Length > "Stages #: ".Length Then
            mySTR += mySTR0.TrimEnd(" "c, ","c) & vbCrLf
        End If

        G.DrawString(mySTR, myFont, myBrush, MyXo, MyYo)
        myFont.Dispose()
        myBrush.Dispose()
        MyBrushRgb.Dispose()
        pn.Dispose()

    End Sub

    ''' <summary>
    ''' For nGEN = 0, nSUB is not used: the wall type and pile or sheet type pick the subcrew. For
    ''' nGEN 1 and 2, nSUB picks it. Each average is rounded to 3 decimals before it overwrites the
    ''' matching unit cost in C.
    ''' </summary>
    Public Sub Pass_SelectedCrews_ToBasicCost(ByRef nGEN As Integer, ByRef nSUB As Integer,
                                              ByRef MyW As Wall, ByRef T As ConstructionTeam, ByRef C As COST)
        '*************************************************************************************************
        '   This Subroutine passes the selected crews to the active basic cost condition (unit cost file).
        '   It basically averages the unit cost of the crews and loads this average unit cost
        '   in each crew type. Note that if it is called from the crew creator after reading a
        '   specific cost file, it will pass the crews to the existing basic unit cost condition
        '   (Unit cost file for DEEP or SEEP analyses).
        '*************************************************************************************************

        Dim Icost As Double
        Dim KSPT As Integer

        Select Case nGEN
            Case = 0
                Select Case MyW.WallType
                    Case 0
                        Select Case C.C_WALL.SP_Type
                            Case 0
                                KSPT = 0
                            Case 1
                                KSPT = 1

                        End Select
                        ' KSPT 0 or 1 is used directly as the index into SP_INST.
                        Icost = System.Math.Round(SubCrewAverageCost(T.Crews(nGEN).SubCrews(KSPT)), 3)
                        C.C_WALL.SP_INST(KSPT) = Icost

                    Case 1
                        Select Case C.C_WALL.SHP_Type
                            Case 0
                                ' Sheet pile subcrews 2 and 3 map to SHP_INST entries 0 and 1.
                                KSPT = 2
                                Icost = System.Math.Round(SubCrewAverageCost(T.Crews(nGEN).SubCrews(KSPT)), 3)
                                C.C_WALL.SHP_INST(0) = Icost
                            Case 1
                                KSPT = 3
                                Icost = System.Math.Round(SubCrewAverageCost(T.Crews(nGEN).SubCrews(KSPT)), 3)
                                C.C_WALL.SHP_INST(1) = Icost

                        End Select

                    Case 2
                        ' secant pile
                        KSPT = 4
                        Icost = System.Math.Round(SubCrewAverageCost(T.Crews(nGEN).SubCrews(KSPT)), 3)
                        ' Secant and tangent piles share SCP_INST: index 0 is secant, index 1 is
                        ' tangent.
                        C.C_WALL.SCP_INST(0) = Icost

                    Case 3
                        ' tangent pile
                        KSPT = 5
                        Icost = System.Math.Round(SubCrewAverageCost(T.Crews(nGEN).SubCrews(KSPT)), 3)
                        C.C_WALL.SCP_INST(1) = Icost
                    Case 4
                        ' conventional slurry wall
                        KSPT = 6
                        Icost = System.Math.Round(SubCrewAverageCost(T.Crews(nGEN).SubCrews(KSPT)), 3)
                        C.C_WALL.SW_Trench_SOIL = Icost
                        KSPT = 7
                        Icost = System.Math.Round(SubCrewAverageCost(T.Crews(nGEN).SubCrews(KSPT)), 3)
                        C.C_WALL.SW_Trench_ROCK = Icost

                    ' CSM walls write the same two trench costs as conventional slurry walls.
                    Case 5
                        ' CSM (soil-cement mixing) slurry wall
                        KSPT = 6
                        Icost = System.Math.Round(SubCrewAverageCost(T.Crews(nGEN).SubCrews(KSPT)), 3)
                        C.C_WALL.SW_Trench_SOIL = Icost
                        KSPT = 7
                        Icost = System.Math.Round(SubCrewAverageCost(T.Crews(nGEN).SubCrews(KSPT)), 3)
                        C.C_WALL.SW_Trench_ROCK = Icost
                End Select
            Case = 1
                Select Case nSUB
                    Case = 0
                        ' Soil excavation
                        Icost = System.Math.Round(SubCrewAverageCost(T.Crews(nGEN).SubCrews(nSUB)), 3)
                        C.C_EXC.S_L = Icost
                    Case = 1
                        ' Rock excavation
                        Icost = System.Math.Round(SubCrewAverageCost(T.Crews(nGEN).SubCrews(nSUB)), 3)
                        C.C_EXC.R_L = Icost
                    Case = 2
                        ' Backfill excavation
                        Icost = System.Math.Round(SubCrewAverageCost(T.Crews(nGEN).SubCrews(nSUB)), 3)
                        C.C_EXC.B_L = Icost
                    Case = 3
                        ' Haul excavation
                        Icost = System.Math.Round(SubCrewAverageCost(T.Crews(nGEN).SubCrews(nSUB)), 3)
                        C.C_EXC.H_E = Icost
                End Select

            Case = 2
                Select Case nSUB
                    ' Supports cases 0 and 1 make the same two writes: subcrew 0 goes to SC at
                    ' S_Type and subcrew 1 goes to RC at R_Type. Either call therefore refreshes
                    ' both costs.
                    Case = 0
                        ' soil tiebacks
                        Icost = System.Math.Round(SubCrewAverageCost(T.Crews(nGEN).SubCrews(0)), 3)
                        C.C_TB.SC(C.C_TB.S_Type) = Icost
                        ' grouting cost
                        Icost = System.Math.Round(SubCrewAverageCost(T.Crews(nGEN).SubCrews(1)), 3)
                        C.C_TB.RC(C.C_TB.R_Type) = Icost

                    Case = 1
                        ' rock tiebacks
                        Icost = System.Math.Round(SubCrewAverageCost(T.Crews(nGEN).SubCrews(0)), 3)
                        C.C_TB.SC(C.C_TB.S_Type) = Icost
                        ' grouting cost
                        Icost = System.Math.Round(SubCrewAverageCost(T.Crews(nGEN).SubCrews(1)), 3)
                        C.C_TB.RC(C.C_TB.R_Type) = Icost
                    Case = 2
                        ' struts and walers
                        Icost = System.Math.Round(SubCrewAverageCost(T.Crews(nGEN).SubCrews(2)), 3)
                        C.C_STR.INST = Icost
                        C.C_WALE.INST = Icost

                    Case = 3
                        ' slabs
                        Icost = System.Math.Round(SubCrewAverageCost(T.Crews(nGEN).SubCrews(3)), 3)
                        C.C_SLB.C_INST = Icost
                End Select
        End Select

    End Sub

    ''' <summary>
    ''' Returns the production-weighted mean of INST, weighted by PROD times the number of crews.
    ''' Material cost is never included. For example, with INST 1000, PROD 50, 2 crews and INST
    ''' 1500, PROD 100, 1 crew: Top = 100000 + 150000 = 250000, Bottom = 100 + 100 = 200, and the
    ''' result is 1250.
    ''' </summary>
    Public Function SubCrewAverageCost(ByRef S As SubCrew) As Double
        '***********************************************************************
        '   This function computes the average unit cost for available subcrews of a
        '   specific excavation, tieback-grouting, strut, wall crew, etc...
        '   This average cost function is passed to the crew cost analysis.
        '   For the estimation of the overall cost in such a group of crews we are only using
        '   the average daily cost excluding material costs.
        '***********************************************************************

        Dim I As Integer
        Dim KS As Integer

        KS = S.Crews.GetUpperBound(0)
        Dim Top As Double
        Dim Bottom As Double
        Dim Y As Double

        Top = 0
        Bottom = 0

        ' A crew with zero production or zero crews adds nothing to Top or Bottom, so it has no
        ' effect on the average.
        For I = 0 To KS
            Top = Top + S.Crews(I).INST * S.Crews(I).PROD * S.Ncrews(I)
            Bottom = Bottom + S.Crews(I).PROD * S.Ncrews(I)

        Next I
        Try
            ' When the total weighted production is zero, for example with no crews or all crews
            ' idle, 0 is returned instead of a division by zero.
            If Bottom = 0 Then
                Y = 0.0
            Else
                Y = Top / Bottom
            End If

        Catch ex As Exception
            Y = 0.0
        End Try
        ' reset the results (average cost function)
        ' Avoids decimals or round off and do it where the function is used
        SubCrewAverageCost = Y

    End Function

#End Region

End Module
