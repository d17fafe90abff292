' Builds and prints the per-stage cost tables for a wall and for its supports. Each routine fills
' a two-dimensional string grid indexed as (column, row), with six columns: item, unit, quantity,
' material cost, installation or labor cost and total. Row 0 holds the headers and row 1 holds the
' currency captions. Rows from 2 onward are cost lines read from the StageCost values. The grid is
' trimmed to the rows actually used and passed to DrawTableP. The height DrawTableP returns is
' added to the ByRef vertical cursor, so the caller can draw the next table below this one on the
' same page.
Imports NORNETO.ModMain
Imports ZedGraph
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Partial Module MOD_COST

#Region "PRINT COSTS"
    ''' <summary>
    ''' Prints the wall cost table for one stage. Which rows appear depends on MyW.WallType, and
    ''' every variant ends with a "Total Wall Costs" row. The grid is preallocated with rows 0 to
    ''' 10. The longest variants (types 4 and 5) stop at row 6, so the row cursor n always stays
    ''' inside the bounds. After the grid is trimmed with ReDim Preserve, which can resize only the
    ''' last (row) dimension, MyYo is advanced by the drawn table height.
    ''' </summary>
    Public Sub Draw_WallCostTableP(ByRef target As PrintPageEventArgs, ByRef MyFontSize As Integer, ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByRef MyN As Integer,
                                  ByRef SC As StageCost, ByRef C As COST, ByRef MyW As Wall, ByVal MyXo As Integer, ByRef MyYo As Integer, ByRef MyI As MODprojectInfo.ProjectInformation)

        '-------------------
        Dim MyMaterial(5, 10) As String
        ' n is the row cursor. Each section increments it before writing a row, so n always points
        ' at the last filled row.
        Dim i, n As Integer
        Dim Unit1 As String
        Dim aria, Lun As String
        Dim MyLengthUnit, MyMassUnit As String
        Dim MyTitle As String

        ' Unit system 1 gives imperial labels and unit system 2 gives metric labels. Any other
        ' value leaves these label strings unassigned (Nothing), so the unit cells receive
        ' Nothing.
        Select Case MyI.UnitSystem
            Case 1
                aria = "ft2"
                Unit1 = "C.Y"
                Lun = "ft3"
                MyLengthUnit = "ft"
                MyMassUnit = "Tons"

            Case 2
                aria = "m2"
                Unit1 = "m3"
                Lun = "m3"
                MyLengthUnit = "m"
                MyMassUnit = "Tons"

        End Select
        ' The stage number is concatenated into the title, e.g. MyN = 3 gives "Wall Costs Stage
        ' 3".
        MyTitle = "Wall Costs Stage " & MyN
        ' The header row is fixed; only the data rows below it vary with the wall type.
        MyMaterial(0, 0) = "Item"
        MyMaterial(1, 0) = "Unit"
        MyMaterial(2, 0) = "Quantity"
        MyMaterial(3, 0) = "Material"
        MyMaterial(4, 0) = "Installation"
        MyMaterial(5, 0) = "Total"
        '----------------------------------------------------------------------
        n = 1
        ' The second row labels the three cost columns with the currency description from
        ' C.CUR.DES. It is printed as part of the grid, directly under the headers.
        MyMaterial(0, n) = "Description"
        MyMaterial(1, n) = " - "
        MyMaterial(2, n) = " "
        MyMaterial(3, n) = "Cost (" & C.CUR.DES & ")"
        MyMaterial(4, n) = "Cost (" & C.CUR.DES & ")"
        MyMaterial(5, n) = "Cost (" & C.CUR.DES & ")"
        'SOLDIER PILE or DIAPHRAM WALL STEEL
        Select Case MyW.WallType
            ' This type produces a steel row and a lagging row. A third concrete row is added only
            ' when C.C_WALL.SP_Type equals 1, so the table ends at row 4 or row 5.
            Case 0 'Soldier + Lagging + Concrete
                '#1
                n += 1

                MyMaterial(0, n) = "Soldier piles"
                ' If reading the beam description throws (for example, when no beam is assigned),
                ' the exception is swallowed and the cell keeps only its base label.
                Try
                    MyMaterial(0, n) += MyW.Beam.DES
                Catch ex As Exception

                End Try

                ' Appends the total steel length rounded to 2 decimals with the length unit, e.g.
                ' 153.456 becomes " Total Length= 153.46 ft".
                Try
                    MyMaterial(0, n) += " Total Length= " & Math.Round(SC.Qwall_Steel_L, 2) & " " & MyLengthUnit

                Catch ex As Exception

                End Try

                MyMaterial(1, n) = MyMassUnit
                ' Math.Round returns a Double that is implicitly converted to a string cell, e.g.
                ' 12.346 rounded to 1 place is stored as "12.3".
                MyMaterial(2, n) = Math.Round(SC.Qwall_Steel_W, 1)

                MyMaterial(3, n) = Math.Round(SC.Cwall_MAT_Steel, 1)
                MyMaterial(4, n) = Math.Round(SC.Cwall_INST_Steel, 1)
                ' The total column is the sum of material and installation, rounded after adding,
                ' so it can differ by 0.1 from the sum of the two rounded cells.
                MyMaterial(5, n) = Math.Round(SC.Cwall_MAT_Steel + SC.Cwall_INST_Steel, 1)
                '#2
                n += 1
                MyMaterial(0, n) = "Lagging"
                MyMaterial(1, n) = aria
                MyMaterial(2, n) = Math.Round(SC.Qwall_Lagging_A, 1)
                MyMaterial(3, n) = Math.Round(SC.Cwall_MAT_Lagging, 1)
                MyMaterial(4, n) = Math.Round(SC.Cwall_INST_Lagging, 1)
                MyMaterial(5, n) = Math.Round(SC.Cwall_MAT_Lagging + SC.Cwall_INST_Lagging, 1)
                '#3
                If C.C_WALL.SP_Type = 1 Then
                    ' Concrete uses the volume unit (Unit1). The installation cell shows a dash
                    ' while the total adds both cost fields.
                    n += 1
                    MyMaterial(0, n) = "Drilled Piles/Concrete"
                    MyMaterial(1, n) = Unit1
                    MyMaterial(2, n) = Math.Round(SC.Qwall_Conc_V, 1)
                    MyMaterial(3, n) = Math.Round(SC.Cwall_MAT_Conc, 1)
                    MyMaterial(4, n) = " - "
                    MyMaterial(5, n) = Math.Round(SC.Cwall_MAT_Conc + SC.Cwall_INST_Conc, 1)
                End If

            ' Sheet piles produce a single row, so with the total row the grid is trimmed to rows
            ' 0 to 3.
            Case 1 'SheetPiles
                n += 1
                MyMaterial(0, n) = "Sheet Pile"
                MyMaterial(1, n) = MyMassUnit
                MyMaterial(2, n) = Math.Round(SC.Qwall_Sheet_W, 1)
                MyMaterial(3, n) = Math.Round(SC.Cwall_MAT_Sheet, 1)
                MyMaterial(4, n) = Math.Round(SC.Cwall_INST_Sheet, 1)
                MyMaterial(5, n) = Math.Round(SC.Cwall_MAT_Sheet + SC.Cwall_INST_Sheet, 1)

            ' The steel row follows the soldier pile layout, including the guarded
            ' beam-description suffix. It is followed by a concrete row.
            Case 2 '' SECANT PILES
                '#1
                n += 1
                MyMaterial(0, n) = "Secant Piles "
                Try
                    MyMaterial(0, n) += MyW.Beam.DES
                Catch ex As Exception

                End Try

                Try
                    MyMaterial(0, n) += " Total Length= " & Math.Round(SC.Qwall_Steel_L, 2) & " " & MyLengthUnit

                Catch ex As Exception

                End Try

                MyMaterial(1, n) = MyMassUnit
                MyMaterial(2, n) = Math.Round(SC.Qwall_Steel_W, 1)
                MyMaterial(3, n) = Math.Round(SC.Cwall_MAT_Steel, 1)
                MyMaterial(4, n) = Math.Round(SC.Cwall_INST_Steel, 1)
                MyMaterial(5, n) = Math.Round(SC.Cwall_MAT_Steel + SC.Cwall_INST_Steel, 1)
                '#2
                n += 1
                MyMaterial(0, n) = "Concrete"
                MyMaterial(1, n) = Unit1
                MyMaterial(2, n) = Math.Round(SC.Qwall_Conc_V, 1)
                MyMaterial(3, n) = Math.Round(SC.Cwall_MAT_Conc, 1)
                MyMaterial(4, n) = " - "
                MyMaterial(5, n) = Math.Round(SC.Cwall_MAT_Conc + SC.Cwall_INST_Conc, 1)

            ' Same two-row layout as the secant pile case, with a different item label.
            Case 3 ''CONTIGUOUS PILES
                '#1
                n += 1
                MyMaterial(0, n) = "Contiguous Piles "
                Try
                    MyMaterial(0, n) += MyW.Beam.DES
                Catch ex As Exception

                End Try

                Try
                    MyMaterial(0, n) += " Total Length= " & Math.Round(SC.Qwall_Steel_L, 2) & " " & MyLengthUnit

                Catch ex As Exception

                End Try

                MyMaterial(1, n) = MyMassUnit
                MyMaterial(2, n) = Math.Round(SC.Qwall_Steel_W, 1)
                MyMaterial(3, n) = Math.Round(SC.Cwall_MAT_Steel, 1)
                MyMaterial(4, n) = Math.Round(SC.Cwall_INST_Steel, 1)
                MyMaterial(5, n) = Math.Round(SC.Cwall_MAT_Steel + SC.Cwall_INST_Steel, 1)
                '#2
                n += 1
                MyMaterial(0, n) = "Concrete"
                MyMaterial(1, n) = Unit1
                MyMaterial(2, n) = Math.Round(SC.Qwall_Conc_V, 1)
                MyMaterial(3, n) = Math.Round(SC.Cwall_MAT_Conc, 1)
                MyMaterial(4, n) = " - "
                MyMaterial(5, n) = Math.Round(SC.Cwall_MAT_Conc + SC.Cwall_INST_Conc, 1)

            ' Diaphragm walls produce four rows: rebar, soil trenching, rock trenching and tremie
            ' concrete.
            Case 4 '' DIAPHRAGM WALLS
                '#1
                n += 1
                MyMaterial(0, n) = "Steel Reinforcement"

                MyMaterial(1, n) = MyMassUnit
                MyMaterial(2, n) = Math.Round(SC.Qwall_Rebar_W, 1)

                MyMaterial(3, n) = Math.Round(SC.Cwall_MAT_Rebar, 1)
                MyMaterial(4, n) = Math.Round(SC.Cwall_INST_Rebar, 1)
                MyMaterial(5, n) = Math.Round(SC.Cwall_MAT_Rebar + SC.Cwall_INST_Rebar, 1)

                '#2
                n += 1
                MyMaterial(0, n) = "Trenching in Soil"
                MyMaterial(1, n) = Unit1
                MyMaterial(2, n) = Math.Round(SC.Qwall_Tremie_Vsoil, 1)
                MyMaterial(3, n) = " - "
                ' Trenching costs are rounded to whole currency units, with no decimals, unlike
                ' most other cost cells, which keep one decimal. Trenching rows have no material
                ' cost, so the total equals the installation cost.
                MyMaterial(4, n) = Math.Round(SC.Cwall_INST_TrenchSoil)
                MyMaterial(5, n) = Math.Round(SC.Cwall_INST_TrenchSoil)


                '#3
                n += 1
                MyMaterial(0, n) = "Trenching in Rock"
                MyMaterial(1, n) = Unit1
                MyMaterial(2, n) = Math.Round(SC.Qwall_Tremie_Vrock, 1)
                MyMaterial(3, n) = " - "
                MyMaterial(4, n) = Math.Round(SC.Cwall_INST_TrenchRock)
                MyMaterial(5, n) = Math.Round(SC.Cwall_INST_TrenchRock)

                '#4
                n += 1
                MyMaterial(0, n) = "Concrete Tremie Costs"
                MyMaterial(1, n) = Unit1
                MyMaterial(2, n) = Math.Round(SC.Qwall_Tremie_V, 1)
                MyMaterial(3, n) = Math.Round(SC.Cwall_MAT_Tremie, 1)
                MyMaterial(4, n) = Math.Round(SC.Cwall_INST_Tremie, 1)
                MyMaterial(5, n) = Math.Round(SC.Cwall_MAT_Tremie + SC.Cwall_INST_Tremie, 1)

            ' Uses the soldier pile steel row followed by the same three trenching and tremie rows
            ' as diaphragm walls.
            Case 5 'Solder Piles and Tremie
                '#1
                n += 1
                MyMaterial(0, n) = "Soldier Piles "
                Try
                    MyMaterial(0, n) += MyW.Beam.DES
                Catch ex As Exception

                End Try

                Try
                    MyMaterial(0, n) += " Total Length= " & Math.Round(SC.Qwall_Steel_L, 2) & " " & MyLengthUnit

                Catch ex As Exception

                End Try

                MyMaterial(1, n) = MyMassUnit
                MyMaterial(2, n) = Math.Round(SC.Qwall_Steel_W, 1)
                MyMaterial(3, n) = Math.Round(SC.Cwall_MAT_Steel, 1)
                MyMaterial(4, n) = Math.Round(SC.Cwall_INST_Steel, 1)
                MyMaterial(5, n) = Math.Round(SC.Cwall_MAT_Steel + SC.Cwall_INST_Steel, 1)


                '#2
                n += 1
                MyMaterial(0, n) = "Trenching in Soil"
                MyMaterial(1, n) = Unit1
                MyMaterial(2, n) = Math.Round(SC.Qwall_Tremie_Vsoil, 1)
                MyMaterial(3, n) = " - "
                MyMaterial(4, n) = Math.Round(SC.Cwall_INST_TrenchSoil)
                MyMaterial(5, n) = Math.Round(SC.Cwall_INST_TrenchSoil)

                '#3
                n += 1
                MyMaterial(0, n) = "Trenching in Rock"
                MyMaterial(1, n) = Unit1
                MyMaterial(2, n) = Math.Round(SC.Qwall_Tremie_Vrock, 1)
                MyMaterial(3, n) = " - "
                MyMaterial(4, n) = Math.Round(SC.Cwall_INST_TrenchRock)
                MyMaterial(5, n) = Math.Round(SC.Cwall_INST_TrenchRock)

                '#4
                n += 1
                MyMaterial(0, n) = "Concrete Tremie Costs"
                MyMaterial(1, n) = Unit1
                MyMaterial(2, n) = Math.Round(SC.Qwall_Tremie_V, 1)
                MyMaterial(3, n) = Math.Round(SC.Cwall_MAT_Tremie, 1)
                MyMaterial(4, n) = Math.Round(SC.Cwall_INST_Tremie, 1)
                MyMaterial(5, n) = Math.Round(SC.Cwall_MAT_Tremie + SC.Cwall_INST_Tremie, 1)

        End Select

        ' The totals row reads the aggregated StageCost fields rather than summing the rows above.
        ' The material total is rounded to a whole number, while the installation total and the
        ' overall total keep one decimal.
        n += 1
        MyMaterial(0, n) = "Total Wall Costs"
        MyMaterial(1, n) = " - "
        MyMaterial(2, n) = " - "
        MyMaterial(3, n) = Math.Round(SC.Cwall_MAT)
        MyMaterial(4, n) = Math.Round(SC.Cwall_INST, 1)
        MyMaterial(5, n) = Math.Round(SC.Cwall, 1)

        'end table unity dimension
        ReDim Preserve MyMaterial(5, n)


        '--------------------------------------------------------------
        MyYo += DrawTableP(target, True, 0, MyMaterial.GetUpperBound(1), 1, MyXo, MyYo, MyMaterial, True, MyTitle, MyFontSize)
        '--------------------------------------------------------------

    End Sub
    ''' <summary>
    ''' Prints the support cost table for one stage. Tiebacks, struts, slabs and wales are always
    ''' listed, whatever support types the stage actually uses. The grid is preallocated with rows 0
    ''' to 15. Twelve data rows are written, so the grid is trimmed to rows 0 to 12 before
    ''' DrawTableP draws it. The table height returned by DrawTableP is added to MyYo.
    ''' </summary>
    Public Sub Draw_SupportCostTableP(ByRef target As PrintPageEventArgs, ByRef MyFontSize As Integer, ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByRef MyN As Integer,
                                ByRef SC As StageCost, ByRef C As COST, ByVal MyXo As Integer, ByRef MyYo As Integer, ByRef MyI As MODprojectInfo.ProjectInformation)

        '-------------------
        Dim MyMaterial(5, 15) As String
        Dim i, n As Integer
        Dim Unit, Unit1, Unit2 As String 'LABELS VARIABLES
        Dim MyTitle As String


        ' Unit2 is the mass label, Unit is the length label and Unit1 is the volume label. As in
        ' the wall table, only unit systems 1 and 2 assign them.
        Select Case MyI.UnitSystem
            Case 1
                Unit2 = "Tons"
                Unit = "ft"
                Unit1 = "C.Y."
            Case 2
                Unit2 = "Ton"
                Unit = "m"
                Unit1 = "m3"

        End Select
        ' The header row uses "Labor" where the wall table uses "Installation". The currency
        ' caption row that follows is identical to the wall table's.
        MyTitle = "Support Costs Stage " & MyN
        MyMaterial(0, 0) = "Item"
        MyMaterial(1, 0) = "Unit"
        MyMaterial(2, 0) = "Quantity"
        MyMaterial(3, 0) = "Material"
        MyMaterial(4, 0) = "Labor"
        MyMaterial(5, 0) = "Total Cost"
        '-------------------------------------
        n = 1
        MyMaterial(0, n) = "Description"
        MyMaterial(1, n) = " - "
        MyMaterial(2, n) = " "
        MyMaterial(3, n) = "Cost (" & C.CUR.DES & ")"
        MyMaterial(4, n) = "Cost (" & C.CUR.DES & ")"
        MyMaterial(5, n) = "Cost (" & C.CUR.DES & ")"

        '-------------------------------------
        'PRESTRESSED GROUT ANCHOR
        '-------------------------------------
        'tiebacks
        n += 1
        ' Strand steel carries only material cost, so the labor cell is a dash and the total
        ' repeats the material cost.
        MyMaterial(0, n) = "Tieback Strands"
        MyMaterial(1, n) = Unit2
        MyMaterial(2, n) = Math.Round(SC.Qtb_Wsteel, 1)
        MyMaterial(3, n) = Math.Round(SC.Ctb_MAT_Steel, 1)
        MyMaterial(4, n) = " - "
        MyMaterial(5, n) = Math.Round(SC.Ctb_MAT_Steel, 1)

        n += 1
        MyMaterial(0, n) = "Tieback Grout"
        MyMaterial(1, n) = Unit1
        MyMaterial(2, n) = Math.Round(SC.Qtb_Vgrout, 1)
        MyMaterial(3, n) = Math.Round(SC.Ctb_MAT_Grout, 1)
        MyMaterial(4, n) = Math.Round(SC.Ctb_INST_Grout, 1)
        MyMaterial(5, n) = Math.Round(SC.Ctb_MAT_Grout + SC.Ctb_INST_Grout, 1)

        ' Drilled length rows carry only labor cost, so their total equals the installation value.
        n += 1
        MyMaterial(0, n) = "Tieback Drilled in Soil"
        MyMaterial(1, n) = Unit
        MyMaterial(2, n) = Math.Round(SC.Qtb_Lsoil, 1)
        MyMaterial(3, n) = " - "
        MyMaterial(4, n) = Math.Round(SC.Ctb_INST_Soil, 1)
        MyMaterial(5, n) = Math.Round(SC.Ctb_INST_Soil, 1)

        n += 1
        ' The rock length is rounded to 2 decimals, while the soil length uses 1 decimal.
        MyMaterial(0, n) = "Tieback Drilled in Rock"
        MyMaterial(1, n) = Unit
        MyMaterial(2, n) = Math.Round(SC.Qtb_Lrock, 2)
        MyMaterial(3, n) = " - "
        MyMaterial(4, n) = Math.Round(SC.CTB_INST_Rock, 1)
        MyMaterial(5, n) = Math.Round(SC.CTB_INST_Rock, 1)

        n += 1
        ' The number of header assemblies is a count, labelled "No.", and is shown with up to 2
        ' decimals because it is rounded like the other quantities.
        MyMaterial(0, n) = "Tieback Header Assemblies"
        MyMaterial(1, n) = "No."
        MyMaterial(2, n) = Math.Round(SC.Qtb_Nheader, 2)
        MyMaterial(3, n) = Math.Round(SC.Ctb_MAT_Header, 1)
        MyMaterial(4, n) = " - "
        MyMaterial(5, n) = Math.Round(SC.Ctb_MAT_Header, 1)

        n += 1
        ' The subtotal row uses the aggregated tieback fields Ctb_MAT and Ctb_INST rather than
        ' summing the rows above.
        MyMaterial(0, n) = "Tiebacks Total"
        MyMaterial(1, n) = Unit
        ' The quantity is the combined drilled length, e.g. 30.5 in soil plus 12.25 in rock gives
        ' 42.75.
        MyMaterial(2, n) = Math.Round(SC.Qtb_Lsoil + SC.Qtb_Lrock, 2)
        MyMaterial(3, n) = Math.Round(SC.Ctb_MAT, 1)
        MyMaterial(4, n) = Math.Round(SC.Ctb_INST, 1)
        MyMaterial(5, n) = Math.Round(SC.Ctb_INST + SC.Ctb_MAT, 1)

        n += 1
        ' The strut total comes from SC.Cstruts directly, not from adding the material and labor
        ' cells.
        MyMaterial(0, n) = "Struts"
        MyMaterial(1, n) = Unit2
        MyMaterial(2, n) = Math.Round(SC.Qstr_W, 1)
        MyMaterial(3, n) = Math.Round(SC.Cstr_MAT, 1)
        MyMaterial(4, n) = Math.Round(SC.Cstr_INST, 1)
        MyMaterial(5, n) = Math.Round(SC.Cstruts, 1)

        n += 1
        ' The concrete and rebar rows add their material and labor costs for the total. The "Slabs
        ' Total" row that follows uses the aggregated slab fields instead.
        MyMaterial(0, n) = "Slabs Concrete"
        MyMaterial(1, n) = Unit1
        MyMaterial(2, n) = Math.Round(SC.Qslab_Vconc, 1)
        MyMaterial(3, n) = Math.Round(SC.Cslab_MAT_Conc, 1)
        MyMaterial(4, n) = Math.Round(SC.Cslab_INST_Conc, 1)
        MyMaterial(5, n) = Math.Round(SC.Cslab_INST_Conc + SC.Cslab_MAT_Conc, 1)
        n += 1
        MyMaterial(0, n) = "Slabs Rebar"
        MyMaterial(1, n) = Unit2
        MyMaterial(2, n) = Math.Round(SC.Qslab_Wrebar, 1)
        MyMaterial(3, n) = Math.Round(SC.Cslab_MAT_Rebar, 1)
        MyMaterial(4, n) = Math.Round(SC.Cslab_INST_Rebar, 1)
        MyMaterial(5, n) = Math.Round(SC.Cslab_INST_Rebar + SC.Cslab_MAT_Rebar, 1)

        n += 1
        ' The slab subtotal's quantity repeats the concrete volume, so its unit is the volume
        ' label.
        MyMaterial(0, n) = "Slabs Total"
        MyMaterial(1, n) = Unit1
        MyMaterial(2, n) = Math.Round(SC.Qslab_Vconc, 1)
        MyMaterial(3, n) = Math.Round(SC.Cslab_MAT, 1)
        MyMaterial(4, n) = Math.Round(SC.Cslab_INST, 1)
        MyMaterial(5, n) = Math.Round(SC.Cslabs, 1)

        n += 1
        ' Wales are the last row written. With them, n reaches 12, and the grid is trimmed to that
        ' row before it is drawn.
        MyMaterial(0, n) = "Wales"
        MyMaterial(1, n) = Unit2
        MyMaterial(2, n) = Math.Round(SC.Qwales_W, 1)
        MyMaterial(3, n) = Math.Round(SC.Cwales_MAT, 1)
        MyMaterial(4, n) = Math.Round(SC.Cwales_INST, 1)
        MyMaterial(5, n) = Math.Round(SC.Cwales, 1)

        'end table unity dimension
        ReDim Preserve MyMaterial(5, n)
        '------------------------------------------------------
        MyYo += DrawTableP(target, True, 0, MyMaterial.GetUpperBound(1), 1, MyXo, MyYo, MyMaterial, True, MyTitle, MyFontSize)
        '------------------------------------------------------

    End Sub

#End Region
End Module
