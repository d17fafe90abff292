''' <summary>
''' Defines the tieback section record and the routines that size it, redesign its fixed length,
''' draw and print it, and save or load it as text. TiebackFmax turns steel area, yield stress and a
''' factor into a force. Tieback_Amin runs that relation backwards to pick a steel area and strand
''' count, then refreshes Fmax and Fall through TiebackFmax. The Redesign routines collect every
''' support that points to the same section index and find the governing stage. They then call
''' Tieback_Amin for the steel and Tieback_GEO_Redesign for the fixed length, and write capacities
''' and stress ratios back to the supports. TiebackToString and StringToTieback must keep the same
''' field order and version gates, because the reader advances by the length of each value it
''' parses.
''' </summary>
Module MOD_Tiebacks

    ''' <summary>
    ''' One tieback section definition. Supports refer to it by their Index into the tieback array,
    ''' so writing into an entry (as Tieback_Amin and the redesign routines do) changes the section
    ''' for every support that shares that index.
    ''' </summary>
    Public Structure Tieback
        ''' <summary>
        ''' Printed as the first table column. The Redesign_TiebackSupport overload that takes
        ''' design section arrays renames it when the optimized strand count differs from the
        ''' starting count.
        ''' </summary>
        Dim Name As String
        ''' <summary>
        ''' StrandColor draws the free length of active supports in plan, and FixColor fills their
        ''' fixed body; both are saved as ARGB integers.
        ''' </summary>
        Dim StrandColor As System.Drawing.Color
        Dim FixColor As System.Drawing.Color

        'STRUCTURAL DATA
        Dim Fmax As Double             'Max Capacity of the Tieback other than fixed length
        ''' <summary>
        ''' Fall is written by Tieback_Amin and RecheckTiebackCapacity from TiebackFmax with the
        ''' allowable factor, while Fmax above uses the ultimate steel-code ratio; the redesign
        ''' routines copy them into each support's PallSTR and PultSTR.
        ''' </summary>
        Dim Fall As Double             'Max Capacity of Tieback under service loads
        ''' <summary>
        ''' FmaxGEO and FallGEO are printed only when UserGeoCap is True; otherwise the table shows
        ''' N/A.
        ''' </summary>
        Dim FmaxGEO As Double          'Geotechnical Capacity of Tieback
        Dim FallGEO As Double          'Geotechnical Capacity of Tieback under service loads
        ''' <summary>
        ''' Used in Tieback_GEO_Redesign as the fixed-body factor, unless the governing stage
        ''' supplies its own value or its code disallows a user factor.
        ''' </summary>
        Dim FSgeo As Double            'Factor of Safety - Anchor 
        ''' <summary>
        ''' When True, Tieback_GEO_Redesign leaves the fixed length alone and only reports that
        ''' redesign is not possible, and the print table shows the GEO capacities.
        ''' </summary>
        Dim UserGeoCap As Boolean
        ''' <summary>
        ''' Only when True does the print table show Pressure; otherwise it shows N/A.
        ''' </summary>
        Dim IsPressured As Boolean     'Presstressed Tieback?
        Dim Pressure As Double         'Prestress level
        Dim Efree As Double            'Modulus of elasticity Tieback
        ''' <summary>
        ''' Held as Double but read through CInt in Tieback_Amin and the redesign log, so a
        ''' fractional count is rounded to an integer, with banker's rounding at .5.
        ''' </summary>
        Dim Nstrands As Double         'Number of Stand
        Dim Dstrand As Double          'Stand Diameter
        ''' <summary>
        ''' Zero means a solid bar: Tieback_SetSxxZxxIxx then uses a wall thickness equal to half of
        ''' Dstrand.
        ''' </summary>
        Dim Dinternal As Double        'Tieback internal diameter: monostrand in case of strand tieback
        ''' <summary>
        ''' Tieback_Amin rounds the required area up to a whole multiple of this value. It is
        ''' replaced by the chosen rebar area when a single-bar section is resized.
        ''' </summary>
        Dim Astrand As Double          'Area of Stand
        Dim Fy As Double               'Strand Yield Stress
        ''' <summary>
        ''' Total free-length steel area. TiebackFmax multiplies it by Fy, so it sets both Fmax and
        ''' Fall.
        ''' </summary>
        Dim Afree As Double            'Stand Area
        Dim Efix As Double             'Concrete Elastic Modulus
        Dim Afix As Double             'Concrete Area
        ''' <summary>
        ''' Also sets the plan-view pen width for active supports: Dfix itself in imperial units and
        ''' Dfix/100 in metric, never below 8.
        ''' </summary>
        Dim Dfix As Double             'Fixed body diameter
        Dim Fc As Double               'Concrere ultimate strength

        'EUROCODE SAFETY FACTORS
        Dim AllSTR As Double         'Structural Safety Factor 
        ''' <summary>
        ''' In this module the DFR, cohesion and adhesion fields below are only carried through
        ''' TiebackToString and StringToTieback. AllSTR above is the allowable factor used for Fall,
        ''' and RecheckTiebackCapacity replaces it when it exceeds 1.
        ''' </summary>
        Dim UseDFR_mult As Boolean
        Dim DFRmult As Double          'Allowable Strength Ratio multiplier (Uso del DESIGN FACTOR)
        Dim UseC_mult As Boolean
        Dim Cmult As Double            'Cohesion multiplier (strength reduction on top of the safety factor)
        Dim UseAdhesionFactors As Boolean
        Dim Clim1 As Double
        Dim aC1 As Double
        Dim Clim2 As Double
        Dim aC2 As Double

        'ground anchor variables
        Dim UseWire As Boolean   'boh forse non lo usiamo...
        Dim UseHelical As Boolean
        Dim Helical_Index As Integer
        ''' <summary>
        ''' ConcMatIndex and RebarMatIndex are saved together on one line from file version 8.08 on.
        ''' </summary>
        Dim ConcMatIndex As Integer
        Dim RebarMatIndex As Integer
        ''' <summary>
        ''' Set from the chosen catalogue bar in Tieback_Amin. An empty name is saved as "No
        ''' section", and files older than 8.09 load "No Section".
        ''' </summary>
        Dim BarName As String

        'V8.182: added 20150505 telephone, web, ...), internal diameter, yield capacities Vy and My, Sxx, Zxx, Ixx
        Dim Manufacturer As String
        Dim Telephone As String
        Dim ManWeb As String
        Dim ManCountry As String
        ''' <summary>
        ''' When a file up to 8.181 is loaded, Ixx, Sxx and Zxx come from Tieback_SetSxxZxxIxx, and
        ''' MUxx and VUxx are set to 0.
        ''' </summary>
        Dim Ixx As Double
        Dim Sxx As Double
        Dim Zxx As Double
        Dim MUxx As Double
        Dim VUxx As Double

        'V9.045: added 20180302 TypeId
        Dim Type As Integer  'monsotrand or multistrand

    End Structure

    ''' <summary>
    ''' Force = FI × Afree × Fy × ConvE × ConvAE, floored at 0 and rounded to 2 decimals. For
    ''' example, FI 0.6, Afree 10, Fy 100 and both conversions 1 give 600. FI is the ultimate
    ''' steel-code ratio for Fmax or the allowable factor for Fall; the ByRef arguments are only
    ''' read.
    ''' </summary>
    Public Function TiebackFmax(ByRef MyTB As Tieback, ByRef MyI As ProjectInformation, ByRef FI As Double) As Double
        Dim FORZA As Double
        FORZA = FI * MyTB.Afree * MyTB.Fy * MyI.ConvE * MyI.ConvAE 'convert to KN

        FORZA = Math.Max(FORZA, 0)
        Return Math.Round(FORZA, 2)
    End Function
    ''' <summary>
    ''' Product of R and F rounded to 2 decimals, e.g. 0.6 × 123.456 = 74.0736 gives 74.07.
    ''' </summary>
    Public Function TiebackFall(ByRef R As Double, ByRef F As Double) As Double
        TiebackFall = Math.Round(R * F, 2)
    End Function
    ''' <summary>
    ''' Writes Sxx, Zxx and Ixx into T from PipeSxx, PipeZ and PipeI, treating the strand as a pipe
    ''' of outer diameter Dstrand. The rounding digits are the project's RoundSX or RoundIX plus 4.
    ''' </summary>
    Public Function Tieback_SetSxxZxxIxx(ByRef T As Tieback, ByRef MyI As ProjectInformation)
        Dim ici As Double
        ' Wall thickness is half the gap between outer and internal diameters: Dstrand 2 and
        ' Dinternal 1 give 0.5, and Dinternal 0 gives the full radius.
        ici = 0.5 * (T.Dstrand - T.Dinternal)
        T.Sxx = PipeSxx(T.Dstrand, ici, MyI.RoundSX + 4)
        T.Zxx = PipeZ(T.Dstrand, ici, MyI.RoundSX + 4)
        T.Ixx = PipeI(T.Dstrand, ici, MyI.RoundIX + 4)

    End Function

    ''' <summary>
    ''' Draws one tieback in plan from its head at (Xcoord, Ycoord) along the direction THETArad. A
    ''' thick fixed body runs between the end of the free length and the end of the fixed length,
    ''' and a thin strand runs from the fixed end back to the head. Prestressed stages add a label,
    ''' and inactive stages are drawn dashed and gray.
    ''' </summary>
    Public Sub DrawPlan_Tieback(ByRef g As System.Drawing.Graphics, ByRef MySP As Support,
                         ByRef MyTB As Tieback, ByRef MyStage As Integer,
                        ByRef Xo As Integer, ByRef Yo As Integer, ByRef Ycoord As Double,
                         ByRef MyG As GraphSetting, MyI As ProjectInformation, ByRef Xcoord As Double, ByRef THETArad As Double)

        Dim x1, x2, x3, y1, y2, y3 As Integer
        Dim Sezpen As New Pen(Color.DimGray)
        Dim xx, yy As Single
        Dim txtbrush As New SolidBrush(Color.Black)
        Dim ScX As Double = MyG.ScaleX
        Dim ScY As Double = MyG.ScaleY   'Scala delle foto pr cm

        Dim oX, oY As Double
        Dim vaiX, vaiY As Integer

        ' With a reversed axis the origin moves to the far edge and the direction flips: Xmax 10,
        ' Xcoord 8 and ScaleX 5 place the head at Xo + 10 pixels instead of measuring from Xmin.
        If MyG.ReverseX = False Then
            vaiX = 1
            oX = MyG.Xmin
        Else
            vaiX = -1
            oX = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            vaiY = 1
            oY = MyG.Ymin
        Else
            vaiY = -1
            oY = MyG.Ymax
        End If

        ' Point 1 is the head. World coordinates are shifted by the axis origin, signed, scaled to
        ' pixels and offset by Xo and Yo, and the Integer assignment rounds the result.
        x1 = Xo + (Xcoord - oX) * vaiX * ScX
        y1 = Yo + (Ycoord - oY) * vaiY * ScY

        ' Points 2 and 3 are the ends of the free and fixed lengths, using lengths projected onto
        ' the plan by cos(Angle in degrees): Angle 60 and Lfree 10 put point 2 five units from the
        ' head.
        x2 = Xo + (Xcoord + MySP.Lfree * Math.Cos(MySP.Angle * Math.PI / 180) * Math.Cos(THETArad) - oX) * vaiX * ScX
        y2 = Yo + (Ycoord + MySP.Lfree * Math.Cos(MySP.Angle * Math.PI / 180) * Math.Sin(THETArad) - oY) * vaiY * ScY
        x3 = Xo + (Xcoord + (MySP.Lfree + MySP.Lfix) * Math.Cos(MySP.Angle * Math.PI / 180) * Math.Cos(THETArad) - oX) * vaiX * ScX
        y3 = Yo + (Ycoord + (MySP.Lfix + MySP.Lfree) * Math.Cos(MySP.Angle * Math.PI / 180) * Math.Sin(THETArad) - oY) * vaiY * ScY

        Sezpen.Color = Color.DimGray
        Sezpen.DashStyle = Drawing2D.DashStyle.Dash
        ' For an active stage, a black band at width max(8, scaled Dfix) is drawn first. The fixed
        ' body is then drawn again in FixColor, two units narrower, so a black edge stays visible.
        If MySP.IsActive(MyStage) = True Then
            Sezpen.DashStyle = Drawing2D.DashStyle.Solid
            Sezpen.Color = Color.Black

            If MyI.UnitSystem = 1 Then 'IMPERIAL
                Sezpen.Width = Math.Max(8, MyTB.Dfix)
            Else                        'METRICO
                Sezpen.Width = Math.Max(8, MyTB.Dfix / 100)
            End If
            g.DrawLine(Sezpen, x3, y3, x2, y2)

            Sezpen.Color = MyTB.FixColor
        End If
        ' Narrower by 2 but at least 6: an active metric Dfix of 30 gives 8 then 6, and an
        ' inactive stage goes from the default pen width of 1 to 6.
        Sezpen.Width = Math.Max(Sezpen.Width - 2, 6)
        g.DrawLine(Sezpen, x3, y3, x2, y2)

        ' The strand line spans both the fixed body and the free length, and is drawn after the
        ' fixed body so it lies on top of it.
        Sezpen.Width = 2   'Tieback
        Sezpen.Color = Color.DimGray
        If MySP.IsActive(MyStage) = True Then Sezpen.Color = MyTB.StrandColor
        g.DrawLine(Sezpen, x3, y3, x1, y1)

        ' The label value is the stage prestress divided by the support spacing S, rounded to a
        ' whole number: Prestress 150 and S 3 print "p 50" followed by the force and length units.
        ' It is centered on the fixed body using about 5 pixels per character.
        If MySP.IsPrestressed(MyStage) = True Then
            ' veniva trascurata la pre-sollecitazione quando inserita a monte. Modifica del 03.05.01
            Dim myfont As New Font("Arial", 12, FontStyle.Bold)
            Dim st As String
            st = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S) & " " & MyI.UnitF & "/" & MyI.UnitL
            xx = (x3 + x2) / 2 - st.Length * 5
            yy = (y3 + y2) / 2 - 6
            g.DrawString(st, myfont, txtbrush, xx, yy)
            myfont.Dispose()
        End If
        ' Pen and brush are created on every call and disposed here.
        Sezpen.Dispose()
        txtbrush.Dispose()


    End Sub
    ''' <summary>
    ''' Prints a field table of all tieback sections and returns a height for the caller's layout.
    ''' ncell(field, column) holds header names in column 0, units in column 1 and tieback nr-2 in
    ''' column nr. The drawing transposes this, so each field becomes a printed column and each
    ''' tieback a printed row.
    ''' </summary>
    Public Function PrintTiebacks(ByVal MyTB() As Tieback, ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByRef MyInfo As ProjectInformation) As Integer

        ' Two columns precede the data, so numcol = UBound + 2: three tiebacks (UBound 2) fill
        ' columns 2 to 4.
        Dim numcol As Integer = MyTB.GetUpperBound(0) + 2
        Dim nr, nr2 As Integer
        Dim PointMax As New PointF()
        Dim pointMin As New PointF()
        Dim titlefontsize As Integer = 14

        Dim y As Double = MyYo
        Dim x As Double = MyXo
        Dim myfont As New Font("Arial", titlefontsize, FontStyle.Bold)
        Dim mypen As New Pen(Color.Black)
        Dim myrect As Rectangle

        Dim x2, x2min As Double
        Dim x1, y1, y3, w1, w2 As Single
        Dim ii, w0 As Integer
        Dim mystring As String
        Dim mysolidbrush As New SolidBrush(Color.Black)
        Dim ncell(15, numcol) As String
        Dim ir As Integer
        Dim xlin(15) As Integer
        ncell(1, 0) = "Name"
        ncell(2, 0) = "Fy "
        ncell(3, 0) = "Fc'"
        ncell(4, 0) = "Dfix"
        ncell(5, 0) = "Afix"
        ncell(6, 0) = "Efix"

        ncell(7, 0) = "Afree"
        ncell(8, 0) = "Efree"

        ncell(9, 0) = "Pa STR"
        ncell(10, 0) = "Pu STR"
        ncell(11, 0) = "PresGr"
        ncell(12, 0) = "FSgeo"
        ncell(13, 0) = "User Gcap"
        ncell(14, 0) = "Pa GEO"
        ncell(15, 0) = "Pu GEO"


        ' Only UnitSystem 1 and 2 fill the unit row.
        Select Case MyInfo.UnitSystem
            Case 1 'Imperial Units
                ncell(1, 1) = "  "
                ncell(2, 1) = "(ksi)"
                ncell(3, 1) = "(ksi)"
                ncell(4, 1) = "(in)"
                ncell(5, 1) = "(in^2)"
                ncell(6, 1) = "(ksi)"
                ncell(7, 1) = "(in^2)"
                ncell(8, 1) = "(ksi)"
                ncell(9, 1) = "(k)"
                ncell(10, 1) = "(k)"
                ncell(11, 1) = "(psi)"
                ncell(12, 1) = " "
                ncell(13, 1) = " "
                ncell(14, 1) = "(k)"
                ncell(15, 1) = "(k)"
            Case 2 'Metric Units
                ncell(1, 1) = "  "
                ncell(2, 1) = "(MPa)"
                ncell(3, 1) = "(MPa)"
                ncell(4, 1) = "(cm)"
                ncell(5, 1) = "(cm2)"
                ncell(6, 1) = "(MPa)"
                ncell(7, 1) = "(cm2)"
                ncell(8, 1) = "(MPa)"
                ncell(9, 1) = "(kN)"
                ncell(10, 1) = "(kN)"
                ncell(11, 1) = "(kPa)"
                ncell(12, 1) = " "
                ncell(13, 1) = " "
                ncell(14, 1) = "(kN)"
                ncell(15, 1) = "(kN)"
        End Select

        ' Numbers are stored as strings by implicit conversion. Only Fall, Fmax and the GEO
        ' capacities are rounded (to 1 decimal), and booleans print as True or False.
        For nr = 2 To numcol
            nr2 = nr - 2
            'Strand section
            ncell(1, nr) = MyTB(nr2).Name
            ncell(2, nr) = MyTB(nr2).Fy
            ncell(3, nr) = MyTB(nr2).Fc
            ncell(4, nr) = MyTB(nr2).Dfix
            ncell(5, nr) = MyTB(nr2).Afix
            ncell(6, nr) = MyTB(nr2).Efix
            ncell(7, nr) = MyTB(nr2).Afree
            ncell(8, nr) = MyTB(nr2).Efree
            ncell(9, nr) = Math.Round(MyTB(nr2).Fall, 1)
            ncell(10, nr) = Math.Round(MyTB(nr2).Fmax, 1)
            If MyTB(nr2).IsPressured = True Then
                ncell(11, nr) = MyTB(nr2).Pressure
            Else
                ncell(11, nr) = "N/A"
            End If
            ncell(12, nr) = MyTB(nr2).FSgeo
            ncell(13, nr) = MyTB(nr2).UserGeoCap
            If MyTB(nr2).UserGeoCap = True Then
                ncell(14, nr) = Math.Round(MyTB(nr2).FallGEO, 1)
                ncell(15, nr) = Math.Round(MyTB(nr2).FmaxGEO, 1)
            Else
                ncell(14, nr) = "N/A"
                ncell(15, nr) = "N/A"
            End If
        Next

        ' Printed column widths in page units: 80 for the name, 40 for the material fields and 50
        ' for the capacity fields.
        xlin(1) = 80
        For ir = 2 To 8
            xlin(ir) = 40
        Next
        For ir = 9 To 15
            xlin(ir) = 50
        Next

        'write Table title
        myfont.Dispose()
        myfont = New Font("Times New Roman", 12, FontStyle.Underline) 'actually a substitution of sloping letters
        mystring = "Table: Tieback Data"
        ev.Graphics.DrawString(mystring, myfont, mysolidbrush, x, y)

        'Header information
        y = y + 25
        x1 = x
        w0 = x
        ' With xlin(0) = 0, each column starts at the previous start plus the previous width, so
        ' the first starts at MyXo and the second at MyXo + 80.
        xlin(0) = 0
        For ir = 1 To 15
            w1 = xlin(ir)  'width
            w2 = 40 'hight
            w0 = w0 + xlin(ir - 1)
            x1 = w0
            y1 = y
            ev.Graphics.DrawRectangle(mypen, x1, y1, w1, w2)

            'first write the name of table
            myfont.Dispose()
            myfont = New Font("Times New Roman", 8, FontStyle.Italic) 'actually a substitution of sloping letters
            ' Text is centered by estimating 2.5 units per character for header and unit text, and
            ' 3 units for data.
            ii = x1 + w1 / 2 - ncell(ir, 0).Length * 2.5
            ev.Graphics.DrawString(ncell(ir, 0), myfont, mysolidbrush, ii, y + 10)

            myfont.Dispose()
            myfont = New Font("Times New Roman", 8, FontStyle.Regular)
            'second write the unit of table
            ii = x1 + w1 / 2 - ncell(ir, 1).Length * 2.5
            ev.Graphics.DrawString(ncell(ir, 1), myfont, mysolidbrush, ii, y + 25)

            For nr = 2 To numcol
                ' Data rows are 20 units high and stacked under the 40-unit header: tieback nr-2
                ' starts 40 + 20 × (nr - 2) below the header top.
                y3 = w2 + y1 + 20 * (nr - 2)
                ev.Graphics.DrawRectangle(mypen, x1, y3, w1, 20)
                ii = x1 + w1 / 2 - (ncell(ir, nr).Length * 3)
                ev.Graphics.DrawString(ncell(ir, nr), myfont, mysolidbrush, ii, y3 + 5)
            Next
        Next
        myfont.Dispose()
        mypen.Dispose()
        mysolidbrush.Dispose()
        ' Returns 40 + 20 × numcol; for three tiebacks that is 40 + 80 = 120. The 25-unit title
        ' offset is not included.
        Return w2 + 20 * (numcol)

    End Function

    ''' <summary>
    ''' Resizes the steel of the tieback section used by support nSP and, for a support anchored
    ''' from a single wall, its fixed length. Supports sharing the section index are collected into
    ''' RED_SP, and the largest factored stage force among them sizes the steel through
    ''' Tieback_Amin. Tieback_GEO_Redesign then redesigns the fixed length, and every shared support
    ''' gets new structural capacities and stress ratios.
    ''' </summary>
    Public Sub Redesign_TiebackSupport(ByRef ST() As Stage, ByRef nSP As Integer, ByRef SPS() As Support, ByRef TB() As Tieback, ByRef MyW As Wall, ByRef GWT As GroundWater, ByRef MyB As Boring, ByRef MyI As ProjectInformation, ByRef RED_SP() As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean)
        Dim nst, nst2, NumST, nTB As Integer
        Dim F0, FI, MaxF0 As Double
        Dim Fgeo As Boolean
        Dim RatFG As Double
        ' When a code factor is in use, RatFG = 1/0.9 ≈ 1.111 is passed as FScustom, and
        ' Tieback_Amin turns it back into an allowable factor of 0.9.
        Dim FSreduction As Double = 0.9
        Dim FSgeo, FSgeoA, FSgeoP, Fp As Double
        Dim MemF As Boolean = False

        'ACTUALLY MEMF SHOULD BE ALWAYS TRUE FOR STRUCTURAL REDESIGN

        nTB = SPS(nSP).Index  'Trovo indice della trave/tieback per cui eseguire ridimensionamento
        'Prima controllo le varie inclinazioni presenti per uno stesso puntone
        Dim Nred As Integer = -1
        Dim nsp1 As Integer
        ' Support nSP matches itself, so RED_SP ends with one entry per sharing support, indexed
        ' from 0 and resized with ReDim Preserve to exactly that count.
        For nsp1 = 0 To SPS.GetUpperBound(0)
            If nTB = SPS(nsp1).Index Then
                Nred += 1
                ReDim Preserve RED_SP(Nred)
                RED_SP(Nred) = nsp1
            End If
        Next

        MaxF0 = 0
        NumST = ST.GetUpperBound(0)
        For nst = 0 To NumST
            For nst2 = 0 To RED_SP.GetUpperBound(0)
                If SPS(RED_SP(nst2)).IsActive(nst) = True Then
                    ' Stages that use soil codes take the temporary or permanent anchor factor
                    ' from tempUserCode. They also set MemF, which later switches Tieback_Amin to
                    ' the 0.9 custom factor; other stages use 1.
                    If DS.Stages(nst).UseMultipleCodes = True Or DS.Stages(nst).SoilCode_Use = True Then
                        FSgeoA = tempUserCode.S(0).F_ANCH_T
                        FSgeoP = tempUserCode.S(0).F_ANCH_P
                        MemF = True
                    Else
                        FSgeoA = 1
                        FSgeoP = 1
                    End If

                    Fp = 1
                    If SPS(RED_SP(nst2)).IsPermanent = False Then
                        Fp = FSgeoA
                    Else
                        Fp = FSgeoP
                    End If
                    ' MaxF0 starts at 0, so only tensile forces count: Fx 200 on a temporary
                    ' support with F_ANCH_T 1.1 gives 220.
                    MaxF0 = Math.Max(MaxF0, SPS(RED_SP(nst2)).Fx(nst) * Fp)
                End If
            Next
        Next

        ' Without a code factor, Fgeo stays False and Tieback_Amin sizes with the section's own
        ' AllSTR. A MaxF0 of 0 leaves the steel untouched.
        If Math.Abs(MaxF0) > 0 Then
            If MemF = True Then
                Fgeo = True
                RatFG = 1 / FSreduction
            End If
            Tieback_Amin(TB(SPS(nSP).Index), Math.Abs(MaxF0), True, MyI, True, True, Fgeo, RatFG, DS.SizeStandard)
        End If

        Try
            ' The fixed length is redesigned only for a support that starts on a wall and has no
            ' end wall. Wall 0 uses ST and MyW; wall 1 uses the right-wall stages DS.StagesR and
            ' DS.MyWall(1).
            If SPS(nSP).WallIndex >= 0 And SPS(nSP).WallIndexEnd < 0 Then
                'IF THE NEW SUPPORT SCTION IS OK THEN CALCULATE GEOTECHICAL CAPACITY
                If Math.Abs(MaxF0) > 0 Then
                    If SPS(nSP).WallIndex = 0 Then
                        Tieback_GEO_Redesign(SPS(nSP), nSP, TB(SPS(nSP).Index), ST, GWT, MyB, MyW, MyI, True, MySoils, tempUserCode, DS, UseCustomLineMode)
                    End If
                    If SPS(nSP).WallIndex = 1 Then
                        Tieback_GEO_Redesign(SPS(nSP), nSP, TB(SPS(nSP).Index), DS.StagesR, GWT, MyB, DS.MyWall(1), MyI, True, MySoils, tempUserCode, DS, UseCustomLineMode)
                    End If
                    'Traspongo categoria capacità delle travi ai puntoni
                    For nst = 0 To NumST
                        ' Structural capacities of the resized section are copied into every
                        ' sharing support, for each stage in which that support is active.
                        For nst2 = 0 To RED_SP.GetUpperBound(0)
                            If SPS(RED_SP(nst2)).IsActive(nst) = True Then
                                SPS(RED_SP(nst2)).PallSTR(nst) = TB(SPS(nSP).Index).Fall
                                SPS(RED_SP(nst2)).PultSTR(nst) = TB(SPS(nSP).Index).Fmax
                            End If
                        Next
                    Next

                End If
            Else  'Support is on the right wall. Copy Active forces and pressurest from left to right
                ' For a support with an end wall or a negative start wall, all four capacities are
                ' set from the steel values in every stage. Its geotechnical allowable therefore
                ' equals the structural one.
                For nst = 0 To NumST
                    SPS(nSP).PallSTR(nst) = TB(SPS(nSP).Index).Fall
                    SPS(nSP).PultSTR(nst) = TB(SPS(nSP).Index).Fmax
                    SPS(nSP).PallGEO(nst) = TB(SPS(nSP).Index).Fall
                    SPS(nSP).PultGEO(nst) = TB(SPS(nSP).Index).Fmax
                Next
            End If


        Catch ex As Exception
            ' Any error is reported in a message box, and the stress ratios below are still
            ' recomputed.
            MsgBox(ex.ToString, , "ERROR")
        End Try

            For nst = 0 To NumST
                For nst2 = 0 To RED_SP.GetUpperBound(0)
                    If SPS(RED_SP(nst2)).IsActive(nst) = True Then
                        Try
                            ' The ratio uses the smaller of the geotechnical and structural
                            ' allowables: Fx 150 with PallGEO 200 and PallSTR 180 gives 150/180 =
                            ' 0.833. An exception leaves that entry's previous ratio.
                            F0 = Math.Min(SPS(RED_SP(nst2)).PallGEO(nst), SPS(RED_SP(nst2)).PallSTR(nst))
                            SPS(RED_SP(nst2)).StressCheck(nst) = Math.Round(SPS(RED_SP(nst2)).Fx(nst) / F0, 3)
                        Catch ex As Exception

                        End Try
                    End If
                Next
            Next


    End Sub

    ''' <summary>
    ''' Returns the steel area needed for RmaxALL. When ResetTB is True, it also writes the
    ''' resulting strand count, area, bar data, Fmax and Fall into TB. The required area is RmaxALL
    ''' / (usedFS × Fy × ConvAE × ConvE), the inverse of TiebackFmax: 600 / (0.6 × 100) = 10 with
    ''' conversions of 1. The return value is this area, or the whole-strand area when strands are
    ''' rounded; a chosen bar's area is written only to TB.
    ''' </summary>
    Public Function Tieback_Amin(ByRef TB As Tieback, ByRef RmaxALL As Double, ByVal ResetTB As Boolean, ByVal MyI As ProjectInformation, ByVal DoROund As Boolean, ByVal DoLogical As Boolean, ByVal UseCustomFS As Boolean, ByVal FScustom As Double, ByRef MySizeStandard As Integer) As Double


        ' determina il numoer di tondini che costituiscono il tirante
        ' sulla base delle seguenti condizioni:

        ' R/Rs <= Rt/Rss
        ' Rs = 0,85*Aftb*Pu*Nst
        'dove:
        ' Rs : Resistenza barra a trazione
        ' Rss = 0.9*0,85*Aftb*Nst
        ' Rt = carico massimo ricevuto da tirante
        ' Rts = Trazione massima (solo spinte - turtti gli stadi di costruzione per l'app_Allowable condition)
        ' Aftb : Area resistente singolo trefolo
        ' Pu : carico unitario di snervamento delle barre
        ' Nst : Numero tondini di acciaio
        ' R/Rt <= Rs/Rti
        Dim Nt As Integer
        Dim Dtondino As Double
        Dim ResetA As Boolean
        Dim CAMBIO_ACCIAIO As Boolean
        dim usedFS as double
        ResetA = False
        CAMBIO_ACCIAIO = False
        ' usedFS is the section's AllSTR unless a custom factor is given, in which case it is the
        ' reciprocal of that factor: FScustom 1/0.9 gives 0.9.
        usedFS = TB.AllSTR
        If UseCustomFS = True Then usedFS = 1 / FScustom
        ' FyCAT is converted from the units of the first UnitConvert entry to the project's unit
        ' system, by the ratio of their fc factors, before being compared with Fy.
        Dim FyCAT As Double = 180 ' kg/cm2
        FyCAT *= UnitConvert(0).fc / UnitConvert(MyI.UnitSystem - 1).fc

        Dim miobar As Rebar
        Dim deltaA, deltaLOG As Double
        deltaLOG = 10000000 'variabile di controllo condizione

        Dim ird As Integer = -1

        'd = Rmax_all / (Rallowable_SPECIFICA * Asteel_bar * Fyield_bar * Unit_conversion * Unit_convertion_factor)
        TieBack_Amin = RmaxALL / (usedFS * TB.Fy * MyI.ConvAE * MyI.ConvE)

        ' With DoLogical, a single strand leads to the catalogue bar search and any other count to
        ' whole-strand rounding. The FyCAT test only decides the branch when Nstrands is not 1 but
        ' CInt rounds it to 1.
        If DoLogical = True Then  'Choose if use logical criteria or not
            If TB.Nstrands = 1 Or FyCAT <= TB.Fy Then 'se è un tondino oppurel fyCAT<fy allora non uso Ms
                Nt = CInt(TB.Nstrands)
                If Nt = 1 Then 'allora l'acciaio può essere di sezione diversa perchè=1 tondino
                    Dim ir1 As Integer
                    ' Picks the catalogue bar with the smallest area strictly above the
                    ' requirement, limited to MySizeStandard unless it is 0; on equal margins the
                    ' later bar wins. With a requirement of 10 and bars of 8, 11 and 12.5 it picks
                    ' 11. With no larger bar, ird stays -1.
                    For ir1 = 0 To Rebars.GetUpperBound(0)
                        If MySizeStandard = 0 Then 'LIBERO!
                            If Rebars(ir1).Ast > TieBack_Amin Then
                                deltaA = Rebars(ir1).Ast - TieBack_Amin
                                If deltaA <= deltaLOG Then
                                    deltaLOG = deltaA
                                    ird = ir1
                                End If
                            End If
                        ElseIf Rebars(ir1).Standard = MySizeStandard Then
                            If Rebars(ir1).Ast > TieBack_Amin Then
                                deltaA = Rebars(ir1).Ast - TieBack_Amin
                                If deltaA <= deltaLOG Then
                                    deltaLOG = deltaA
                                    ird = ir1
                                End If
                            End If
                        End If
                    Next ir1
                Else 'Se nt>1 allora non posso usare diametri diversi tra un trefolo e l'altro per problemi commerciali
                    ' Jumps into the Else block so multi-strand sections share the whole-strand
                    ' rounding.
                    GoTo 10         'Verrà cambiato più avanti
                End If ' end check legato a Nt

            Else
10:             Nt = CInt(Math.Round(TieBack_Amin / TB.Astrand, 0, MidpointRounding.ToEven))
                ' Rounds to the nearest count and adds one if the area is still short. A
                ' requirement of 10 with Astrand 1.4 gives 7.14; 7 strands give 9.8 < 10, so the
                ' result is 8 strands and an area of 11.2.
                If TB.Astrand * Nt < TieBack_Amin Then Nt += 1
                TieBack_Amin = TB.Astrand * Nt
            End If

        Else
            ' Without DoLogical the strand count is kept. The unrounded required area is returned
            ' and, with ResetTB, stored as Afree.
            Nt = CInt(TB.Nstrands)

        End If 'DoLogical -> It considers the strand grouth to Fyd2/Fyd1


        ' Afree takes the required area. If a bar was chosen, Afree becomes Nt × bar area with Nt
        ' = 1, and the bar's name, area and diameter replace the section's. Fmax always uses the
        ' ultimate steel code of design section 0, and Fall uses the factor used for sizing.
        If ResetTB Then
            TB.Nstrands = Nt
            TB.Afree = TieBack_Amin
            If Not ird < 0 Then
                miobar = Rebars(ird)
                TB.Afree = Nt * miobar.Ast 'ricalcolo (serve per pure barre migliori)
                TB.BarName = miobar.Name
                TB.Astrand = miobar.Ast
                TB.Dstrand = miobar.D

            End If
            TB.Fmax = TiebackFmax(TB, MyI, SteelCodes(DesignSections(0).MySupportSteelCodeULT).Rtb)
            TB.Fall = TiebackFmax(TB, MyI, usedFS)
        End If
        ' TiebackFmax already rounds Fmax and Fall, so this mainly rounds Afree to 2 decimals.
        If DoROund Then
            TB.Fall = Math.Round(TB.Fall, 2)
            TB.Afree = Math.Round(TB.Afree, 2)
            TB.Fmax = Math.Round(TB.Fmax, 2)
        End If
    End Function

    ''' <summary>
    ''' Resizes the fixed length of support SP so that its geotechnical capacity at the governing
    ''' stage meets the factored force, then recomputes PultGEO and PallGEO for every active stage.
    ''' The governing stage has the highest Fx / PallGEO. Trial lengths are stepped on a grid of
    ''' FS_Dati_input between a set minimum and FattoreRid, and Tieback_CAPG gives the capacity for
    ''' each trial. Problems are collected in MessRedesign and shown only when MSG_ON is True.
    ''' </summary>
    Public Sub Tieback_GEO_Redesign(ByRef SP As Support, ByVal nSP As Integer, ByRef TB As Tieback,
                       ByRef ST() As Stage, ByRef GWT As GroundWater, ByRef MyB As Boring,
                       ByRef MyW As Wall, ByRef MyI As ProjectInformation, ByVal MSG_ON As Boolean,
                         ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean)


        Dim nst, ii, NumST, UB As Integer

        Dim F0, ForzaMax, FI, FIR, MaxF0 As Double
        Dim PF0 As Double = 0
        Dim ntemp, nst2 As Integer
        Dim ProbCalc As Boolean = False
        Dim MaxFS As Double
        Dim ml, mohr, c, fi1, Force1 As Double
        Dim FSterreno, FSfusto As Double
        Dim MessRedesign As String = ""
        Dim MessCAPG As String
        Dim FSres, MaxFSres As Double
        Dim Foperational As Double
        Dim Die As Double
        Dim FUSI As Double
        Dim FSneed As Double
        Dim Fam As Double
        Dim IsMS As Boolean = False
        Dim Zi As Double
        Dim Zeri As Double
        Dim FattoreRid As Double
        Dim Lfix1 As Double
        Dim Lfix2 As Double
        Dim Diif As Double
        Dim Kr As Double
        Dim FS_Dati_input As Double

        NumST = ST.GetUpperBound(0)
        ' A user-defined capacity skips all changes and goes straight to the message.
        If TB.UserGeoCap = True Then 'IF MAIN ELSE
            MessRedesign = "SUPPORT " & nSP & ", TIEBACK HAS USER DEFINED CAPACITY." & vbCrLf
            MessRedesign = MessRedesign & "REDESIGN CAN NOT BE PERFORMED." & vbCrLf
            ProbCalc = True
        Else  'TIEBACK E NON USER DEFINED


            ' A zero allowable in any active stage means the fixed body is not in soil and ends
            ' the redesign. Otherwise ratios of 0.8 and 1.1 make the 1.1 stage govern; if no ratio
            ' is above 0, nst2 stays at stage 0.
            For nst = 0 To NumST  'cerco la sollecitazione dove questo puntone è piu sollecitato
                If SP.IsActive(nst) = True Then
                    If SP.PallGEO(nst) = 0 Then
                        MessRedesign = "SUPPORT " & nSP & ", TIEBACK DOES NOT HAVE ANY CAPACITY BECAUSE IS IT NOT IN SOIL" & vbCrLf
                        MessRedesign += "REDESIGN OF FIXED LENGTH NOT PERFORMED." & vbCrLf
                        ProbCalc = True
                        GoTo 5
                    Else
                        FIR = SP.Fx(nst) / SP.PallGEO(nst)
                        If FIR > PF0 Then
                            PF0 = FIR
                            nst2 = nst
                        End If
                    End If

                End If
            Next

            ' Step, maximum and minimum fixed lengths come from the first deep-redesign entry of
            ' the design section.
            FS_Dati_input = DS.DEEP_RED(0).TB_DL
            FattoreRid = DS.DEEP_RED(0).TB_Lmax
            Lfix1 = DS.DEEP_RED(0).TB_Lmin
            Select Case MyI.UnitSystem
                Case 1  'FPS
                    ' The maximum is raised when it leaves no room for one step above the given
                    ' minimum. The minimum is then replaced by 12 ft, and a zero step defaults to
                    ' 5. Die is the slice length used to set the Tieback_CAPG slice count.
                    If FattoreRid <= Lfix1 + FS_Dati_input Then FattoreRid = Lfix1 + 10 'In ft
                    Lfix1 = 12 'In feet, set automatically
                    If FS_Dati_input = 0 Then FS_Dati_input = 5
                    Die = 1 'In inch, set automatically
                Case Is > 1
                    ' Metric example: minimum 3, step 0.5 and maximum 3 give 3 <= 3.5, so the
                    ' maximum becomes 7. The minimum is then set to 4 and Die to 0.25.
                    If FattoreRid <= Lfix1 + FS_Dati_input Then FattoreRid = Lfix1 + 4 'In meter
                    If FS_Dati_input = 0 Then FS_Dati_input = 0.5
                    Die = 0.25  'In cm
                    Lfix1 = 4 'In meter
            End Select

            MaxFS = TB.FSgeo
            FSterreno = 1
            FSfusto = 1
            ' MaxFS ends as 1 times any anchor factors. When both a multiple code and a soil code
            ' apply, the two factors multiply, e.g. 1.1 × 1.2 = 1.32.
            MaxFS = 1
            ' FSfusto, the fixed-body factor, comes from the stage override or from the section's
            ' FSgeo.
            If ST(nst2).Use_UserTiebackGEOFS = True Then
                FSfusto = ST(nst2).FS_TiebackGEO
            Else
                FSfusto = TB.FSgeo
            End If
            If ST(nst2).UseMultipleCodes = True Then
                If SP.IsPermanent = False Then
                    MaxFS = MaxFS * tempUserCode.S(0).F_ANCH_T
                Else
                    MaxFS = MaxFS * tempUserCode.S(0).F_ANCH_P
                End If
            End If
            If ST(nst2).SoilCode_Use = True Then
                If SP.IsPermanent = False Then
                    MaxFS = MaxFS * SoilCodes(ST(nst2).SoilCode_Index).S(ST(nst2).SoilCode_Case).F_ANCH_T
                Else
                    MaxFS = MaxFS * SoilCodes(ST(nst2).SoilCode_Index).S(ST(nst2).SoilCode_Case).F_ANCH_P
                End If
            End If
            ' FSterreno is the user code's skin-friction factor, replaced by the soil code's F_Su
            ' when a soil code is used. Either code can force FSfusto back to 1 when it does not
            ' allow a user geotechnical factor.
            If ST(nst2).UseMultipleCodes = True Or ST(nst2).SoilCode_Use = True Then
                FSterreno = tempUserCode.S(0).F_Qskin
            End If

            If ST(nst2).Use_UserTiebackGEOFS = True Then
                FSfusto = ST(nst2).FS_TiebackGEO
            End If
            If ST(nst2).SoilCode_Use = True Then
                FSterreno = SoilCodes(ST(nst2).SoilCode_Index).S(ST(nst2).SoilCode_Case).F_Su
                If SoilCodes(ST(nst2).SoilCode_Index).S(ST(nst2).SoilCode_Case).AllowFSgeoUSER = False Then
                    FSfusto = 1
                End If
            End If
            If ST(nst2).UseMultipleCodes = True Then
                If tempUserCode.S(0).AllowFSgeoUSER = False Then
                    FSfusto = 1
                End If
            End If

            ' Compares the factored force with the reduced ultimate capacity. Fx 200, MaxFS 1.1,
            ' PultGEO 500, FSfusto 2 and FSterreno 1 give 220 against 250, so the length is
            ' shortened; a force above 250 would lengthen it.
            If Math.Abs(SP.Fx(nst2)) * MaxFS > SP.PultGEO(nst2) / (FSfusto * FSterreno) Then 'BY INCREASING FIXED LENGTH,
                ' The error was corrected by the total resistance calculation be influenced by the GROUT compressive strength
                ' The error was corrected by the total resistance calculation be influenced by the GROUT compressive strength
                ForzaMax = SP.Lfix
                ' ForzaMax and Diif both hold the trial fixed length in the loops below, and
                ' SP.Lfix is overwritten with each trial.
                Lfix2 = ForzaMax
                Diif = ForzaMax
                Do While ForzaMax <= FattoreRid
                    ' The slice count is the trial length divided by Die, at least 10: 4 with Die
                    ' 0.25 gives 16.
                    ntemp = CInt(ForzaMax / Die)
                    ntemp = Math.Max(ntemp, 10)
                    SP.Lfix = Diif
                    MessCAPG = " "
                    ' Capacity for the trial length at the governing stage, reduced by both
                    ' factors and then compared with the factored force.
                    F0 = Tieback_CAPG(nst2, SP, ST(nst2), GWT, MyW, MyB, ntemp, MyI.UnitSystem, MySoils, tempUserCode, DS, DS.UseSoilBonds, TB, UseCustomLineMode, False, MessCAPG) / (FSfusto * FSterreno)
                    If F0 >= SP.Fx(nst2) * MaxFS Then
                        MessCAPG = " "
                        SP.PultGEO(nst2) = F0
                        GoTo 4
                    End If
                    ' The next trial snaps up to the following multiple of the step: 5.3 with step
                    ' 0.5 gives Int(11.6) × 0.5 = 5.5.
                    ForzaMax = Int((Diif + FS_Dati_input) / FS_Dati_input) * FS_Dati_input
                    Diif = ForzaMax
                Loop
                ' If no trial up to the maximum works, the message is set and control falls
                ' through to the stage recalculation with the last length tried.
                MessRedesign = MessRedesign & "Maximum practical fixed length " & FattoreRid & " for a tieback exceeded" & vbCrLf
                MessRedesign = MessRedesign & "Recommendation: Change the support spacing or fixed body diameter." & vbCrLf
                ProbCalc = True
            Else
                ForzaMax = SP.Lfix
                Lfix2 = ForzaMax
                Diif = ForzaMax
                ' Shortening stops at the first trial that fails; the length then goes back one
                ' step above the failing one.
                Do While ForzaMax >= Lfix1
                    ntemp = CInt(ForzaMax / Die)
                    ntemp = Math.Max(ntemp, 10)
                    SP.Lfix = Diif
                    MessCAPG = " "
                    F0 = Tieback_CAPG(nst2, SP, ST(nst2), GWT, MyW, MyB, ntemp, MyI.UnitSystem, MySoils, tempUserCode, DS, DS.UseSoilBonds, TB, UseCustomLineMode, False, MessCAPG) / (FSfusto * FSterreno)
                    ' A failing trial of 5.5 with step 0.5 sets Lfix back to 6.0, and PultGEO at
                    ' the governing stage is recomputed without the reductions.
                    If F0 < SP.Fx(nst2) * MaxFS Then
                        SP.Lfix = Diif + FS_Dati_input
                        ForzaMax = Diif + FS_Dati_input
                        MessCAPG = " "
                        SP.PultGEO(nst2) = Tieback_CAPG(nst2, SP, ST(nst2), GWT, MyW, MyB, ntemp, MyI.UnitSystem, MySoils, tempUserCode, DS, DS.UseSoilBonds, TB, UseCustomLineMode, False, MessCAPG)
                        GoTo 4
                    End If
                    ' The next trial snaps down: 6.2 with step 0.5 gives Int(11.4) × 0.5 = 5.5.
                    ForzaMax = Int((Diif - FS_Dati_input) / FS_Dati_input) * FS_Dati_input
                    Diif = ForzaMax
                Loop
                ' The loop ends only when the next trial drops below the minimum, and SP.Lfix
                ' still holds the last length that met the force.
                If ForzaMax <= Lfix1 Then GoTo 4
                SP.Lfix = Math.Max(ForzaMax, SP.Lfix)
                GoTo 5
            End If
4:          ntemp = CInt(ForzaMax / Die)
            ' Recalculation for all active stages: PultGEO = Tieback_CAPG / MaxFS and PallGEO =
            ' PultGEO / (FSfusto × FSterreno), e.g. 550 / 1.1 = 500 and 500 / 2 = 250, both
            ' rounded to 2 decimals.
            ntemp = Math.Max(ntemp, 10)
            For nst = 0 To ST.GetUpperBound(0)  'cerco la sollecitazione dove questo puntone è piu sollecitato
                If SP.IsActive(nst) = True Then
                    MessCAPG = " "
                    SP.PultGEO(nst) = Math.Round(Tieback_CAPG(nst, SP, ST(nst), GWT, MyW, MyB, ntemp, MyI.UnitSystem, MySoils, tempUserCode, DS, DS.UseSoilBonds, TB, UseCustomLineMode, False, MessCAPG) / MaxFS, 2)
                    SP.PallGEO(nst) = Math.Round(SP.PultGEO(nst) / (FSfusto * FSterreno), 2)
                End If
            Next
        End If
5:      If MSG_ON = True And ProbCalc = True Then MsgBox(MessRedesign, , "DEEP: SUPPORT REDESIGN FAILED")
    End Sub

    ''' <summary>
    ''' Structural resize of the tieback section used by support nSP of design section nDS, across
    ''' all calculated design sections. Type 0 supports that share the section index are collected
    ''' as RED_SP and RED_DS pairs. The one with the highest structural stress ratio supplies the
    ''' design force, and Tieback_Amin resizes the steel. The new allowable and updated ratios are
    ''' written back, and tempECHO receives a text log of the area and strand count before and
    ''' after.
    ''' </summary>
    Public Sub Redesign_TiebackSupport(ByRef nSP As Integer, ByRef nDS As Integer, ByRef TB() As Tieback, ByRef MyW As Wall, ByRef GWT As GroundWater, ByRef MyB As Boring, ByRef MyI As ProjectInformation, ByRef RED_SP() As Integer, ByRef RED_DS() As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS() As DesignSection, ByRef tempECHO As String)
        Dim nst, nst2, nst3, numst, nTB, IBTdim, BeamEndIndex As Integer
        Dim F0, FI, MaxF0, MaxSTR As Double
        Dim Fgeo As Boolean
        Dim RatFG As Double
        Dim FSreduction As Double = 0.9
        Dim FSgeo, FSgeoA, FSgeoP, Fp As Double
        Dim MemF As Boolean = False
        Dim ia, ib, USED_SP, USED_ST, USED_DS As Integer
        Dim Try_useFIXED As Boolean = False
        Dim FI_fusto1, FI_fusto2, FI_fustoI As Double
        Dim FSfusto, FSterreno As Double
        Dim Ntot, N_strand_opt, N_strand_Start As Integer

        'ACTUALLY MEMF SHOULD BE ALWAYS TRUE FOR STRUCTURAL REDESIGN

        nTB = DS(nDS).Supports(nSP).Index  'Trovo indice della trave/tieback per cui eseguire ridimensionamento

        'Prima controllo le varie inclinazioni presenti per uno stesso puntone
        Dim Nred As Integer = -1
        Dim nsp1, nds1 As Integer
        For nds1 = 0 To DS.GetUpperBound(0)
            ' Only calculated sections are searched; a section whose Supports array cannot be
            ' walked is skipped by the empty Catch.
            If DS(nds1).IsCalculated = True Then
                Try
                    For nsp1 = 0 To DS(nds1).Supports.GetUpperBound(0)
                        ' RED_SP and RED_DS grow together, so entry k is support RED_SP(k) of
                        ' section RED_DS(k).
                        If nTB = DS(nds1).Supports(nsp1).Index And DS(nds1).Supports(nsp1).Type = 0 Then
                            Nred += 1
                            ReDim Preserve RED_SP(Nred)
                            RED_SP(Nred) = nsp1
                            ReDim Preserve RED_DS(Nred)
                            RED_DS(Nred) = nds1
                        End If
                    Next

                Catch ex As Exception

                End Try
            End If
        Next

        'Prima cerco condizione peggiore !
        MaxF0 = 0
        MaxSTR = 0
        Dim IndexCapa As Integer
        Dim ST_max As Integer
        ' Picks the support, section and stage with the highest StressCheckSTR; if none is above
        ' 0, the indices stay at 0.
        For nst2 = 0 To RED_SP.GetUpperBound(0)
            nds1 = RED_DS(nst2)
            NumST = DS(nds1).Stages.GetUpperBound(0)
            For nst = 0 To NumST
                If DS(nds1).Supports(RED_SP(nst2)).IsActive(nst) = True Then

                    If DS(nds1).Stages(nst).UseMultipleCodes = True Or DS(nds1).Stages(nst).SoilCode_Use = True Then
                        FSgeoA = tempUserCode.S(0).F_ANCH_T
                        FSgeoP = tempUserCode.S(0).F_ANCH_P
                    Else
                        FSgeoA = 1
                        FSgeoP = 1
                    End If

                    Fp = 1
                    If DS(nds1).Supports(RED_SP(nst2)).IsPermanent = False Then
                        Fp = FSgeoA
                    Else
                        Fp = FSgeoP
                    End If
                    ' This factored maximum is replaced below by the raw force of the governing
                    ' stage.
                    MaxF0 = Math.Max(MaxF0, DS(nds1).Supports(RED_SP(nst2)).Fx(nst) * Fp)
                    If DS(nds1).Supports(RED_SP(nst2)).StressCheckSTR(nst) > MaxSTR Then
                        MaxSTR = DS(nds1).Supports(RED_SP(nst2)).StressCheckSTR(nst)
                        IndexCapa = RED_SP(nst2)
                        USED_SP = nst2
                        USED_DS = nds1
                        USED_ST = nst

                    End If
                End If
            Next
        Next

        ' The design force is the force at the highest structural ratio, not necessarily the
        ' largest force: Fx 150 at ratio 0.9 is used over Fx 200 at ratio 0.8.
        MaxF0 = DS(USED_DS).Supports(IndexCapa).Fx(USED_ST)  'indices have been assigned before in the for/next loop

        If Math.Abs(MaxF0) > 0 Then   'IF NECESSARY, CALL THE SUBROUTINE FORE TO RE-DIMENSION THE SUPPORT
            If MemF = True Then
                Fgeo = True
                RatFG = 1 / FSreduction
            End If
            nTB = DS(USED_DS).Supports(IndexCapa).Index
            ' The strand count is read before resizing so that a change can be detected and
            ' logged.
            Ntot = CInt(TB(nTB).Nstrands)
            tempECHO = "Tieback section: " & TB(nTB).Name & vbCrLf
            tempECHO &= "Initial Asteel= " & Math.Round(TB(nTB).Afree, 3) & GeneralInfo.UnitA & vbCrLf
            tempECHO &= "Initial number of strands = " & Ntot & vbCrLf
            ' Fgeo is passed as False here because MemF stays False in this routine, so
            ' Tieback_Amin sizes with the section's AllSTR.
            Tieback_Amin(TB(DS(USED_DS).Supports(IndexCapa).Index), Math.Abs(MaxF0), True, MyI, True, True, Fgeo, RatFG, DS(USED_DS).SizeStandard)
            tempECHO &= "Optimized Asteel= " & Math.Round(TB(nTB).Afree, 3) & GeneralInfo.UnitA & vbCrLf
            N_strand_opt = CInt(TB(nTB).Nstrands)
            tempECHO &= "Optimized number of strands= " & N_strand_opt & vbCrLf
            ' A changed count renames the section, e.g. 4 strands becoming 5 gives "Optimized 5
            ' strands"; every support using that index then shows the new name.
            If Not Ntot = N_strand_opt Then
                TB(nTB).Name = "Optimized " & N_strand_opt & " strands"
                tempECHO &= "Tieback section renamed to: " & TB(nTB).Name & vbCrLf
            End If
        End If

        'Traspongo categoria capacità delle travi ai puntoni
        For nst2 = 0 To RED_SP.GetUpperBound(0)
            nds1 = RED_DS(nst2)
            NumST = DS(nds1).Stages.GetUpperBound(0)
            For nst = 0 To NumST
                If DS(nds1).Supports(RED_SP(nst2)).IsActive(nst) = True Then
                    Try
                        ' PallSTR takes the absolute allowable of the support's own section index,
                        ' and StressCheckSTR = Fx / PallSTR, e.g. 180 over 200 gives 0.9.
                        DS(nds1).Supports(RED_SP(nst2)).PallSTR(nst) = Math.Abs(TB(DS(nds1).Supports(RED_SP(nst2)).Index).Fall) 'Permanent grouth in structural
                        DS(nds1).Supports(RED_SP(nst2)).StressCheckSTR(nst) = Math.Round(DS(nds1).Supports(RED_SP(nst2)).Fx(nst) / DS(nds1).Supports(RED_SP(nst2)).PallSTR(nst), 3) 'insert a factor to assure the safty at long term.
                        ' The combined ratio uses the smaller allowable only for supports with an
                        ' end wall in sections that use the right wall; other supports take the
                        ' structural ratio. An exception leaves that stage unchanged.
                        If DS(nds1).Supports(RED_SP(nst2)).WallIndexEnd >= 0 And DS(nds1).UseRightWall = True Then
                            F0 = Math.Min(DS(nds1).Supports(RED_SP(nst2)).PallGEO(nst), DS(nds1).Supports(RED_SP(nst2)).PallSTR(nst))
                            DS(nds1).Supports(RED_SP(nst2)).StressCheck(nst) = Math.Round(DS(nds1).Supports(RED_SP(nst2)).Fx(nst) / F0, 3)
                        Else
                            DS(nds1).Supports(RED_SP(nst2)).StressCheck(nst) = DS(nds1).Supports(RED_SP(nst2)).StressCheckSTR(nst)
                        End If


                    Catch ex As Exception

                    End Try
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Geotechnical redesign of the fixed length shared by a tieback section; returns True once a
    ''' support has been updated. The governing support and stage are those with the highest
    ''' StressCheckGEO. A temporary user code is built for them, and Tieback_GEO_Redesign resizes
    ''' that support's fixed length. The rounded length is then copied, and the support design is
    ''' refreshed through Update_SupportDesign.
    ''' </summary>
    Public Function Redesign_TiebackSupportGEO(ByRef nSP As Integer, ByRef nDS As Integer, ByRef TB() As Tieback, ByRef MyB As Boring, ByRef MyI As ProjectInformation, ByRef RED_SP() As Integer, ByRef RED_DS() As Integer, ByRef MySoils() As Soil, ByRef DS() As DesignSection, ByRef OptionRedesignLevel As Boolean) As Boolean
        Dim nst, nst2, nst3, numst, nTB, IBTdim, BeamEndIndex, nST_Para As Integer
        Dim nCode As Integer
        Dim F0, FI, MaxF0, MaxSTR As Double
        Dim Fgeo As Boolean
        Dim RatFG As Double
        Dim FSreduction As Double = 0.9
        Dim FSgeo, FSgeoA, FSgeoP, Fp As Double
        Dim MemF As Boolean = False
        Dim ia, ib, USED_SP, USED_ST, USED_DS As Integer
        Dim Try_useFIXED As Boolean = False
        Dim FI_fusto1, FI_fusto2, FI_fustoI As Double
        Dim FSfusto, FSterreno As Double
        Dim DoneREDESIGN_DS(-1) As Integer
        Dim isdone As Boolean = False
        Dim TempUserCode1 As New General_SoilCode
        Dim MultCodesA(0) As Boolean
        Dim MessRI As String
        Dim Spacer As String = vbTab

        ' TempUserCode1 gets a single code case, which Return_TempUserCode fills before each use.
        TempUserCode1.S = New SoilCodeCase(0) {}
        nTB = DS(nDS).Supports(nSP).Index  'Trovo indice della trave/tieback per cui eseguire ridimensionamento

        'Prima controllo le varie inclinazioni presenti per uno stesso puntone
        Dim Nred As Integer = -1
        Dim nsp1, nds1 As Integer
        ' By default supports are matched by tieback section index. With OptionRedesignLevel True,
        ' they are matched by position nSP in every calculated section, whatever section they use.
        If OptionRedesignLevel = False Then
            For nds1 = 0 To DS.GetUpperBound(0)
                If DS(nds1).IsCalculated = True Then
                    Try
                        For nsp1 = 0 To DS(nds1).Supports.GetUpperBound(0)
                            If DS(nds1).Supports(nsp1).Type = 0 Then  'support is a tieback
                                If DS(nds1).UseRightWall = True Then
                                    ' Tiebacks with both a start and an end wall in a right-wall
                                    ' section are skipped, and GoTo 10 continues with the next
                                    ' support.
                                    If DS(nds1).Supports(nsp1).WallIndex >= 0 And DS(nds1).Supports(nsp1).WallIndexEnd >= 0 Then ' Tieback on both sides, redesign will be performed directly in coupled support
                                        GoTo 10
                                    End If
                                End If
                                If nTB = DS(nds1).Supports(nsp1).Index Then
                                    Nred += 1
                                    ReDim Preserve RED_SP(Nred)
                                    RED_SP(Nred) = nsp1
                                    ReDim Preserve RED_DS(Nred)
                                    RED_DS(Nred) = nds1
                                End If
                            End If
10:                     Next

                    Catch ex As Exception

                    End Try
                End If
            Next
        Else
            For nds1 = 0 To DS.GetUpperBound(0)
                If DS(nds1).IsCalculated = True Then
                    Try
                        For nsp1 = 0 To DS(nds1).Supports.GetUpperBound(0)
                            If DS(nds1).Supports(nsp1).Type = 0 And nsp1 = nSP Then  'support is a tieback
                                If DS(nds1).UseRightWall = True Then
                                    If DS(nds1).Supports(nsp1).WallIndex >= 0 And DS(nds1).Supports(nsp1).WallIndexEnd >= 0 Then ' Tieback on both sides, redesign will be performed directly in coupled support
                                        GoTo 20
                                    End If
                                End If

                                Nred += 1
                                ReDim Preserve RED_SP(Nred)
                                RED_SP(Nred) = nsp1
                                ReDim Preserve RED_DS(Nred)
                                RED_DS(Nred) = nds1
                            End If
20:                     Next

                    Catch ex As Exception

                    End Try
                End If
            Next
        End If


        'Prima cerco condizione peggiore !
        MaxF0 = 0
        MaxSTR = 0
        Dim ST_max As Integer
        For nst2 = 0 To RED_SP.GetUpperBound(0)
            nds1 = RED_DS(nst2)
            NumST = DS(nds1).Stages.GetUpperBound(0)

            For nst = 0 To NumST
                ' The governing entry has the highest geotechnical ratio over all stages. If none
                ' is above 0, the routine changes nothing and returns False.
                If DS(nds1).Supports(RED_SP(nst2)).StressCheckGEO(nst) > MaxSTR Then
                    MaxSTR = DS(nds1).Supports(RED_SP(nst2)).StressCheckGEO(nst)
                    ST_max = RED_SP(nst2)
                    USED_SP = nst2
                    USED_DS = nds1
                    USED_ST = nst
                End If
            Next
        Next

        ' The force read is wrapped in Try, so a bad index does not stop the redesign.
        Try
            MaxF0 = DS(USED_DS).Supports(ST_max).Fx(USED_ST)  'indices have been assigned before in the for/next loop
        Catch ex As Exception
        End Try
        If Math.Abs(MaxSTR) > 0 Then   'IF NECESSARY, CALL THE SUBROUTINE FORE TO RE-DIMENSION THE SUPPORT
            nST_Para = DS(USED_DS).Supports(ST_max).WallIndex
            ' nCode is the first enabled multiple code of stage 0; it keeps its last value (0 at
            ' start) when none is enabled.
            If DS(USED_DS).Stages(0).UseMultipleCodes = True Then
                For nst3 = 0 To DS(USED_DS).Stages(0).Mult_Codes.GetUpperBound(0)
                    If DS(USED_DS).Stages(0).Mult_Codes(nst3) = True Then
                        nCode = nst3
                        Exit For
                    End If
                Next nst3
            End If

            Return_TempUserCode(USED_ST, DS(USED_DS), nCode, TempUserCode1)

            ' Left-wall supports use the section's Stages and Water(0), and right-wall ones use
            ' StagesR and Water(1); both use the wall given by the support's WallIndex.
            If DS(USED_DS).Supports(ST_max).WallIndex = 0 Then Tieback_GEO_Redesign(DS(USED_DS).Supports(ST_max), ST_max, TB(DS(USED_DS).Supports(ST_max).Index), DS(USED_DS).Stages, DS(USED_DS).Water(0), MyB, DS(USED_DS).MyWall(nST_Para), MyI, True, MySoils, TempUserCode1, DS(USED_DS), DS(USED_DS).UseCustomLineMode)
            If DS(USED_DS).Supports(ST_max).WallIndex = 1 Then Tieback_GEO_Redesign(DS(USED_DS).Supports(ST_max), ST_max, TB(DS(USED_DS).Supports(ST_max).Index), DS(USED_DS).StagesR, DS(USED_DS).Water(1), MyB, DS(USED_DS).MyWall(nST_Para), MyI, True, MySoils, TempUserCode1, DS(USED_DS), DS(USED_DS).UseCustomLineMode)

            ' The redesigned fixed length, rounded to 3 decimals, is what gets copied to the
            ' collected supports.
            Dim FF As Double = Math.Round(DS(USED_DS).Supports(ST_max).Lfix, 3)
            For nst2 = 0 To RED_SP.GetUpperBound(0)
                nds1 = RED_DS(nst2)

                If DS(nds1).Stages(0).UseMultipleCodes = True Then
                    For nst3 = 0 To DS(nds1).Stages(0).Mult_Codes.GetUpperBound(0)
                        If DS(nds1).Stages(0).Mult_Codes(nst3) = True Then
                            nCode = nst3
                            Exit For
                        End If
                    Next nst3
                End If
                ' The copy and Update_SupportDesign run only for the first active stage of the
                ' first collected support, because GoTo 30 and the Exit For at label 30 leave the
                ' outer loop after one pass.
                DS(nds1).Supports(RED_SP(nst2)).Lfix = FF
                For nst = 0 To DS(nds1).Stages.GetUpperBound(0)
                    If DS(nds1).Supports(RED_SP(nst2)).IsActive(nst) = True Then

                        Return_TempUserCode(nst, DS(nds1), nCode, TempUserCode1)
                        nST_Para = DS(nds1).Supports(RED_SP(nst2)).WallIndex

                        Update_SupportDesign(nst, DS(nds1).Supports, DS(nds1).MyWall(nST_Para), MyB, MyI.UnitSystem, MySoils, TempUserCode1, DS(nds1), nds1, DS(nds1).UseCustomLineMode, RED_SP(nst2), MessRI, Spacer)

                        ' isdone becomes True only when an active stage was found, and it is the
                        ' return value.
                        isdone = True
                        GoTo 30
                    End If
                Next nst
30:             Exit For 'In recalculation already evaluate all the sections
            Next

        End If

        Return isdone
    End Function

    ''' <summary>
    ''' Appends one tieback to e as text. The name comes first on its own line. Next is one
    ''' DIVS-separated line of numbers, colors and flags ending with UserGeoCap, followed by extra
    ''' lines gated by MyVER. Colors are written as ARGB integers and booleans as True or False. The
    ''' order must match StringToTieback exactly.
    ''' </summary>
    Public Sub TiebackToString(ByRef e As String, ByRef S As Tieback, ByRef DIVS As String, ByVal MyVER As Double)
        e = e & S.Name & vbCrLf
        e = e & S.Afix & DIVS & S.Afree & DIVS & S.Astrand & DIVS & S.Dfix & DIVS & S.Dstrand & DIVS & S.Efix & DIVS & S.Efree & DIVS
        e = e & S.Fc & DIVS & S.Fy & DIVS & S.FSgeo & DIVS
        e = e & S.Fall & DIVS & S.FallGEO & DIVS & S.Fmax & DIVS & S.FmaxGEO & DIVS

        e = e & S.FixColor.ToArgb & DIVS & S.StrandColor.ToArgb & DIVS
        e = e & S.IsPressured & DIVS & S.Nstrands & DIVS & S.Pressure & DIVS
        e = e & S.UseAdhesionFactors & DIVS
        e = e & S.UseC_mult & DIVS
        e = e & S.Cmult & DIVS
        e = e & S.aC1 & DIVS
        e = e & S.aC2 & DIVS
        e = e & S.Clim1 & DIVS
        e = e & S.Clim2 & DIVS
        e = e & S.UseDFR_mult & DIVS
        e = e & S.DFRmult & DIVS
        e = e & S.AllSTR & DIVS        'sti 2 parametri servono solo per KEEP BACK COMPATIBILITY
        e = e & S.UserGeoCap & vbCrLf

        If MyVER >= 6.1 Then e = e & S.UseWire & vbCrLf
        If MyVER >= 8.08 Then e = e & S.ConcMatIndex & DIVS & S.RebarMatIndex & vbCrLf
        If MyVER >= 8.09 Then
            ' An empty BarName is replaced by "No section" before writing, because the reader
            ' advances by the length of the name it reads. S is ByRef, so the placeholder also
            ' stays in the caller's tieback.
            If S.BarName = "" Then S.BarName = "No section"
            e = e & S.BarName & vbCrLf
        End If

        If MyVER >= 8.182 Then
            ' Empty manufacturer strings become a single space; as S is ByRef, the spaces remain
            ' in the caller's tieback.
            If S.Manufacturer = "" Then S.Manufacturer = " "
            If S.Telephone = "" Then S.Telephone = " "
            If S.ManWeb = "" Then S.ManWeb = " "
            If S.ManCountry = "" Then S.ManCountry = " "
            e = e & S.Manufacturer & DIVS & S.Telephone & DIVS & S.ManWeb & DIVS & S.ManCountry & DIVS
            e = e & S.Dinternal & DIVS & S.Ixx & DIVS & S.Sxx & DIVS & S.Zxx & DIVS & S.MUxx & DIVS & S.VUxx & vbCrLf
        End If
        If MyVER >= 9.045 Then e = e & S.Type & vbCrLf '0: monostrand, 1: multistrand
    End Sub
    ''' <summary>
    ''' Reads one tieback written by TiebackToString, starting at character nST of e, and returns
    ''' the position just after it. Each GetTextToChar call reads up to the next delimiter. NS then
    ''' advances by the length of the parsed value's ToString plus 1 for DIVS or 2 for vbCrLf. A
    ''' field must therefore format back to the text it was read from: a stored "1.50" parsed as 1.5
    ''' would advance 3 characters instead of 4. Fields from 8.182 on are read with GetTextToCharNew
    ''' in turn without any change to NS here, so it must move NS itself.
    ''' </summary>
    Public Function StringToTieback(ByRef e As String, ByVal nST As Integer, ByRef S As Tieback, ByRef DIVS As String, ByVal MyVER As Double) As Integer
        Dim tempstring, tempstring2 As String
        ' numst is the last valid index of e, used as the read limit for GetTextToChar.
        Dim numst As Integer = CInt(e.Length - 1)
        Dim NS As Integer = nST
        S.Name = GetTextToChar(e, NS, numst, vbCrLf, True)
        tempstring = S.Name.ToString
        ' The extra 2 skips the vbCrLf after the name.
        NS += tempstring.Length + 2
        S.Afix = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.Afix.ToString
        NS += tempstring.Length + 1
        S.Afree = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.Afree.ToString
        NS += tempstring.Length + 1
        S.Astrand = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.Astrand.ToString
        NS += tempstring.Length + 1
        S.Dfix = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.Dfix.ToString
        NS += tempstring.Length + 1
        S.Dstrand = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.Dstrand.ToString
        NS += tempstring.Length + 1
        S.Efix = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.Efix.ToString
        NS += tempstring.Length + 1
        S.Efree = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.Efree.ToString
        NS += tempstring.Length + 1
        S.Fc = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.Fc.ToString
        NS += tempstring.Length + 1
        S.Fy = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.Fy.ToString
        NS += tempstring.Length + 1
        S.FSgeo = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.FSgeo.ToString
        NS += tempstring.Length + 1

        S.Fall = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.Fall.ToString
        NS += tempstring.Length + 1
        S.FallGEO = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.FallGEO.ToString
        NS += tempstring.Length + 1
        S.Fmax = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.Fmax.ToString
        NS += tempstring.Length + 1
        S.FmaxGEO = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.FmaxGEO.ToString
        NS += tempstring.Length + 1

        tempstring2 = GetTextToChar(e, NS, numst, DIVS, True)

        ' Colors are parsed as integers and converted with Color.FromArgb; here NS advances by the
        ' raw text length.
        Dim templong As Integer = CInt(tempstring2)
        S.FixColor = Color.FromArgb(templong)
        tempstring = tempstring2.ToString
        NS += tempstring.Length + 1
        tempstring2 = GetTextToChar(e, NS, numst, DIVS, True)
        templong = CInt(tempstring2)

        S.StrandColor = Color.FromArgb(templong)
        tempstring = tempstring2.ToString
        NS += tempstring.Length + 1
        ' Booleans and numbers are assigned from the returned text by implicit conversion.
        S.IsPressured = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.IsPressured.ToString
        NS += tempstring.Length + 1
        S.Nstrands = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.Nstrands.ToString
        NS += tempstring.Length + 1
        S.Pressure = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.Pressure.ToString
        NS += tempstring.Length + 1
        S.UseAdhesionFactors = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.UseAdhesionFactors.ToString
        NS += tempstring.Length + 1
        S.UseC_mult = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.UseC_mult.ToString
        NS += tempstring.Length + 1
        S.Cmult = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.Cmult.ToString
        NS += tempstring.Length + 1
        S.aC1 = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.aC1.ToString
        NS += tempstring.Length + 1
        S.aC2 = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.aC2.ToString
        NS += tempstring.Length + 1
        S.Clim1 = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.Clim1.ToString
        NS += tempstring.Length + 1
        S.Clim2 = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.Clim2.ToString
        NS += tempstring.Length + 1
        S.UseDFR_mult = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.UseDFR_mult.ToString
        NS += tempstring.Length + 1
        S.DFRmult = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.DFRmult.ToString
        NS += tempstring.Length + 1
        S.AllSTR = GetTextToChar(e, NS, numst, DIVS, True)
        tempstring = S.AllSTR.ToString
        NS += tempstring.Length + 1
        ' UserGeoCap ends the main line, so the step is 2 for vbCrLf.
        S.UserGeoCap = GetTextToChar(e, NS, numst, vbCrLf, True)
        tempstring = S.UserGeoCap.ToString
        NS += tempstring.Length + 2

        If MyVER >= 6.1 Then
            tempstring = GetTextToChar(e, NS, numst, vbCrLf, True)
            S.UseWire = tempstring
            NS += tempstring.Length + 2
        End If

        ' The two material indices share one line, with DIVS between them.
        If MyVER >= 8.08 Then
            tempstring = GetTextToChar(e, NS, numst, DIVS, True)
            S.ConcMatIndex = CInt(tempstring)
            NS += tempstring.Length + 1
            tempstring = GetTextToChar(e, NS, numst, vbCrLf, True)
            S.RebarMatIndex = CInt(tempstring)
            NS += tempstring.Length + 2
        End If

        If MyVER >= 8.09 Then
            tempstring = GetTextToChar(e, NS, numst, vbCrLf, True)
            S.BarName = tempstring
            NS += tempstring.Length + 2
        Else
            S.BarName = "No Section"
        End If

        ' Files up to 8.181 have no section-property line. Properties are computed from Dstrand
        ' and Dinternal through Tieback_SetSxxZxxIxx with GeneralInfo, and Dinternal, MUxx and
        ' VUxx are then set to 0.
        If MyVER <= 8.181 Then
            Tieback_SetSxxZxxIxx(S, GeneralInfo)
            S.Dinternal = 0
            S.MUxx = 0
            S.VUxx = 0
        Else
            S.Manufacturer = GetTextToCharNew(e, NS, DIVS)
            S.Telephone = GetTextToCharNew(e, NS, DIVS)
            S.ManWeb = GetTextToCharNew(e, NS, DIVS)
            S.ManCountry = GetTextToCharNew(e, NS, DIVS)
            S.Dinternal = GetTextToCharNew(e, NS, DIVS)
            S.Ixx = GetTextToCharNew(e, NS, DIVS)
            S.Sxx = GetTextToCharNew(e, NS, DIVS)
            S.Zxx = GetTextToCharNew(e, NS, DIVS)
            S.MUxx = GetTextToCharNew(e, NS, DIVS)
            S.VUxx = GetTextToCharNew(e, NS, vbCrLf)
        End If

        If MyVER >= 9.045 Then
            S.Type = GetTextToCharNew(e, NS, vbCrLf)


        Else
            ' Older files load as Type 0, monostrand according to the writer's note.
            S.Type = 0
        End If


        ' NS points past the last line read, so the caller can read the next record from there.
        Return NS
    End Function

    ''' <summary>
    ''' Updates global tiebacks whose AllSTR is above 1, treating such a value as a safety factor.
    ''' AllSTR becomes the allowable steel-code ratio of DS(0), and Fmax and Fall are recomputed
    ''' with the ultimate ratio and the new AllSTR. Any exception ends the loop silently and leaves
    ''' the later tiebacks unchanged.
    ''' </summary>
    Public Sub RecheckTiebackCapacity(ByRef DS() As DesignSection)
        Dim nr, nc As Integer
        Try

            For nr = 0 To Tiebacks.GetUpperBound(0)
                If Tiebacks(nr).AllSTR > 1 Then 'Se  la vecchia version del PRB cioè FS gestito a livello di capacità....
                    'Attenzione: il FS dovrebbe cambiare con il tipo SupportSteelCode(n).NomeCode e Lspacing, 
                    'In questo caso c'è solo 1 tipo di tieback (max) quindi il codice è sempre lo stesso 
                    Tiebacks(nr).AllSTR = SteelCodes(DS(0).MySupportSteelCodeALL).Rtb 'sostituisce il FS=2.1 
                    ' For example, with an allowable ratio of 0.6, Afree 10, Fy 100 and
                    ' conversions of 1, Fall becomes 600, whatever the old factor was.
                    Tiebacks(nr).Fmax = Math.Round(TiebackFmax(Tiebacks(nr), DS(0).ProjectInfo, SteelCodes(DS(0).MySupportSteelCodeULT).Rtb), 2) 'ottiene capacità massima Ultima e sammissibile
                    Tiebacks(nr).Fall = Math.Round(TiebackFmax(Tiebacks(nr), DS(0).ProjectInfo, Tiebacks(nr).AllSTR), 2)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    '------------------------------------------PUBLIC FUNCTIONS-------------------------------------------
    Public Function UsedTiebacksInAllDesignSections(ByRef DS() As DesignSection, ByRef Iused() As Integer) As Boolean
        ' Collects the tieback section indices used anywhere: each design section appends its Type
        ' 0 support indices to Iused. If any were found, duplicates and -1 entries are then
        ' removed. Iused keeps whatever it held on entry, and new entries are added after it.
        Dim nDS, nDS2, ii As Integer
        Dim MyFL, RetFAL As Boolean
        nDS2 = DS.GetUpperBound(0)
        nDS = DS.GetUpperBound(0)
        ' RetFAL becomes True if any section reports a tieback support.
        For ii = 0 To nDS
            MyFL = UsedTiebacks(DS(ii), Iused)
            If MyFL = True Then RetFAL = True
        Next

        If RetFAL Then
            nDS = Array_removeDuplicates(Iused)
            ' Removing from the end backward keeps the indices of entries not yet visited
            ' unchanged.
            For ii = Iused.GetUpperBound(0) To 0 Step -1
                If Iused(ii) = -1 Then Array_RemoveItem(Iused, ii)
            Next
        End If
        Return RetFAL

    End Function
    ''' <summary>
    ''' Appends the Index of each Type 0 support in DS to Iused, after its existing entries, and
    ''' returns True if at least one was added. It returns False when DS has no support array or no
    ''' tieback support. Duplicates are kept here; UsedTiebacksInAllDesignSections removes them.
    ''' </summary>
    Public Function UsedTiebacks(ByRef DS As DesignSection, ByRef Iused() As Integer) As Boolean
        Dim i, nSP As Integer
        Dim UB As Integer
        nSP = -1
        ' An Iused of Nothing starts at upper bound -1, so ReDim Preserve creates it on the first
        ' tieback.
        If Iused Is Nothing Then
            UB = -1
        Else
            UB = Iused.GetUpperBound(0)
        End If

        If DS.Supports Is Nothing Then Return False 'NB CREATE SP AT START.

        nSP = DS.Supports.GetUpperBound(0)
        For i = 0 To nSP
            If DS.Supports(i).Type = 0 Then
                UB = UB + 1
                ReDim Preserve Iused(UB)
                Iused(UB) = DS.Supports(i).Index
                UsedTiebacks = True
            End If
        Next
    End Function


End Module
