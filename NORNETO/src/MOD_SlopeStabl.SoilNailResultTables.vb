' Builds string tables of soil nail results and fills a grid from them, and moves nails onto a
' ground surface or a facing. GenerateResultTable lays out one nail by stage, with quantities
' across the columns and stages down the rows. GenerateResultTableAllStages and
' GenerateResultTableOneStageAllNails lay out every nail of a design section at one stage, with
' quantities down the rows and nails across the columns. The first of these picks the stage with
' the lowest rotational safety factor; the second takes a stage index from the caller.
' PassResultsToGrid copies GenerateResultTable's array into a DataGridView. The per-stage arrays
' on SoilNail must already be filled by the calculation before any table is built, because the
' builders only read and round them.
Imports System.Windows.Forms
Imports DevExpress.XtraReports.UI
Imports ZedGraph
Imports System.Drawing.Drawing2D
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word

Partial Module MOD_SlopeStabl

    'SoilNails 
    Partial Class SoilNail
        ''' <summary>
        ''' Used as the column label, in the form "index: name", in the tables that list all nails.
        ''' </summary>
        Public Name As String
        Public S As Double                  'spacing
        Public IncludeShear As Boolean      'true to include shear 
        ''' <summary>
        ''' Per-stage flag. GenerateResultTable takes its upper bound as the number of stages minus
        ''' one, and every builder checks it before reading any other per-stage array.
        ''' </summary>
        Public IsActive() As Boolean
        ''' <summary>
        ''' Per-stage switch for the thickness-loss and percent-loss cells: when true they show
        ''' Tcorroded and CapLoss, and when false they show "N/A".
        ''' </summary>
        Public UseCapacityLoss() As Boolean
        ''' <summary>
        ''' Shown in the "% STR loss" cell, always rounded to 2 decimals rather than to a project
        ''' rounding setting.
        ''' </summary>
        Public CapLoss() As Double
        Public Tcorroded() As Double        'Capacity loss converted to force per unit length of the wall
        ''' <summary>
        ''' Besides being shown, its rounded sign decides whether Tc(4, stage) is shown or replaced
        ''' by "N/A".
        ''' </summary>
        Public Fx() As Double               'Force on the nail
        Public FxMAX() As Double            'Max Force on the nail
        ''' <summary>
        ''' The tables read rows 1 to 4 only. Rows 1, 2 and 3 appear under the titles C2, C3 and C4,
        ''' and row 4 under C4 LE, so each title number is one above the row index.
        ''' </summary>
        Public Tc(,) As Double              'Shear values 1: Castellari,2:Venezian,3:Hong,4:Ostermayer
        Public Tshear() As Double           'Shear transfer on slide surface
        ''' <summary>
        ''' Stored as Double but turned into an integer row index for kS, pu and Lo with CInt. CInt
        ''' rounds halves to even, so 1.5 gives 2 and 2.5 also gives 2.
        ''' </summary>
        Public IintShear() As Double        'interface material type for shear
        ''' <summary>
        ''' Indexed first by the interface row taken from IintShear and then by stage; pu and Lo use
        ''' the same layout.
        ''' </summary>
        Public kS(,) As Double              'Soil modulus
        Public Lo(,) As Double              'Lo
        Public pu(,) As Double              'Soil maximum lateral pressure
        Public IxxCalc() As Double
        Public SxxCalc() As Double
        ''' <summary>
        ''' Shown in the cell titled "Lateral pressure Po", next to pu in the "Ult. lateral pressure
        ''' Pu" cell.
        ''' </summary>
        Public Pult() As Double             'allowable lateral pressure = Min(pu,Po)
        Public PallGEO() As Double          'allowable geotechnical tension on nail 
        Public PultSTR() As Double          'tensile capacity
        Public PultSTRV() As Double         'shear capacity
        ''' <summary>
        ''' RepositionNail takes the facing path only when this is True, FacingIndex is at least 0
        ''' and the design section has a facing array.
        ''' </summary>
        Public ConnectToFacing As Boolean   'flag to toconnect nail to facing
        Public FacingIndex As Integer       'index to facing

        ''' <summary>
        ''' Fills S with one row per stage for this nail. Row 0 holds the titles, row 1 the units
        ''' from MyI, and the rows from 2 onward hold the values. Column 0 holds the stage label and
        ''' columns 1 to 18 the quantities. When OptionIncludeOnlyActiveB is True, stages where the
        ''' nail is inactive get no row. DS supplies stage names, and MyI supplies unit labels and
        ''' decimal counts. For example, with 4 stages of which 2 are active, the active-only case
        ''' ends with I = 1 and S sized (3, 18).
        ''' </summary>
        Public Sub GenerateResultTable(ByRef S(,) As String, _
                                        ByRef OptionIncludeOnlyActiveB As Boolean, _
                                        ByRef MyI As ProjectInformation, _
                                        ByRef DS As DesignSection)
            Dim IsaN As Integer            'index to stage
            Dim iside As Integer           'index

            'Initialize 
            Dim NSIZE As Integer = IsActive.GetUpperBound(0)
            Dim INA As Integer
            Dim I As Integer = -1
            Dim [IS] As Integer

            Try
                'calculate the dimension of matrix for tabulated results
                If OptionIncludeOnlyActiveB = True Then
                    I = -1
                    For INA = 0 To NSIZE
                        If IsActive(INA) Then
                            I = I + 1
                        End If
                    Next
                Else
                    ' Every stage gets a row whether it is active or not.
                    I = NSIZE
                End If
                ' ReDim replaces whatever array the caller passed. The bounds give title and unit
                ' rows plus I + 1 stage rows, by 19 columns.
                ReDim S(I + 2, 18)
                'title 
                S(0, 0) = " "
                S(0, 1) = "Tension"
                S(0, 2) = "Tension max"
                S(0, 3) = "Tension capacity STR"
                S(0, 4) = "Design Tension cap GEO"
                S(0, 5) = "Crit. shear GEO"
                S(0, 6) = "Shear cap STR"
                S(0, 7) = "Shear C2"
                S(0, 8) = "Shear C3"
                S(0, 9) = "Shear C4"
                S(0, 10) = "Shear C4 LE"
                S(0, 11) = "Modulus ks"
                S(0, 12) = "Lateral pressure Po"
                S(0, 13) = "Ult. lateral pressure Pu"
                S(0, 14) = "Length lo"
                S(0, 15) = "IxxCalc"
                S(0, 16) = "SxxCalc"
                S(0, 17) = "Thickness loss"
                S(0, 18) = "% STR loss"
                ' [IS] is the current row. It starts on the units row and is advanced just before
                ' each listed stage is written, so stage rows stay contiguous even when stages are
                ' skipped.
                [IS] = 1
                S([IS], 0) = "Units"
                S([IS], 1) = MyI.UnitF
                S([IS], 2) = MyI.UnitF
                S([IS], 3) = MyI.UnitF
                S([IS], 4) = MyI.UnitF
                S([IS], 5) = MyI.UnitF
                S([IS], 6) = MyI.UnitF
                S([IS], 7) = MyI.UnitF
                S([IS], 8) = MyI.UnitF
                S([IS], 9) = MyI.UnitF
                S([IS], 10) = MyI.UnitF
                S([IS], 11) = MyI.UnitS
                S([IS], 12) = MyI.UnitS
                S([IS], 13) = MyI.UnitS
                S([IS], 14) = MyI.UnitL
                S([IS], 15) = MyI.UnitI
                S([IS], 16) = MyI.UnitSxx
                S([IS], 17) = MyI.UnitD
                ' Only the percent column has a fixed unit text; the other units come from the
                ' project information.
                S(1, 18) = "%"

                ' When only active stages are wanted and none is active, the caller gets just the
                ' title and unit rows.
                If I < 0 Then Exit Sub
                For IsaN = 0 To NSIZE
                    If OptionIncludeOnlyActiveB = False Then
                        [IS] = [IS] + 1
                    Else
                        If IsActive(IsaN) Then
                            [IS] = [IS] + 1
                        Else
                            ' The jump skips the stage without using up a row, which keeps the row
                            ' count equal to the size chosen by ReDim.
                            GoTo NextNailI
                        End If
                    End If

                    ' iside selects the interface row used for the lateral-pressure cells. A value
                    ' of -1 marks that shear is excluded, and the ks, Po, Pu and lo cells then
                    ' show "N/A".
                    If IncludeShear Then
                        iside = CInt(IintShear(IsaN))
                    Else
                        iside = -1
                    End If

                    ' The label keeps the real stage index. For example, if only stages 0 and 2
                    ' are active, rows 2 and 3 read "0: ..." and "2: ...".
                    S([IS], 0) = IsaN & ": " & DS.Stages(IsaN).Name
                    If IsActive(IsaN) Then
                        ' Math.Round gives a Double that is stored into the String array by
                        ' implicit conversion; the number of decimals comes from MyI.RoundF.
                        S([IS], 1) = Math.Round(Fx(IsaN), MyI.RoundF)
                        S([IS], 2) = Math.Round(FxMAX(IsaN), MyI.RoundF)
                        S([IS], 3) = Math.Round(PultSTR(IsaN), MyI.RoundF)
                        S([IS], 4) = Math.Round(PallGEO(IsaN), MyI.RoundF)
                        S([IS], 5) = Math.Round(Tshear(IsaN), MyI.RoundF)
                        S([IS], 6) = Math.Round(PultSTRV(IsaN), MyI.RoundF)
                        If IncludeShear Then
                            S([IS], 7) = Math.Round(Tc(1, IsaN), MyI.RoundF)
                            S([IS], 8) = Math.Round(Tc(2, IsaN), MyI.RoundF)
                            S([IS], 9) = Math.Round(Tc(3, IsaN), MyI.RoundF)
                            ' The comparison uses the rounded tension. With RoundF = 2, an Fx of
                            ' -0.004 rounds to zero and Tc(4) is shown, while -0.006 rounds to
                            ' -0.01 and gives "N/A".
                            If Math.Round(Fx(IsaN), MyI.RoundF) >= 0 Then
                                S([IS], 10) = Math.Round(Tc(4, IsaN), MyI.RoundF)
                            Else
                                S([IS], 10) = "N/A"
                            End If
                        Else
                            S([IS], 7) = "Not included"
                            S([IS], 8) = "Not included"
                            S([IS], 9) = "Not included"
                            S([IS], 10) = "Not included"
                        End If
                        If iside >= 0 Then
                            S([IS], 11) = Math.Round(kS(iside, IsaN), MyI.RoundF)
                            S([IS], 12) = Math.Round(Pult(IsaN), MyI.RoundF)
                            S([IS], 13) = Math.Round(pu(iside, IsaN), MyI.RoundF)
                            ' lo is always rounded to 3 decimals, whatever the project rounding
                            ' setting.
                            S([IS], 14) = Math.Round(Lo(iside, IsaN), 3)
                        Else
                            S([IS], 11) = "N/A"
                            S([IS], 12) = "N/A"
                            S([IS], 13) = "N/A"
                            S([IS], 14) = "N/A"
                        End If
                        ' Both section properties use the separate RoundIX decimal count.
                        S([IS], 15) = Math.Round(IxxCalc(IsaN), MyI.RoundIX)
                        S([IS], 16) = Math.Round(SxxCalc(IsaN), MyI.RoundIX)
                        If UseCapacityLoss(IsaN) = True Then
                            ' The thickness loss uses the RoundDX decimal count.
                            S([IS], 17) = Math.Round(Tcorroded(IsaN), MyI.RoundDX)
                            S([IS], 18) = Math.Round(CapLoss(IsaN), 2)
                        Else
                            S([IS], 17) = "N/A"
                            S([IS], 18) = "N/A"
                        End If
                    Else
                        ' This branch is reached only when inactive stages are listed; such a
                        ' stage still gets a full row of dashes.
                        S([IS], 1) = "-"
                        S([IS], 2) = "-"
                        S([IS], 3) = "-"
                        S([IS], 4) = "-"
                        S([IS], 5) = "-"
                        S([IS], 6) = "-"
                        S([IS], 7) = "-"
                        S([IS], 8) = "-"
                        S([IS], 9) = "-"
                        S([IS], 10) = "-"
                        S([IS], 11) = "-"
                        S([IS], 12) = "-"
                        S([IS], 13) = "-"
                        S([IS], 14) = "-"
                        S([IS], 15) = "-"
                        S([IS], 16) = "-"
                        S([IS], 17) = "-"
                        S([IS], 18) = "-"
                    End If
NextNailI:
                Next 'end soil nail

            Catch ex As Exception

            End Try 'main try

        End Sub

        ''' <summary>
        ''' Fills S with quantities down the rows and nails across the columns, for the stage with
        ''' the lowest FSrot among stages whose slope stability is calculated. Column 0 holds the
        ''' titles, column 1 the units, and column J + 2 the values of nail J. Titles are in Italian
        ''' when LangNumber is 1 and in English otherwise. When the section has no nails or no
        ''' calculated stage, column 2 holds a single placeholder instead of nail values.
        ''' </summary>
        Public Sub GenerateResultTableAllStages(ByRef S(,) As String, _
                                               ByRef MyI As ProjectInformation, _
                                               ByRef DS As DesignSection)
            Dim I As Integer              'index
            Dim J As Integer              'index

            'initialize
            Dim NSOILNAILS As Integer = -1      'number of soil nails
            Dim IDSTA As Integer           'index to ds stage

            Dim iside As Integer

            Dim IsANail As Boolean
            Dim IsaS As Boolean
            Dim PTCR As Double
            Dim iCrit As Integer

            Try
                'GET THE NUMBER OF SOIL NAILS 
                If DS.SoilNails Is Nothing Then
                    NSOILNAILS = 0
                    IsANail = False
                Else
                    ' An empty but allocated array gives -1 here while IsANail stays True. The
                    ' array is then sized to columns 0 and 1 only, and the nail loop below is
                    ' skipped.
                    NSOILNAILS = DS.SoilNails.GetUpperBound(0)
                    IsANail = True
                End If

                'get the critical stage for the whole cross section
                IsaS = False
                iCrit = -1
                ' Starting upper bound for the search. Only calculated stages with FSrot strictly
                ' below the current minimum replace it, so ties keep the earlier stage. For
                ' example, FSrot values of 1.4, 1.2 and 1.2 give iCrit = 1, and if no stage is
                ' calculated iCrit stays -1.
                PTCR = 1000.111
                For I = 0 To DS.Stages.GetUpperBound(0)
                    If DS.Stages(I).SlopeStabIsCalculated Then
                        If DS.Stages(I).SLPcrit.FSrot < PTCR Then
                            iCrit = I
                            PTCR = DS.Stages(I).SLPcrit.FSrot
                        End If
                    End If
                Next

                'set dimension of array
                ReDim S(18, NSOILNAILS + 2)
                'assigns titles 
                If LangNumber = 1 Then
                    S(0, 0) = " "
                    S(1, 0) = "Trazione"
                    S(2, 0) = "Trazione massima"
                    ' The chosen stage name is appended to the tension-max title only when a
                    ' critical stage exists.
                    If iCrit >= 0 Then S(2, 0) = S(2, 0) & ", stage " & DS.Stages(iCrit).Name
                    S(3, 0) = "Capacità STR"
                    S(4, 0) = "Capacità di progetto GEO"
                    S(5, 0) = "Taglio critico GEO"
                    S(6, 0) = "Capacità a taglio"
                    S(7, 0) = "Taglio C2"
                    S(8, 0) = "Taglio C3"
                    S(9, 0) = "Taglio C4"
                    S(10, 0) = "Taglio C4 LE"
                    S(11, 0) = "Modulo ks"
                    S(12, 0) = "Pressione laterale"
                    S(13, 0) = "Pressione laterale ultima"
                    S(14, 0) = "Lunghezza  lo"
                    S(15, 0) = "IxxCalc"
                    S(16, 0) = "SxxCalc"
                    S(17, 0) = "Perdita di spessore"
                    S(18, 0) = "% perdita STR"
                    I = 1
                    S(0, I) = "Nome del chiodo" & " /Units"
                Else
                    S(0, 0) = " "
                    S(1, 0) = "Tension"
                    S(2, 0) = "Tension max"
                    If iCrit >= 0 Then S(2, 0) = S(2, 0) & ", stage " & DS.Stages(iCrit).Name
                    S(3, 0) = "Tension capacity STR"
                    S(4, 0) = "Design Tension cap GEO"
                    S(5, 0) = "Crit. shear GEO"
                    S(6, 0) = "Shear cap STR"
                    S(7, 0) = "Shear C2"
                    S(8, 0) = "Shear C3"
                    S(9, 0) = "Shear C4"
                    S(10, 0) = "Shear C4 LE"
                    S(11, 0) = "Modulus ks"
                    S(12, 0) = "Lateral pressure Po"
                    S(13, 0) = "Ult. lateral pressure Pu"
                    S(14, 0) = "Length lo"
                    S(15, 0) = "IxxCalc"
                    S(16, 0) = "SxxCalc"
                    S(17, 0) = "Thickness loss"
                    S(18, 0) = "% STR loss"
                    I = 1
                    S(0, I) = "Nail name" & " /Units"
                End If

                S(1, I) = MyI.UnitF
                S(2, I) = MyI.UnitF
                S(3, I) = MyI.UnitF
                S(4, I) = MyI.UnitF
                S(5, I) = MyI.UnitF
                S(6, I) = MyI.UnitF
                S(7, I) = MyI.UnitF
                S(8, I) = MyI.UnitF
                S(9, I) = MyI.UnitF
                S(10, I) = MyI.UnitF
                S(11, I) = MyI.UnitS
                S(12, I) = MyI.UnitS
                S(13, I) = MyI.UnitS
                S(14, I) = MyI.UnitL
                S(15, I) = MyI.UnitI
                S(16, I) = MyI.UnitSxx
                S(17, I) = MyI.UnitD
                S(18, I) = "%"
                ' The placeholder text spans the name cell and the tension cell of column 2, and
                ' every other cell of that column shows a dash. The routine then returns without
                ' reading any nail data.
                If IsANail = False Or iCrit < 0 Then
                    I = 2
                    S(0, I) = "No nails "
                    S(1, I) = "or no slope anal."
                    S(2, I) = "-"
                    S(3, I) = "-"
                    S(4, I) = "-"
                    S(5, I) = "-"
                    S(6, I) = "-"
                    S(7, I) = "-"
                    S(8, I) = "-"
                    S(9, I) = "-"
                    S(10, I) = "-"
                    S(11, I) = "-"
                    S(12, I) = "-"
                    S(13, I) = "-"
                    S(14, I) = "-"
                    S(15, I) = "-"
                    S(16, I) = "-"
                    S(17, I) = "-"
                    S(18, I) = "-"
                    Exit Sub
                End If

                ' After the check above, this is False only for an allocated but empty nail array.
                If NSOILNAILS >= 0 Then
                    'get the index to the current stage
                    IDSTA = iCrit
                    ' Every nail is read at the same critical stage index, so every nail's
                    ' per-stage arrays must reach that index.
                    For J = 0 To DS.SoilNails.GetUpperBound(0) 'soilnails j
                        I = J + 2
                        S(0, I) = J & ": " & DS.SoilNails(J).Name
                        ' A nail inactive at the critical stage gets "Not active" in its tension
                        ' cell and dashes in all its other cells.
                        If DS.SoilNails(J).IsActive(IDSTA) Then
                            If DS.SoilNails(J).IncludeShear Then
                                ' The interface row follows the same CInt rounding and the same -1
                                ' marker as in GenerateResultTable.
                                iside = CInt(DS.SoilNails(J).IintShear(IDSTA))
                            Else
                                iside = -1
                            End If
                            S(1, I) = Math.Round(DS.SoilNails(J).Fx(IDSTA), MyI.RoundF)
                            S(2, I) = Math.Round(DS.SoilNails(J).FxMAX(IDSTA), MyI.RoundF)
                            S(3, I) = Math.Round(DS.SoilNails(J).PultSTR(IDSTA), MyI.RoundF)
                            S(4, I) = Math.Round(DS.SoilNails(J).PallGEO(IDSTA), MyI.RoundF)
                            S(5, I) = Math.Round(DS.SoilNails(J).Tshear(IDSTA), MyI.RoundF)
                            S(6, I) = Math.Round(DS.SoilNails(J).PultSTRV(IDSTA), MyI.RoundF)
                            If DS.SoilNails(J).IncludeShear Then
                                S(7, I) = Math.Round(DS.SoilNails(J).Tc(1, IDSTA), MyI.RoundF)
                                S(8, I) = Math.Round(DS.SoilNails(J).Tc(2, IDSTA), MyI.RoundF)
                                S(9, I) = Math.Round(DS.SoilNails(J).Tc(3, IDSTA), MyI.RoundF)
                                If Math.Round(DS.SoilNails(J).Fx(IDSTA), MyI.RoundF) >= 0 Then
                                    ' Shown only when the rounded tension is not negative, as in
                                    ' the single-nail table.
                                    S(10, I) = Math.Round(DS.SoilNails(J).Tc(4, IDSTA), MyI.RoundF)
                                Else
                                    S(10, I) = "N/A"
                                End If
                            Else
                                S(7, I) = "Not included"
                                S(8, I) = "Not included"
                                S(9, I) = "Not included"
                                S(10, I) = "Not included"
                            End If
                            If iside >= 0 Then
                                S(11, I) = Math.Round(DS.SoilNails(J).kS(iside, IDSTA), MyI.RoundF)
                                S(12, I) = Math.Round(DS.SoilNails(J).Pult(IDSTA), MyI.RoundF)
                                S(13, I) = Math.Round(DS.SoilNails(J).pu(iside, IDSTA), MyI.RoundF)
                                ' lo keeps its fixed 3 decimals here too.
                                S(14, I) = Math.Round(DS.SoilNails(J).Lo(iside, IDSTA), 3)
                            Else
                                S(11, I) = "N/A"
                                S(12, I) = "N/A"
                                S(13, I) = "N/A"
                                S(14, I) = "N/A"
                            End If

                            S(15, I) = Math.Round(DS.SoilNails(J).IxxCalc(IDSTA), MyI.RoundIX)
                            S(16, I) = Math.Round(DS.SoilNails(J).SxxCalc(IDSTA), MyI.RoundIX)

                            If DS.SoilNails(J).UseCapacityLoss(IDSTA) = True Then
                                ' The thickness loss is rounded with RoundDX, and the percent loss
                                ' below with 2 decimals.
                                S(17, I) = Math.Round(DS.SoilNails(J).Tcorroded(IDSTA), MyI.RoundDX)
                                S(18, I) = Math.Round(DS.SoilNails(J).CapLoss(IDSTA), 2)
                            Else
                                S(17, I) = "N/A"
                                S(18, I) = "N/A"
                            End If
                        Else
                            S(1, I) = "Not active"
                            S(2, I) = "-"
                            S(3, I) = "-"
                            S(4, I) = "-"
                            S(5, I) = "-"
                            S(6, I) = "-"
                            S(7, I) = "-"
                            S(8, I) = "-"
                            S(9, I) = "-"
                            S(10, I) = "-"
                            S(11, I) = "-"
                            S(12, I) = "-"
                            S(13, I) = "-"
                            S(14, I) = "-"
                            S(15, I) = "-"
                            S(16, I) = "-"
                            S(17, I) = "-"
                            S(18, I) = "-"
                        End If
                    Next J 'end of soil nails
                End If

            Catch ex As Exception

            End Try 'main try

        End Sub

        ''' <summary>
        ''' Same layout as GenerateResultTableAllStages, but for the stage index iST given by the
        ''' caller, with titles always in English. UseShortDescribeB switches to abbreviated titles,
        ''' which also drops the stage name from the tension-max title. A negative iST, or no nail
        ''' array, produces the single placeholder column. A value of iST above the stage bounds is
        ''' not guarded here and ends the fill through the Catch.
        ''' </summary>
        Public Sub GenerateResultTableOneStageAllNails(ByRef S(,) As String, _
                                            ByRef MyI As ProjectInformation, _
                                            ByRef DS As DesignSection, _
                                            ByRef iST As Integer, _
                                            ByRef UseShortDescribeB As Boolean)
            Dim I As Integer              'index
            Dim J As Integer              'index

            'initialize
            Dim NSOILNAILS As Integer = -1      'number of soil nails
            Dim IDSTA As Integer           'index to ds stage

            Dim iside As Integer

            Dim IsANail As Boolean

            Try
                'GET THE NUMBER OF SOIL NAILS 
                If DS.SoilNails Is Nothing Then
                    NSOILNAILS = 0
                    IsANail = False
                Else
                    NSOILNAILS = DS.SoilNails.GetUpperBound(0)
                    IsANail = True
                End If
                'set dimension of array
                ReDim S(18, NSOILNAILS + 2)
                'assigns titles 
                If UseShortDescribeB = False Then
                    S(0, 0) = " "
                    S(1, 0) = "Tension"
                    S(2, 0) = "Tension max"
                    ' The stage name is appended only in the long title form and only for a
                    ' non-negative stage index.
                    If iST >= 0 Then S(2, 0) = S(2, 0) & ", stage " & DS.Stages(iST).Name
                    S(3, 0) = "Tension capacity STR"
                    S(4, 0) = "Design Tension cap GEO"
                    S(5, 0) = "Crit. shear GEO"
                    S(6, 0) = "Shear cap STR"
                    S(7, 0) = "Shear C2"
                    S(8, 0) = "Shear C3"
                    S(9, 0) = "Shear C4"
                    S(10, 0) = "Shear C4 LE"
                    S(11, 0) = "Modulus ks"
                    S(12, 0) = "Lateral pressure Po"
                    S(13, 0) = "Ult. lateral pressure Pu"
                    S(14, 0) = "Length lo"
                    S(15, 0) = "IxxCalc"
                    S(16, 0) = "SxxCalc"
                    S(17, 0) = "Thickness loss"
                    S(18, 0) = "% STR loss"
                Else
                    S(0, 0) = " "
                    S(1, 0) = "F"
                    S(2, 0) = "Fmax"
                    S(3, 0) = "CAP STR"
                    S(4, 0) = "CAP GEO"
                    S(5, 0) = "Tcap GEO"
                    S(6, 0) = "TC1 STR"
                    S(7, 0) = "TC2"
                    S(8, 0) = "TC3"
                    S(9, 0) = "TC4"
                    S(10, 0) = "TC4 C4 LE"
                    S(11, 0) = "ks"
                    S(12, 0) = "Po"
                    S(13, 0) = "Pu"
                    S(14, 0) = "lo"
                    S(15, 0) = "IxxCalc"
                    S(16, 0) = "SxxCalc"
                    S(17, 0) = "t. loss"
                    S(18, 0) = "% STR loss"
                End If
                ' The units column header is set in its long form first and then replaced when the
                ' short form is requested.
                I = 1
                S(0, I) = "Nail name" & " /Units"
                If UseShortDescribeB = True Then
                    S(0, I) = "Nail/Units"
                End If
                S(1, I) = MyI.UnitF
                S(2, I) = MyI.UnitF
                S(3, I) = MyI.UnitF
                S(4, I) = MyI.UnitF
                S(5, I) = MyI.UnitF
                S(6, I) = MyI.UnitF
                S(7, I) = MyI.UnitF
                S(8, I) = MyI.UnitF
                S(9, I) = MyI.UnitF
                S(10, I) = MyI.UnitF
                S(11, I) = MyI.UnitS
                S(12, I) = MyI.UnitS
                S(13, I) = MyI.UnitS
                S(14, I) = MyI.UnitL
                S(15, I) = MyI.UnitI
                S(16, I) = MyI.UnitSxx
                S(17, I) = MyI.UnitD
                S(18, I) = "%"
                ' The placeholder is written both when there are no nails and when no stage is
                ' given, so the caller cannot tell the two cases apart from the table.
                If IsANail = False Or iST < 0 Then
                    I = 2
                    S(0, I) = "No nails "
                    S(1, I) = "or no slope anal."
                    S(2, I) = "-"
                    S(3, I) = "-"
                    S(4, I) = "-"
                    S(5, I) = "-"
                    S(6, I) = "-"
                    S(7, I) = "-"
                    S(8, I) = "-"
                    S(9, I) = "-"
                    S(10, I) = "-"
                    S(11, I) = "-"
                    S(12, I) = "-"
                    S(13, I) = "-"
                    S(14, I) = "-"
                    S(15, I) = "-"
                    S(16, I) = "-"
                    S(17, I) = "-"
                    S(18, I) = "-"
                    Exit Sub
                End If

                If NSOILNAILS >= 0 Then
                    'get the index to the current stage
                    IDSTA = iST
                    ' Each nail is read at iST, the caller's stage index, and written to column J
                    ' + 2.
                    For J = 0 To DS.SoilNails.GetUpperBound(0) 'soilnails j
                        I = J + 2
                        S(0, I) = J & ": " & DS.SoilNails(J).Name
                        ' Inactive nails are marked the same way as in the critical-stage table.
                        If DS.SoilNails(J).IsActive(IDSTA) Then
                            If DS.SoilNails(J).IncludeShear Then
                                iside = CInt(DS.SoilNails(J).IintShear(IDSTA))
                            Else
                                iside = -1
                            End If
                            S(1, I) = Math.Round(DS.SoilNails(J).Fx(IDSTA), MyI.RoundF)
                            S(2, I) = Math.Round(DS.SoilNails(J).FxMAX(IDSTA), MyI.RoundF)
                            S(3, I) = Math.Round(DS.SoilNails(J).PultSTR(IDSTA), MyI.RoundF)
                            S(4, I) = Math.Round(DS.SoilNails(J).PallGEO(IDSTA), MyI.RoundF)
                            S(5, I) = Math.Round(DS.SoilNails(J).Tshear(IDSTA), MyI.RoundF)
                            S(6, I) = Math.Round(DS.SoilNails(J).PultSTRV(IDSTA), MyI.RoundF)
                            If DS.SoilNails(J).IncludeShear Then
                                S(7, I) = Math.Round(DS.SoilNails(J).Tc(1, IDSTA), MyI.RoundF)
                                S(8, I) = Math.Round(DS.SoilNails(J).Tc(2, IDSTA), MyI.RoundF)
                                S(9, I) = Math.Round(DS.SoilNails(J).Tc(3, IDSTA), MyI.RoundF)
                                ' Tc(4) depends on the sign of the rounded tension, as in the
                                ' other two builders.
                                If Math.Round(DS.SoilNails(J).Fx(IDSTA), MyI.RoundF) >= 0 Then
                                    S(10, I) = Math.Round(DS.SoilNails(J).Tc(4, IDSTA), MyI.RoundF)
                                Else
                                    S(10, I) = "N/A"
                                End If
                            Else
                                S(7, I) = "Not included"
                                S(8, I) = "Not included"
                                S(9, I) = "Not included"
                                S(10, I) = "Not included"
                            End If
                            If iside >= 0 Then
                                S(11, I) = Math.Round(DS.SoilNails(J).kS(iside, IDSTA), MyI.RoundF)
                                S(12, I) = Math.Round(DS.SoilNails(J).Pult(IDSTA), MyI.RoundF)
                                S(13, I) = Math.Round(DS.SoilNails(J).pu(iside, IDSTA), MyI.RoundF)
                                S(14, I) = Math.Round(DS.SoilNails(J).Lo(iside, IDSTA), 3)
                            Else
                                S(11, I) = "N/A"
                                S(12, I) = "N/A"
                                S(13, I) = "N/A"
                                S(14, I) = "N/A"
                            End If
                            S(15, I) = Math.Round(DS.SoilNails(J).IxxCalc(IDSTA), MyI.RoundIX)
                            S(16, I) = Math.Round(DS.SoilNails(J).SxxCalc(IDSTA), MyI.RoundIX)

                            ' UseCapacityLoss is read at the chosen stage, so a nail can show a
                            ' loss at one stage and "N/A" at another.
                            If DS.SoilNails(J).UseCapacityLoss(IDSTA) = True Then
                                S(17, I) = Math.Round(DS.SoilNails(J).Tcorroded(IDSTA), MyI.RoundDX)
                                S(18, I) = Math.Round(DS.SoilNails(J).CapLoss(IDSTA), 2)
                            Else
                                S(17, I) = "N/A"
                                S(18, I) = "N/A"
                            End If
                        Else
                            S(1, I) = "Not active"
                            S(2, I) = "-"
                            S(3, I) = "-"
                            S(4, I) = "-"
                            S(5, I) = "-"
                            S(6, I) = "-"
                            S(7, I) = "-"
                            S(8, I) = "-"
                            S(9, I) = "-"
                            S(10, I) = "-"
                            S(11, I) = "-"
                            S(12, I) = "-"
                            S(13, I) = "-"
                            S(14, I) = "-"
                            S(15, I) = "-"
                            S(16, I) = "-"
                            S(17, I) = "-"
                            S(18, I) = "-"
                        End If
                    Next J 'end of soil nails
                End If
            Catch ex As Exception

            End Try 'main try

        End Sub

        ''' <summary>
        ''' Builds the table with GenerateResultTable and copies it into D. Each column of S from 1
        ''' onward becomes a grid column titled from row 0, and each row of S from 1 onward becomes
        ''' a grid row headed by its column 0 label. The units row therefore becomes the first grid
        ''' row. Column and row indexes assume the grid starts with no columns and no rows.
        ''' </summary>
        Public Sub PassResultsToGrid(ByRef D As DataGridView,
                                     ByVal OptionIncludeOnlyActiveB As Boolean,
                                     ByRef MyI As ProjectInformation,
                                     ByRef DS As DesignSection
                                     )
            'pass nail results to a datagrid
            'working variables
            Dim S(,) As String     'array containing strings 
            Dim IM As Integer      'MaxIindex to I
            Dim NM As Integer      'MaxIindex to N
            Dim I As Integer
            Dim J As Integer
            Dim N As Integer
            Dim TS() As String     'temporary string

            ' The row-header width is set here before filling and changed to 80 after filling.
            D.RowHeadersWidth = 220
            Try
                ' If generation throws before ReDim, S stays Nothing. The next block then fails on
                ' its first line, so no columns or rows are added to the grid.
                GenerateResultTable(S, OptionIncludeOnlyActiveB, MyI, DS)
            Catch ex As Exception

            End Try
            Try
                IM = S.GetUpperBound(0)
                NM = S.GetUpperBound(1)
                For I = 1 To NM
                    D.Columns.Add("COL" & CStr(I), S(0, I))
                    D.Columns(I - 1).Width = 50
                    D.Columns(I - 1).SortMode = DataGridViewColumnSortMode.NotSortable
                Next
                ' One text cell for each data column, reused for every row because Rows.Add takes
                ' the values as they are at the call.
                ReDim TS(NM - 1)
                ' J starts at 1, so for S sized (3, 18) the grid gets 3 rows (units and two
                ' stages) and 18 columns.
                For J = 1 To IM
                    For N = 1 To NM
                        I = N - 1
                        TS(I) = S(J, N)
                    Next
                    D.Rows.Add(TS)
                    ' Rows.Add appends, so row J - 1 is the row just added when the grid started
                    ' with no rows.
                    D.Rows(J - 1).HeaderCell.Value = S(J, 0)
                Next
            Catch ex As Exception

            End Try

            D.RowHeadersWidth = 80
            ' After filling, the grid is locked against adding, deleting or reordering by the
            ' user.
            D.AllowUserToAddRows = False
            D.AllowUserToDeleteRows = False
            D.AllowUserToOrderColumns = False
        End Sub

        ''' <summary>
        ''' Builds the ground surface for MyN once through SlidingSurface.SetGroundSurfaceArray and
        ''' moves every nail in NL against it. This path never checks facings, so a nail flagged as
        ''' connected to a facing is still placed on the ground surface here.
        ''' </summary>
        Public Sub RepositionNails(ByRef NL() As SoilNail, ByRef DS As DesignSection, ByRef MyN As Integer, ByRef ExtendDim As Double)
            ' A Nothing array returns at once; an empty array runs no iterations but still builds
            ' no surface.
            If NL Is Nothing Then Exit Sub
            Dim I As Integer
            Dim SS As New SlidingSurface
            Dim XGroundSurface() As Double
            Dim YGroundSurface() As Double
            Call SS.SetGroundSurfaceArray(MyN, DS, XGroundSurface, YGroundSurface, True)
            For I = 0 To NL.GetUpperBound(0)
                ' Calls the overload that takes the surface arrays, not this class's overload that
                ' takes the design section.
                Call RepositionNail(NL(I), XGroundSurface, YGroundSurface, ExtendDim, DS)
            Next

        End Sub
        ''' <summary>
        ''' Moves one nail. A nail flagged as connected to a facing, with a valid index, is placed
        ''' on that facing; every other nail is placed on the ground surface for MyN. The ground
        ''' surface is built before the choice, so it is computed even when the facing path is
        ''' taken.
        ''' </summary>
        Public Sub RepositionNail(ByRef NL As SoilNail, ByRef DS As DesignSection, ByRef MyN As Integer, ByRef ExtendDim As Double)
            Dim XGroundSurface() As Double, YGroundSurface() As Double
            Dim SS As New SlidingSurface
            Call SS.SetGroundSurfaceArray(MyN, DS, XGroundSurface, YGroundSurface, True)
            ' The empty branch sends a section without facings straight to the ground-surface
            ' placement.
            If DS.SoilNailFacings Is Nothing Then
            ElseIf NL.ConnectToFacing = True And NL.FacingIndex >= 0 Then
                Call RepositionNailOnFacing(NL, DS.SoilNailFacings(NL.FacingIndex), ExtendDim, DS)
                Exit Sub
            End If
            ' Reached when the section has no facings, or when the nail is not connected to a
            ' facing or has a negative FacingIndex.
            Call RepositionNail(NL, XGroundSurface, YGroundSurface, ExtendDim, DS)
        End Sub

    End Class 'end soil nail


End Module
