''' <summary>
''' Manages the soil reinforcements (steel strips, steel grids, geogrids and geotextiles) that
''' belong to a design section. The module-level routines add, delete, draw, serialize and
''' batch-compute over DS.SoilReinforcements, while the SoilReinforcement class holds each item's
''' geometry, its per-stage input arrays and its per-stage results. SetSoilReinfElements must run
''' before any capacity work: it splits the line into nodes Xi/Zi and sizes the result arrays.
''' CalculateSTR_* then fills structural capacity PultSTR, and SetSoilReinfSkinFrictionsAtEachNode
''' fills unit resistance qU and cumulative pullout sFu. During slope analysis, SoilReinf_FxFyMXY
''' intersects each active item with a trial surface and takes the smaller of pullout and structural
''' capacity. Calculate_Envelopes and the global-envelope routines reduce the per-stage checks to
''' the maxima shown by Draw and DrawResult.
''' </summary>
Module MOD_SoilReinforcement
    ''' <summary>
    ''' Draws every reinforcement of the section for stage MyN, which Draw receives as its stage
    ''' index. Tiebacks(0) is passed only so that Draw can size the head plate from its Dfix.
    ''' GetUpperBound on a Nothing array throws, and so does any failing Draw call; the empty Catch
    ''' absorbs the exception, so drawing stops at that point and the caller is not told.
    ''' </summary>
    Sub DrawSoilReinforcements(ByRef DS As MOD_DesignSections.DesignSection, ByRef MyN As Integer, ByRef g As Graphics, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As MODgraphs.GraphSetting, ByVal MyI As MODprojectInfo.ProjectInformation, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer, ByRef MyFont As Font)
        Try
            Dim i As Integer
            For i = 0 To DS.SoilReinforcements.GetUpperBound(0)
                DS.SoilReinforcements(i).Draw(g, Tiebacks(0), MyN, Xo, Yo, MyG, MyI, ShowTransparentB, TranLevel, ShowStressCheckB, ResultOptionB, MyFont)
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Appends one reinforcement whose head is (X1,Z1) and whose far end is (X2,Z2). Its per-stage
    ''' arrays are sized to the section's stage count, and it is active from stage MyN through the
    ''' last stage.
    ''' </summary>
    Sub AddSoilReinforcement(ByRef DS As MOD_DesignSections.DesignSection, ByRef MyN As Integer, ByRef X1 As Double, ByRef Z1 As Double, ByRef X2 As Double, ByRef Z2 As Double)
        Dim i As Integer
        Dim Nreinf As Integer
        Try
            ' When no reinforcements exist yet, GetUpperBound on the Nothing array throws, and the
            ' Catch turns that into -1, so the first append lands at index 0.
            Nreinf = DS.SoilReinforcements.GetUpperBound(0)
        Catch ex As Exception
            Nreinf = -1
        End Try
        Nreinf = Nreinf + 1
        ' ReDim Preserve keeps the existing objects and adds one empty slot at the end, which the
        ' next line fills.
        ReDim Preserve DS.SoilReinforcements(Nreinf)
        ' The arguments give the stage upper bound, MyN as the first active stage, the two end
        ' points, catalogue index 0 and type 0 (steel strip). Because the constructor marks stages
        ' MyN..last as active, earlier stages stay inactive.
        DS.SoilReinforcements(Nreinf) = New SoilReinforcement(DS.Stages.GetUpperBound(0), MyN, X1, Z1, X2, Z2, 0, 0)
        ' Names are 1-based while slots are 0-based: the item in slot 2 becomes "Reinforcement 3".
        DS.SoilReinforcements(Nreinf).Name = "Reinforcement " & (Nreinf + 1)
    End Sub
    ''' <summary>
    ''' Removes the item at position MyN. It copies each later item's input data one slot down and
    ''' then trims the array by one. When MyN is greater than the upper bound, nothing changes.
    ''' </summary>
    Sub DeleteSoilReinforcement(ByRef SL() As SoilReinforcement, ByRef MyN As Integer)
        Dim i As Integer
        Dim Ndef As Integer
        Try
            Ndef = SL.GetUpperBound(0)
            ' When the last item is removed and it was the only one, the array becomes Nothing
            ' rather than an empty array, so every caller must test for Nothing before using
            ' GetUpperBound.
            If MyN = Ndef Then
                If Ndef > 0 Then
                    ReDim Preserve SL(Ndef - 1)
                Else
                    SL = Nothing
                End If
            ElseIf MyN < Ndef Then
                ' Copy writes field values into the existing object in slot i instead of moving
                ' references, and it gives that object fresh result arrays. Shifted items
                ' therefore lose their computed results. Example with upper bound 3 and MyN = 1:
                ' slot 1 takes slot 2's data, slot 2 takes slot 3's data, and then the array is
                ' cut to 0..2.
                For i = MyN To Ndef - 1
                    SL(0).Copy(SL(i + 1), SL(i))
                Next
                ReDim Preserve SL(Ndef - 1)
            End If
        Catch ex As Exception
            ' Any exception, such as a Nothing array or a negative MyN, is absorbed here, and the
            ' array keeps whatever state it had reached.
            Ndef = -1
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds one of the global section catalogues in MOD_Geogrids with a single default entry.
    ''' MyType uses the same codes as SoilReinforcement.Type. Because ReDim runs without Preserve,
    ''' any earlier entries in that catalogue are discarded.
    ''' </summary>
    Sub CreateStructuralSections(ByRef MyType As Integer)
        Select Case MyType
            Case 0 'steel straps
                ReDim SteelStrips(0)
                SteelStrips(0) = New MOD_Geogrids.SteelStrip
                SteelStrips(0).Name = "SteelStrip 0"
                SteelStrips(0).b = 20.0#
                SteelStrips(0).Ec = 1.0#
                SteelStrips(0).Is_SteelGrid = False
                SteelStrips(0).Rebar_mat_index = 0
                ' The cross-section area is derived as width times thickness; with these defaults
                ' it is 20 × 1 = 20.
                SteelStrips(0).Ac = SteelStrips(0).b * SteelStrips(0).Ec
            Case 1
                ReDim GeoGrids(0)
                GeoGrids(0) = New MOD_Geogrids.GeoGrid
                GeoGrids(0).Name = "Geogrid 0"
                GeoGrids(0).Is_Unixial = False
                GeoGrids(0).LL = 70.0#
                GeoGrids(0).LW = 8.0#
                GeoGrids(0).Polymer = "PP"
                GeoGrids(0).TJ = 0.5
                GeoGrids(0).TLR = 0.22
                GeoGrids(0).TTR = 0.13
                GeoGrids(0).Uweight = 0.22
                GeoGrids(0).AL = 3.9 '% creep
                GeoGrids(0).AT = 3.9 '% creep
                GeoGrids(0).WLR = 0.23
                GeoGrids(0).WTR = 0.28
                GeoGrids(0).carbon = 2.0#
                GeoGrids(0).ULS = 30.0
            Case 2
                ReDim Geotextiles(0)
                Geotextiles(0) = New MOD_Geogrids.Geotextile
                Geotextiles(0).Name = "Geotextile 0"
                Geotextiles(0).LL = 100.0#
                Geotextiles(0).LW = 4.4
                Geotextiles(0).LTS = 200.0#
                Geotextiles(0).TTS = 50.0#
                Geotextiles(0).Strain = 10.0
                Geotextiles(0).Creep = 127.0#
                Geotextiles(0).Polymer = "high tenacity polyester"
                Geotextiles(0).Uweight = 0.48
        End Select
    End Sub
    ''' <summary>
    ''' Resets all three catalogues to one default entry each. Reinforcements whose Index is 0 then
    ''' refer to these entries. MyI and DS are not read.
    ''' </summary>
    Sub SetDefaultSoilreinforcement(ByRef MyI As MODprojectInfo.ProjectInformation, ByVal DS As MOD_DesignSections.DesignSection)
        Dim I As Integer
        CreateStructuralSections(0)
        CreateStructuralSections(1)
        CreateStructuralSections(2)
    End Sub
    ''' <summary>
    ''' For every reinforcement, rebuilds the node layout from its own nDIV and DL, then computes
    ''' structural capacity for all stages. SetSoilReinfElements clears all earlier results through
    ''' ResetResults, so this must run before skin friction and slope forces are computed. Once any
    ''' item throws, the items after it are left untouched.
    ''' </summary>
    Sub SoilrEINF_SetElementsAll(ByRef DS As MOD_DesignSections.DesignSection, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef UserSoilCode As Integer)
        Dim i As Integer
        Dim NR As Integer
        Dim NST As Integer
        Try
            NR = DS.SoilReinforcements.GetUpperBound(0)
            NST = DS.Stages.GetUpperBound(0)
            For i = 0 To NR
                DS.SoilReinforcements(i).SetSoilReinfElements(NST, DS.SoilReinforcements(i).nDIV, DS.SoilReinforcements(i).DL)
                ' The method is called on the item and is also passed the same item as SP; all of
                ' its writes go to SP.
                DS.SoilReinforcements(i).CalculateSTR_AllStages_OneSoilReinf(DS, DS.SoilReinforcements(i), tempUserCode, UserSoilCode)
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Computes node skin friction and pullout capacity for stage MyN, but only for reinforcements
    ''' active in that stage. Inactive items keep their earlier values, which are zero after a
    ''' reset. It relies on Xi and the qU/sFu arrays already being sized by SetSoilReinfElements.
    ''' </summary>
    Sub SoilReinf_SetUltSkin(ByRef DS As MOD_DesignSections.DesignSection, ByRef MyN As Integer, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef MySoils() As MODsoils.Soil, ByRef MyB As ModBorings.Boring, ByRef UseCustomlineMode As Boolean, ByRef UseSlopeCodeB As Boolean)
        Dim i, NR, NST As Integer
        Try
            NR = DS.SoilReinforcements.GetUpperBound(0)
            NST = DS.Stages.GetUpperBound(0)
            For i = 0 To NR
                If DS.SoilReinforcements(i).IsActive(MyN) Then
                    DS.SoilReinforcements(i).SetSoilReinfSkinFrictionsAtEachNode(MyN, DS, MyB, MySoils, tempUserCode, UseCustomlineMode, UseSlopeCodeB)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Appends the reinforcement block to e: a header line, the upper bound NR, each item's text,
    ''' then a closing line. NR is an upper bound, not a count, so three items write 2 and an empty
    ''' list writes -1, which SoilReinfFromString reads back to decide how many items follow.
    ''' </summary>
    Sub SoilReinfToString(ByRef DS As MOD_DesignSections.DesignSection, ByRef DIVS As String, ByRef e As String, ByRef MyVER As Double)
        Dim i, NR As Integer
        Dim PL As String
        Try
            NR = DS.SoilReinforcements.GetUpperBound(0)
        Catch ex As Exception
            NR = -1
        End Try
        e = e & "*SOIL REINFORCEMENT DATA*" & vbNewLine

        e = e & NR & vbNewLine
        If NR >= 0 Then
            For i = 0 To NR
                PL = DS.SoilReinforcements(i).ToString(DIVS, MyVER)
                e = e & PL
            Next
        End If
        e = e & "*END SOIL REINFORCEMENT DATA*" & vbNewLine
    End Sub
    ''' <summary>
    ''' Reads the block written by SoilReinfToString, starting at cursor position n in e. Each
    ''' GetTextToCharNew call returns the next field and moves n past its delimiter, so the reads
    ''' must follow the exact order of the writes.
    ''' </summary>
    Sub SoilReinfFromString(ByRef e As String, ByRef n As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef DIVS As String, ByRef MyVer As Double)
        Dim i, NR As Integer
        Dim Pl As String
        ' Text saved at version 9.02 or earlier carries no reinforcement block, so the list is
        ' cleared and n is left where it was.
        If MyVer <= 9.02 Then
            Try
                DS.SoilReinforcements = Nothing
            Catch ex As Exception
            End Try
        Else
            ' The first read consumes the header line and the second reads the NR line.
            Pl = GetTextToCharNew(e, n, vbNewLine)
            Pl = GetTextToCharNew(e, n, vbNewLine)
            ' The string is converted implicitly to an Integer; -1 means no reinforcements, and
            ' the list is then set to Nothing.
            NR = Pl
            If NR >= 0 Then
                ReDim DS.SoilReinforcements(NR)
                For i = 0 To NR
                    ' A zero-stage placeholder is built first, and FromString then overwrites its
                    ' fields and resizes its stage arrays to the stored count.
                    DS.SoilReinforcements(i) = New SoilReinforcement(0, 0, 0, 0, 0, 0, 0, 0)
                    DS.SoilReinforcements(i).FromString(n, e, DIVS, MyVer)
                Next
            Else
                Try
                    DS.SoilReinforcements = Nothing
                Catch ex As Exception
                End Try
            End If
            ' One more read moves n past the block's closing line, so the next section's reader
            ' starts at its own header.
            Pl = GetTextToCharNew(e, n)
        End If
    End Sub
    ''' <summary>
    ''' Holds one reinforcement: inputs indexed by stage, node coordinates along its length, and
    ''' results indexed by node and stage or by stage alone. The stage count is taken from the upper
    ''' bound of IsActive wherever a method needs it.
    ''' </summary>
    Public Class SoilReinforcement
        Public Name As String 'reinf.name
        Public Type As Integer '0: Steel Strip, 1: Geogrids, 2: Geotextiles
        'GENERAL GEOMETRIC INFO
        Public Lfree As Double 'reinf.Lf,  length of free end, embedded in active wedge
        Public Lfix As Double 'reinf.Lfix, length from its extremity to the interface with the shear zone
        Public Angle As Double  'inreinf.Angle from horizontal
        ''' <summary>
        ''' Spacing of the reinforcement. Forces are divided by it to get values per unit width (Fx
        ''' / S), it caps the effective width in Return_b_Geo, and GenerateSoilReinforcementGroup
        ''' sets it from the horizontal spacing.
        ''' </summary>
        Public S As Double 'del vert
        ''' <summary>
        ''' Overwritten by type at the start of every skin-friction calculation, where it multiplies
        ''' F* × Sv to give qU.
        ''' </summary>
        Public A As Double 'empirical average friction coefficient
        ''' <summary>
        ''' Position of this item's section in SteelStrips, GeoGrids or Geotextiles, and Type
        ''' decides which of the three.
        ''' </summary>
        Public Index As Integer 'reference index
        Public IsPermanent As Boolean 'permanent
        Public IncludeCohesion As Boolean  'Should Cohesion Be Included in Bond ultimate Strength
        Public AdhesionF As Double  'soil reinforcement adhesion factor
        Public C As Double  'a factor applied on the estiamtion of the bond ultimate unit friction according to each soil reinforcement type
        ''' <summary>
        ''' One flag per stage. Its upper bound is the stage count used by ToString, Copy, AddStage,
        ''' SetActiveFrom and ModifyUnits.
        ''' </summary>
        Public IsActive() As Boolean 'is active in each stage 'activie
        Public IsContinuous As Boolean
        Public UseCapacityLoss() As Boolean 'Use capacity loss
        ''' <summary>
        ''' Percentage loss per stage. It is applied through Return_RF_From_Caploss_Percentage only
        ''' where UseCapacityLoss is True for that stage.
        ''' </summary>
        Public CapLoss() As Double
        Public UseCustomCap() As Boolean
        Public CustomCap() As Double 'active capacity
        Public UsePercentageLoss As Boolean

        ''' <summary>
        ''' Input width used by Return_b_Geo for non-continuous geosynthetics. ReturnReinfCapTN
        ''' overwrites it with the effective width it computes.
        ''' </summary>
        Public b_Geo As Double 'maximum value for influence  width of soil reinforcement

        'REINF INPUT
        Public X, Z, X1, Z1, X2, Z2 As Double  'reinf.X, reinf.Z
        ''' <summary>
        ''' nDIV is the minimum number of divisions and DL the target element length;
        ''' SetSoilReinfElements takes whichever gives more nodes.
        ''' </summary>
        Public nDIV, DL As Double  'number of segments on length RF_Le
        Public Fx() As Double   'maximum tension in each support
        ''' <summary>
        ''' Largest tension per stage over all trial sliding surfaces, kept up to date by
        ''' SoilReinf_FxFyMXY.
        ''' </summary>
        Public FxMAX() As Double   'maximum tension in each support
        Public Fq() As Double
        Public Le() As Double
        ''' <summary>
        ''' The node-by-stage result arrays below are sized by ResetSkinElementResults, with the
        ''' first index running from 0 to the last node.
        ''' </summary>
        Public qU(,) As Double 'Unit force in each element
        Public fr(,) As Double
        Public coh(,) As Double
        ''' <summary>
        ''' sFu(i, stage) is resistance summed from node i to the far end, so sFu(0, stage) is the
        ''' full pullout capacity.
        ''' </summary>
        Public sFu(,) As Double 'sum of unit forces. Pullout capacity
        Public Cu(,) As Double
        Public TmaxSTR(,) As Double
        Public Fstar(,) As Double '' Coefficient of soil-inclusion interaction, can be for pullout or axial
        ''' <summary>
        ''' Node coordinates: node 0 is the head, nodes 1 and 2 both sit at the free/fixed junction,
        ''' and the last node is X2,Z2.
        ''' </summary>
        Public Xi() As Double
        Public Zi() As Double
        Public Sv(,) As Double
        Public Tall() As Double 'maximum jack's load for each active reinforcement at all stages
        ''' <summary>
        ''' Point, and slice or interval index, where a sliding surface crosses the reinforcement;
        ''' the *MAX versions belong to the surface that gave FxMAX.
        ''' </summary>
        Public XintShear(), ZintShear(), IintShear() As Double
        Public XintShearMAX() As Double
        Public ZintShearMAX() As Double
        Public IintShearMAX() As Double
        Public DRside() As Integer
        'STRESS CHECKS: TENSION
        Public StressCheck() As Double 'MINIMUM SAFETY FACTOR the less the better max=1
        Public StressCheckGEO() As Double
        Public StressCheckSTR() As Double
        Public StressCheckMax As Double
        Public StressCheckMaxSTR As Double
        Public StressCheckMaxGEO As Double
        Public Pall() As Double  'average ASD capacity
        Public Pult() As Double  'pullout ult capacity
        Public PallSTR() As Double  'ASD structural capacity
        Public PallGEO() As Double  'ASD Pullout capacity
        Public PultSTR() As Double  'Ult structural capacity
        Public RF_I() As Double 'Overstress for impact
        Public RF_C() As Double 'Reduction factor for corrosion impact
        Public RF_D() As Double 'Reduction factor for durability
        Public PultGEO() As Double
        Public FSgeoSKIN() As Double
        Public Rmax As Double
        Public Rmin As Double
        Public RmaxGlobal As Double
        Public RminGlobal As Double
        Public StressCheckMaxGlobal As Double
        Public StressCheckMaxSTRGlobal As Double
        Public StressCheckMaxGEOGlobal As Double
        ''' <summary>
        ''' The iSTmax* indices are set by Calculate_Envelopes, and ties go to the later stage.
        ''' </summary>
        Public iSTmaxCHK As Integer 'this is the index of the stage with the maximum safety factor by design
        Public iSTmaxSTR As Integer 'this is the index of the stage with the maximum safety factor by structural
        Public iSTmaxGEO As Integer 'this is the index of the stage with the maximum safety factor by pullout
        'STRESS CHECK SECTIONS
        Public FS_STR() As Double ' supports section to override from soil code
        Public FS_GEO() As Double ' supports embedment to override from soil code
        Public DetectPath As MOD_NewDrawingFunctions.DetectionPath
        ''' <summary>
        ''' nST is the stage upper bound and nACT the first active stage. With equal end points,
        ''' SetAngle yields NaN and the caller must overwrite Angle, as FromString and the group
        ''' routines do.
        ''' </summary>
        Public Sub New(ByRef nST As Integer, ByRef nACT As Integer, ByRef MyX As Double, ByRef MyZ As Double, ByRef MyX2 As Double, ByRef MyZ2 As Double, ByRef MyIndex As Integer, ByRef MyType As Integer)
            Dim i As Integer

            X = MyX
            Z = MyZ

            X2 = MyX2
            Z2 = MyZ2

            Index = 0  'default
            IsContinuous = False
            IsPermanent = False
            IncludeCohesion = False
            AdhesionF = 0.0#

            Type = 0

            b_Geo = 0.0#

            ' Lfree starts at 0, so the whole head-to-far-end distance counts as fixed length:
            ' head (4,3) and far end (0,0) give 5.
            Lfix = CalcLtotal()
            Lfix = Math.Round(Lfix, 3)
            Lfree = 0.0#
            ' With equal end points the length is 0 and Angle becomes NaN, which FromString later
            ' overwrites.
            SetAngle()
            Type = MyType
            ' A and C are per-type defaults; SetSoilReinfSkinFrictionsAtEachNode resets A again on
            ' every call.
            Select Case Type
                Case 0 'steel strips
                    A = 1.0#        'empirical average friction coefficient
                    C = 2.0#        'Plastic covering will contribute to increase the friction F*
                Case 1 'geogrid
                    A = 0.8         'empirical average friction coefficient
                    C = 2.0#        'no plastic covering expected, F*=CF*min
                Case 2 'geotextile
                    A = 0.0#        'empirical average friction coefficient
                    C = 2.0#        'Plastic covering will contribute to increase the friction F*
            End Select
            ' Input arrays are sized 0..nST. ReDim Preserve on arrays that are still Nothing
            ' simply allocates them.
            RedimInputParameters(nST)
            ' These per-stage defaults are written before activation, so every stage starts with a
            ' loss factor of 1 and nonzero reduction factors.
            For i = 0 To nST
                CapLoss(i) = 1.0#
                RF_I(i) = 1.4
                RF_D(i) = 4.0#
                RF_C(i) = 2.0#
            Next

            nDIV = 10.0#

            ' Marks stages nACT..nST as active. Earlier stages keep the Boolean default False, and
            ' when nACT is greater than nST no stage becomes active.
            SetActiveFrom(nACT, nST, True, False)

            ' The unit system is read from the global GeneralInfo, not from a design section, to
            ' choose the default spacing S and element length DL.
            If MODprojectInfo.GeneralInfo.UnitSystem = UnitConversion.UnitSystemIndex.Imperial Then
                S = 7
                DL = 0.5
            Else
                S = 1.8
                DL = 0.25
            End If

        End Sub
        ''' <summary>
        ''' Layout: a name line; one line with 14 property values followed by the 8 coordinate and
        ''' division values; a line with the stage upper bound; then one line per stage with five
        ''' values. FromString reads the same sequence, so any field added here must be added there
        ''' in the same position. RF_I, RF_C and RF_D are not written.
        ''' </summary>
        Public Function ToString(ByRef DIVS As String, ByRef MyVER As Double) As String
            Dim i, NR As Integer

            ' A blank name is replaced by a space so the name line is never empty.
            If Name = "" Then Name = " "
            ToString = Name & vbNewLine
            ToString = ToString & Type & DIVS & Lfree & DIVS & Lfix & DIVS & Angle & DIVS & S & DIVS & IsContinuous & DIVS & IsPermanent & DIVS & Index & DIVS & A & DIVS & C & DIVS & UsePercentageLoss & DIVS & IncludeCohesion & DIVS & AdhesionF & DIVS & b_Geo & DIVS
            ToString = ToString & X & DIVS & Z & DIVS & X1 & DIVS & Z1 & DIVS & X2 & DIVS & Z2 & DIVS & nDIV & DIVS & DL & vbNewLine
            NR = IsActive.GetUpperBound(0)
            ToString = ToString & NR & vbNewLine
            For i = 0 To NR
                ToString = ToString & IsActive(i) & DIVS & UseCapacityLoss(i) & DIVS & CapLoss(i) & DIVS & UseCustomCap(i) & DIVS & CustomCap(i) & vbNewLine
            Next
        End Function
        ''' <summary>
        ''' Reads fields in exactly the order ToString writes them. Each string is converted
        ''' implicitly to the field's type, so Booleans rely on the "True"/"False" text that
        ''' ToString produced.
        ''' </summary>
        Public Sub FromString(ByRef n As Integer, ByRef e As String, ByRef DIVS As String, ByRef MyVER As Double)
            Dim NR As Integer
            Dim i As Integer
            Name = GetTextToCharNew(e, n, vbNewLine)
            Me.Type = GetTextToCharNew(e, n, DIVS)
            Me.Lfree = GetTextToCharNew(e, n, DIVS)
            Me.Lfix = GetTextToCharNew(e, n, DIVS)
            Me.Angle = GetTextToCharNew(e, n, DIVS)
            Me.S = GetTextToCharNew(e, n, DIVS)
            Me.IsContinuous = GetTextToCharNew(e, n, DIVS)
            Me.IsPermanent = GetTextToCharNew(e, n, DIVS)
            Me.Index = GetTextToCharNew(e, n, DIVS)
            Me.A = GetTextToCharNew(e, n, DIVS)
            Me.C = GetTextToCharNew(e, n, DIVS)
            Me.UsePercentageLoss = GetTextToCharNew(e, n, DIVS)
            Me.IncludeCohesion = GetTextToCharNew(e, n, DIVS)
            Me.AdhesionF = GetTextToCharNew(e, n, DIVS)
            Me.b_Geo = GetTextToCharNew(e, n, DIVS)
            Me.X = GetTextToCharNew(e, n, DIVS)
            Me.Z = GetTextToCharNew(e, n, DIVS)
            Me.X1 = GetTextToCharNew(e, n, DIVS)
            Me.Z1 = GetTextToCharNew(e, n, DIVS)
            Me.X2 = GetTextToCharNew(e, n, DIVS)
            Me.Z2 = GetTextToCharNew(e, n, DIVS)
            Me.nDIV = GetTextToCharNew(e, n, DIVS)
            Me.DL = GetTextToCharNew(e, n, vbNewLine)
            NR = GetTextToCharNew(e, n, vbNewLine)
            ' The input arrays are resized to the stored stage count. Values already held at
            ' existing indexes survive, and new slots start at zero or False until the loop fills
            ' them.
            RedimInputParameters(NR)
            For i = 0 To NR
                IsActive(i) = GetTextToCharNew(e, n, DIVS)
                UseCapacityLoss(i) = GetTextToCharNew(e, n, DIVS)
                CapLoss(i) = GetTextToCharNew(e, n, DIVS)
                UseCustomCap(i) = GetTextToCharNew(e, n, DIVS)
                CustomCap(i) = GetTextToCharNew(e, n, vbNewLine)
            Next

        End Sub
        ''' <summary>
        ''' Copies all input fields from S1 into the existing object S2. S2's result arrays are
        ''' recreated with S1's stage count and so start at zero; node arrays Xi/Zi and the skin
        ''' results are not touched.
        ''' </summary>
        Public Sub Copy(ByRef S1 As SoilReinforcement, ByRef S2 As SoilReinforcement)
            Dim i, NR As Integer
            S2.Name = S1.Name
            S2.Type = S1.Type
            S2.Lfree = S1.Lfree
            S2.Lfix = S1.Lfix
            S2.Angle = S1.Angle
            S2.IsContinuous = S1.IsContinuous
            S2.IsPermanent = S1.IsPermanent
            S2.UsePercentageLoss = S1.UsePercentageLoss
            S2.IncludeCohesion = S1.IncludeCohesion
            S2.AdhesionF = S1.AdhesionF
            S2.Index = S1.Index
            S2.A = S1.A
            S2.C = S1.C
            S2.b_Geo = S1.b_Geo
            S2.X = S1.X
            S2.Z = S1.Z
            S2.X1 = S1.X1
            S2.Z1 = S1.Z1
            S2.X2 = S1.X2
            S2.Z2 = S1.Z2
            S2.nDIV = S1.nDIV
            S2.DL = S1.DL
            S2.S = S1.S
            NR = S1.IsActive.GetUpperBound(0)
            ' Resizing first guarantees that S2 has a slot for every stage of S1 before the loop
            ' writes them.
            S2.RedimInputParameters(NR)
            S2.ResetResults(NR)
            For i = 0 To NR
                S2.IsActive(i) = S1.IsActive(i)
                S2.RF_I(i) = S1.RF_I(i)
                S2.RF_C(i) = S1.RF_C(i)
                S2.RF_D(i) = S1.RF_D(i)
                S2.UseCapacityLoss(i) = S1.UseCapacityLoss(i)
                S2.CapLoss(i) = S1.CapLoss(i)
                S2.UseCustomCap(i) = S1.UseCustomCap(i)
                S2.CustomCap(i) = S1.CustomCap(i)
            Next
        End Sub
        ''' <summary>
        ''' Builds new objects for every item, so the two arrays share no reinforcement instance. A
        ''' Nothing source gives a Nothing target.
        ''' </summary>
        Public Sub Copy(ByRef S1() As SoilReinforcement, ByRef S2() As SoilReinforcement)
            Dim i, n As Integer
            If S1 Is Nothing Then
                S2 = Nothing
            Else
                n = S1.GetUpperBound(0)
                ReDim S2(n)
                For i = 0 To n
                    ' The placeholder runs from (0,0) to (1,1) so that SetAngle sees a nonzero
                    ' length; Copy then replaces all of its geometry.
                    S2(i) = New SoilReinforcement(0, 0, 0.0#, 0.0#, 1.0#, 1.0#, 0, 0)
                    Copy(S1(i), S2(i))
                Next
            End If
        End Sub
        ''' <summary>
        ''' ReDim Preserve keeps existing per-stage values. Growing adds zero/False slots, and
        ''' shrinking drops the highest stages.
        ''' </summary>
        Public Sub RedimInputParameters(ByVal nST As Integer)
            ReDim Preserve IsActive(nST)
            ReDim Preserve CustomCap(nST)
            ReDim Preserve CapLoss(nST)
            ReDim Preserve RF_I(nST)
            ReDim Preserve RF_C(nST)
            ReDim Preserve RF_D(nST)
            ReDim Preserve UseCapacityLoss(nST)
            ReDim Preserve UseCustomCap(nST)
        End Sub
        ''' <summary>
        ''' Allocates the node-by-stage arrays as 0..nDIV1 by 0..nST and discards any earlier
        ''' values.
        ''' </summary>
        Public Sub ResetSkinElementResults(ByRef nST As Integer, ByRef nDIV1 As Integer)

            ReDim qU(nDIV1, nST)
            ReDim sFu(nDIV1, nST)
            ReDim Fstar(nDIV1, nST)
            ReDim TmaxSTR(nDIV1, nST)
            ReDim Sv(nDIV1, nST)
            ReDim fr(nDIV1, nST)
            ReDim coh(nDIV1, nST)
            ReDim Cu(nDIV1, nST)


        End Sub
        ''' <summary>
        ''' Recreates the per-stage result arrays with zeros. Fq is the only one resized with
        ''' Preserve, so its values survive.
        ''' </summary>
        Public Sub ResetResults(ByVal Nst As Integer)

            ReDim Fx(Nst)
            ReDim FxMAX(Nst)
            ReDim Preserve Fq(Nst)
            ReDim Tall(Nst)

            ReDim XintShear(Nst), ZintShear(Nst), IintShear(Nst)
            ReDim XintShearMAX(Nst), ZintShearMAX(Nst), IintShearMAX(Nst)

            ReDim DRside(Nst)

            ReDim StressCheck(Nst)
            ReDim StressCheckGEO(Nst)
            ReDim StressCheckSTR(Nst)

            ReDim Pall(Nst)
            ReDim Pult(Nst)
            ReDim PallSTR(Nst)
            ReDim PallGEO(Nst)
            ReDim PultSTR(Nst)

            ReDim PultGEO(Nst)
            ReDim FS_GEO(Nst)

        End Sub
        ''' <summary>
        ''' Sets IsActive to StateB for stages MyN1..MyN2. OptionSetAllB replaces that range with
        ''' every stage. An index past the end throws and ends the loop, but the stages already set
        ''' keep their new value.
        ''' </summary>
        Public Sub SetActiveFrom(ByVal MyN1 As Integer, ByVal MyN2 As Integer, ByRef StateB As Boolean, ByVal OptionSetAllB As Boolean)
            Dim i As Integer
            If OptionSetAllB Then
                MyN1 = 0
                MyN2 = IsActive.GetUpperBound(0)
            End If
            Try
                For i = MyN1 To MyN2
                    IsActive(i) = StateB
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Appends a stage whose input copies the current last stage: with upper bound 2, stage 3
        ''' is added and takes stage 2's values. RF_I, RF_C and RF_D are not copied, so they stay 0
        ''' there, and CalculateSTR_OneStage_OneSoilReinf treats 0 as a factor of 1.
        ''' </summary>
        Public Sub AddStage()
            Dim NSTold As Integer
            NSTold = IsActive.GetUpperBound(0) + 1
            RedimInputParameters(NSTold)
            CopyStageInput(NSTold - 1, NSTold)
        End Sub
        ''' <summary>
        ''' Removes entry nDEL from each per-stage input array, so every later stage moves down one
        ''' index. Result arrays keep their old size until they are next reset.
        ''' </summary>
        Public Sub DeleteStage(ByRef nDEL As Integer)
            Array_RemoveItem(IsActive, nDEL)
            Array_RemoveItem(CustomCap, nDEL)
            Array_RemoveItem(RF_I, nDEL)
            Array_RemoveItem(RF_C, nDEL)
            Array_RemoveItem(RF_D, nDEL)
            Array_RemoveItem(CapLoss, nDEL)
            Array_RemoveItem(UseCapacityLoss, nDEL)
            Array_RemoveItem(UseCustomCap, nDEL)
        End Sub
        ''' <summary>
        ''' Opens a new stage right after iST. Example with stages 0..2 and iST = 1: AddStage
        ''' creates stage 3 from stage 2, then the loop copies 2→3 and 1→2. That leaves stages 0, 1,
        ''' a duplicate of 1, and the old 2.
        ''' </summary>
        Public Sub InsertStage(ByRef iST)
            Dim i As Integer
            Dim NST As Integer
            AddStage()
            NST = IsActive.GetUpperBound(0)
            Try
                For i = NST To iST + 1 Step -1
                    CopyStageInput(i - 1, i)
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Copies only the activation and capacity-loss inputs, not the reduction factors RF_I,
        ''' RF_C and RF_D.
        ''' </summary>
        Public Sub CopyStageInput(ByRef MyN1 As Integer, ByRef MyN2 As Integer)
            IsActive(MyN2) = IsActive(MyN1)
            CustomCap(MyN2) = CustomCap(MyN1)
            CapLoss(MyN2) = CapLoss(MyN1)
            UseCapacityLoss(MyN2) = UseCapacityLoss(MyN1)
            UseCustomCap(MyN2) = UseCustomCap(MyN1)
        End Sub
        ''' <summary>
        ''' The head-to-anchor length is taken unrounded, so a level reinforcement gives 0 or 180.
        ''' Acos returns 0 to 180 degrees, so a Z offset changes only the length, not the sign. For
        ''' example, X - X2 = 4 and a length of 5 give 36.87.
        ''' </summary>
        Public Sub SetAngle()
            Angle = Math.Acos((X - X2) / CalcLtotal())
            Angle = Angle * (180 / Math.PI)
            Angle = Math.Round(Angle, 3)
        End Sub
        ''' <summary>
        ''' Straight distance from the head to the far end X2,Z2. X1,Z1 plays no part, so this is
        ''' free plus fixed length only when the three points lie on one line.
        ''' </summary>
        Public Function CalcLtotal() As Double
            CalcLtotal = Math.Sqrt((X - X2) ^ 2 + (Z - Z2) ^ 2)
        End Function

        ''' <summary>
        ''' Draws one reinforcement for stage MyStage. World coordinates map to pixels as xo +
        ''' (value − min) × sign × scale, and a reversed axis measures from its max with the sign
        ''' flipped. Example: Xmin 0, ScaleX 10, X 5 and xo 20 give pixel 70.
        ''' </summary>
        Public Sub Draw(ByRef g As Graphics, MyTB As Tieback, MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer, ByRef MyFont As Font) 'x and z are the coordinates of the top
            Dim xcOLD, ycOLD, xc, yc, XcENT, ycENT, xcAT, ycAt, Xa, Ya, Xav, Yav As Integer
            Dim pn As New Pen(System.Drawing.Color.DimGray)
            Dim TOPx, TOPy As Single
            Dim SB As New System.Drawing.SolidBrush(Drawing.Color.Black)
            Dim ScaleX As Double = MyG.ScaleX
            Dim ScaleY As Double = MyG.ScaleY
            Dim xcSIGN, ycSIGN As Integer
            Dim Xminus, Yminus As Double
            Dim wplate As Double
            Dim CPLASTx, CPLASTy As Double
            Dim tmpSTRING, STRstring, GEOstring As String
            Dim ANGLErad As Double

            ANGLErad = Angle * Math.PI / 180

            If MyG.ReverseX = False Then
                xcSIGN = 1
                Xminus = MyG.Xmin
            Else
                xcSIGN = -1
                Xminus = MyG.Xmax
            End If

            If MyG.ReverseY = False Then
                ycSIGN = 1
                Yminus = MyG.Ymin
            Else
                ycSIGN = -1
                Yminus = MyG.Ymax
            End If

            ' Pixel position of the head.
            xcOLD = xo + (X - Xminus) * xcSIGN * ScaleX
            ycOLD = yo + (Z - Yminus) * ycSIGN * ScaleY

            ' End of the free length, found by stepping Lfree back from the head along Angle; this
            ' is the same point SetSoilReinfElements stores as X1,Z1.
            XcENT = xo + (X - Lfree * Math.Cos(ANGLErad) - Xminus) * xcSIGN * ScaleX
            ycENT = yo + (Z - Lfree * Math.Sin(ANGLErad) - Yminus) * ycSIGN * ScaleY

            xcAT = xo + (X2 - Xminus) * xcSIGN * ScaleX
            ycAT = yo + (Z2 - Yminus) * ycSIGN * ScaleY


            ' Default pen: dashed grey. It stays that way only when the reinforcement is inactive
            ' in this stage.
            pn.Color = Color.DimGray
            pn.DashStyle = Drawing2D.DashStyle.Dash
            pn.Width = 3
            If IsActive(MyStage) Then
                Select Case Type
                    Case 0
                        If Not MOD_Geogrids.SteelStrips(Index).Is_SteelGrid Then
                            pn.DashStyle = Drawing2D.DashStyle.Solid
                            pn.Color = Color.Crimson
                            pn.Width = 3
                            ' The strip's thickness Ec, converted to screen units, sets the line
                            ' width, with 3 pixels as the minimum.
                            pn.Width = Math.Max(pn.Width, (MOD_Geogrids.SteelStrips(Index).Ec * MyI.ConvDX * ScaleX))
                            If ShowTransparentB Then pn.Color = System.Drawing.Color.FromArgb(TranLevel, pn.Color.R, pn.Color.G, pn.Color.B)
                            g.DrawLine(pn, xcAT, ycAT, xcENT, ycENT)
                        Else
                            ' A steel grid is drawn as a solid line plus 11 small circles at 0%,
                            ' 10% … 100% of the way from the far end to the free-length end.
                            Dim xct, yct As Double
                            Dim deltax As Double
                            Dim Deltaxd, deltayd As Double
                            Dim xs(), ys() As Single
                            Dim i As Integer
                            xct = xcENT - xcAT
                            deltax = xct / 10.0#
                            yct = ycENT - ycAT
                            ReDim xs(10)
                            ReDim ys(10)
                            xs(0) = xcAT
                            ys(0) = ycAT
                            For i = 1 To 10
                                xs(i) = xs(0) + xct * i / 10.0#
                                ys(i) = ys(0) + yct * i / 10.0#
                            Next
                            pn.DashStyle = Drawing2D.DashStyle.Solid
                            pn.Color = Color.Crimson
                            pn.Width = 2
                            pn.Width = Math.Max(pn.Width, (MOD_Geogrids.SteelStrips(Index).R.D * MyI.ConvDX * ScaleX))
                            If ShowTransparentB Then pn.Color = System.Drawing.Color.FromArgb(TranLevel, pn.Color.R, pn.Color.G, pn.Color.B)
                            g.DrawLine(pn, xcAT, ycAT, xcENT, ycENT)
                            pn.Color = Color.Black
                            For i = 0 To 10
                                g.DrawEllipse(pn, xs(i), ys(i), 3, 3)
                            Next
                            pn.Color = Color.Crimson
                        End If
                    ' Geogrids use the same line-and-markers pattern in dark grey.
                    Case 1
                        Dim xct, yct As Double
                        Dim deltax As Double
                        Dim Deltaxd, deltayd As Double
                        Dim xs(), ys() As Single
                        Dim i As Integer
                        xct = xcENT - xcAT
                        deltax = xct / 10.0#
                        yct = ycENT - ycAT
                        ReDim xs(10)
                        ReDim ys(10)
                        xs(0) = xcAT
                        ys(0) = ycAT
                        For i = 1 To 10
                            xs(i) = xs(0) + xct * i / 10.0#
                            ys(i) = ys(0) + yct * i / 10.0#
                        Next
                        pn.DashStyle = Drawing2D.DashStyle.Solid
                        pn.Color = Color.DarkGray
                        pn.Width = 2
                        pn.Width = Math.Max(pn.Width, (MOD_Geogrids.SteelStrips(Index).R.D * MyI.ConvDX * ScaleX))
                        If ShowTransparentB Then pn.Color = System.Drawing.Color.FromArgb(TranLevel, pn.Color.R, pn.Color.G, pn.Color.B)
                        g.DrawLine(pn, xcAT, ycAT, xcENT, ycENT)
                        pn.Color = Color.Black
                        For i = 0 To 10
                            g.DrawEllipse(pn, xs(i), ys(i), 3, 3)
                        Next
                        pn.Color = Color.DarkGray
                    ' Geotextiles are drawn as a plain dark-green line.
                    Case 2
                        pn.DashStyle = Drawing2D.DashStyle.Solid
                        pn.Color = Color.DarkGreen
                        pn.Width = 2
                        If ShowTransparentB Then pn.Color = System.Drawing.Color.FromArgb(TranLevel, pn.Color.R, pn.Color.G, pn.Color.B)
                        g.DrawLine(pn, xcAT, ycAT, xcENT, ycENT)
                End Select
            End If
            If ShowTransparentB Then pn.Color = System.Drawing.Color.FromArgb(TranLevel, pn.Color.R, pn.Color.G, pn.Color.B)
            Try
                ' When stress checks are shown for an active item, the pen takes the pullout (code
                ' 2) colour from SupportStressColor; the Try absorbs failures such as result
                ' arrays not yet sized.
                If ShowStressCheckB And IsActive(MyStage) Then pn.Color = SupportStressColor(MyStage, 2, ResultOptionB)
            Catch ex As Exception

            End Try

            If ShowTransparentB Then pn.Color = System.Drawing.Color.FromArgb(TranLevel, pn.Color.R, pn.Color.G, pn.Color.B)
            If IsActive(MyStage) And ShowStressCheckB Then pn.Color = SupportStressColor(MyStage, 1, ResultOptionB)
            ' The full line from far end to head is drawn last with whichever pen results: dashed
            ' grey when inactive, the type colour when active, or the structural-check colour when
            ' stress checks are shown.
            g.DrawLine(pn, xcAT, ycAT, xcOLD, ycOLD)


            'draw plate
            wplate = MyTB.Dfix * MyI.ConvDX * 1.25
            CPLASTx = wplate * Math.Cos(Angle * Math.PI / 180)
            CPLASTy = wplate * Math.Sin(Angle * Math.PI / 180)
            Xa = xo + (X + CPLASTx - Xminus) * xcSIGN * ScaleX
            Xav = xo + (X - CPLASTx - Xminus) * xcSIGN * ScaleX
            Ya = yo + (Z + CPLASTy - Yminus) * ycSIGN * ScaleY
            Yav = yo + (Z - CPLASTy - Yminus) * ycSIGN * ScaleY
            pn.Width = 3
            pn.Color = Drawing.Color.DarkGreen
            g.DrawLine(pn, Xa, Ya, Xav, Yav)


            ' The label shows the stage pullout and structural checks. Show_Envelopes replaces
            ' them with the stage-envelope maxima and Show_GlobalEnvelopes with the global maxima;
            ' the later flag wins when both are set.
            If IsActive(MyStage) And ShowStressCheckB And Show_MinMax Then
                GEOstring = CStr(Math.Round(StressCheckGEO(MyStage), 3))
                If Show_Envelopes Then GEOstring = Math.Round(StressCheckMaxGEO, 3)
                If Show_GlobalEnvelopes Then GEOstring = Math.Round(StressCheckMaxGEOGlobal, 3)
                GEOstring = "GEO= " & GEOstring
                STRstring = Math.Round(StressCheckSTR(MyStage), 3)
                If Show_Envelopes Then STRstring = Math.Round(StressCheckMaxSTR, 3)
                If Show_GlobalEnvelopes Then STRstring = Math.Round(StressCheckMaxSTRGlobal, 3)
                STRstring = "STR= " & STRstring
                tmpSTRING = GEOstring & vbNewLine & STRstring
                Dim cosSign As Double
                ' cosSign is 1 when the reinforcement points toward +X and becomes 0 when it
                ' points toward −X. The text then ends at the far end in the first case and starts
                ' there in the second.
                cosSign = Math.Cos(ANGLErad) / Math.Abs(Math.Cos(ANGLErad))
                If cosSign < 0 Then cosSign = 0
                TOPx = xcAT - g.MeasureString(tmpSTRING, MyFont, 200).ToSize.Width * cosSign
                ' The label is centred vertically on the far end; MeasureString wraps at 200
                ' pixels.
                TOPy = ycAT - 1 / 2 * g.MeasureString(tmpSTRING, MyFont, 200).ToSize.Height
                g.DrawString(tmpSTRING, MyFont, SB, TOPx, TOPy)
            End If
            pn.Dispose()
            SB.Dispose()


        End Sub

        ''' <summary>
        ''' Draws an arrow labelled with the tension per unit width at the point where the governing
        ''' sliding surface crosses the reinforcement. It skips stages where the item is inactive or
        ''' the force is zero.
        ''' </summary>
        Public Sub DrawResult(ByRef g As Graphics, MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByRef MyFont As Font, ByRef SCLdraw As Double)
            Dim xc, yc As Integer

            If IsActive(MyStage) = False Then Exit Sub

            Dim ANGLErad As Double
            Dim pn As New Pen(System.Drawing.Color.DarkGreen)
            Dim XL, YL As Single
            Dim SB As New System.Drawing.SolidBrush(Drawing.Color.Black)
            Dim ScaleX As Double = MyG.ScaleX
            Dim ScaleY As Double = MyG.ScaleY
            Dim xcSIGN, ycSIGN As Integer
            Dim Xminus, Yminus As Double
            Dim wplate As Double
            Dim CPLASTx, CPLASTy As Double
            Dim tmpSTRING As String

            Dim ANGLE_RADIoriginal As Double
            Dim RESZ, RESX, RESangle As Double
            If MyG.ReverseX = False Then
                xcSIGN = 1
                Xminus = MyG.Xmin
            Else
                xcSIGN = -1
                Xminus = MyG.Xmax
            End If

            If MyG.ReverseY = False Then
                ycSIGN = 1
                Yminus = MyG.Ymin
            Else
                ycSIGN = -1
                Yminus = MyG.Ymax
            End If

            xc = xo + (X - Xminus) * xcSIGN * ScaleX
            yc = yo + (Z - Yminus) * ycSIGN * ScaleY

            ANGLErad = Angle * Math.PI / 180

            Try
                ' Turns the world angle into a screen angle when X and Y scales differ: tan′ =
                ' ScaleY·tan/ScaleX. Atan only returns −90°..90°, so 180° is added when the
                ' original pointed toward −X. Example: 135° with ScaleX 10 and ScaleY 20 gives
                ' atan(−2) = −63.43°, corrected to 116.57°. Angles 0 and ±180 are skipped because
                ' their tangent is 0 and they need no change.
                If ANGLErad <> 0 And Angle <> 180 And Angle <> -180 Then
                    ANGLE_RADIoriginal = ANGLErad
                    ANGLErad = Math.Atan(ScaleY * Math.Tan(ANGLErad) / ScaleX)
                    If Math.Cos(ANGLE_RADIoriginal) < 0 And Math.Cos(ANGLErad) > 0 Then
                        ANGLErad = ANGLErad + Math.PI
                    End If
                End If
            Catch ex As Exception
            End Try


            Dim Fxans, InteractionAngleRad, X1ans, Y1ans As Double
            ' Three display modes choose force and anchor point: this stage's force at this
            ' stage's intersection, the stage maximum over surfaces at that surface's
            ' intersection, or the global Rmax at the maximum intersection. A zero force jumps
            ' straight to disposal.
            If Not Show_GlobalEnvelopes And Not Show_Envelopes Then
                ' Dividing by spacing S gives force per unit width: 30 with S = 1.5 gives 20.
                Fxans = Fx(MyStage) / S
                If Fxans <> 0 Then
                    xc = xo + (XintShear(MyStage) - Xminus) * xcSIGN * ScaleX
                    yc = yo + (ZintShear(MyStage) - Yminus) * ycSIGN * ScaleY
                Else
                    GoTo 1
                End If
            Else
                If Not Show_GlobalEnvelopes Then
                    Fxans = FxMAX(MyStage) / S
                    If Fxans <> 0 Then
                        xc = xo + (XintShearMAX(MyStage) - Xminus) * xcSIGN * ScaleX
                        yc = yo + (ZintShearMAX(MyStage) - Yminus) * ycSIGN * ScaleY
                    Else
                        GoTo 1
                    End If
                Else
                    Fxans = Rmax / S
                    If Fxans <> 0 Then
                        xc = xo + (XintShearMAX(MyStage) - Xminus) * xcSIGN * ScaleX
                        yc = yo + (ZintShearMAX(MyStage) - Yminus) * ycSIGN * ScaleY
                    Else
                        GoTo 1
                    End If
                End If
            End If
            ' −2π is a full turn, so the direction passed to DrawLeader comes to π − ANGLErad.
            InteractionAngleRad = -2.0# * Math.PI

            tmpSTRING = Math.Round(System.Math.Abs(Fxans), 2) & " " & MyI.UnitWL
            If Show_GlobalEnvelopes Then
                ' In global mode, when the global maximum differs from this run's Rmax, it is
                ' added in parentheses.
                If Rmax <> RmaxGlobal Then
                    tmpSTRING = tmpSTRING & " (" & Math.Round(System.Math.Abs(RmaxGlobal), 2) & " " & MyI.UnitWL & ")"
                End If
            End If
            DrawLeader(g, xc, yc, Fxans * SCLdraw, InteractionAngleRad + Math.PI - ANGLErad, 10, 0, tmpSTRING, pn, MyFont, True)

1:          pn.Dispose()
            SB.Dispose()
        End Sub
        ''' <summary>
        ''' Type picks the check (0 overall, 1 structural, 2 pullout), and StressResultB picks the
        ''' source (0 this stage, 1 stage envelope, 2 global envelope). The chosen value is mapped
        ''' through interpolatedColor. On an exception, such as arrays that were never sized, the
        ''' function returns the default Color value, Color.Empty.
        ''' </summary>
        Public Function SupportStressColor(ByRef MyN As Integer, ByRef Type As Integer, ByRef StressResultB As Integer) As Color
            Dim ST As Double
            Try
                Select Case Type
                    Case 0
                        Select Case StressResultB
                            Case 0
                                ST = StressCheck(MyN)
                            Case 1

                                ST = StressCheckMax
                            Case 2

                                ST = StressCheckMaxGlobal

                        End Select

                    Case 1
                        Select Case StressResultB
                            Case 0
                                ST = StressCheckSTR(MyN)
                            Case 1

                                ST = StressCheckMaxSTR
                            Case 2

                                ST = StressCheckMaxSTRGlobal

                        End Select

                    Case 2
                        Select Case StressResultB
                            Case 0
                                ST = StressCheckGEO(MyN)
                            Case 1

                                ST = StressCheckMaxGEO
                            Case 2

                                ST = StressCheckMaxGEOGlobal

                        End Select

                End Select
                SupportStressColor = interpolatedColor(ST)
            Catch ex As Exception

            End Try
        End Function


        ''' <summary>
        ''' Moves the head of every reinforcement in NL onto the ground surface of stage MyN. The
        ''' ground profile is built once through a temporary SlidingSurface and shared by all items.
        ''' </summary>
        Public Sub RepositionReinforcement(ByRef NL() As SoilReinforcement, ByRef DS As MOD_DesignSections.DesignSection, ByRef MyN As Integer, ByRef ExtendDim As Double)
            If NL Is Nothing Then Exit Sub
            Dim ig, NG As Integer
            Dim i As Integer
            Dim Xground() As Double
            Dim Zground() As Double
            Dim SLIP As New SlidingSurface
            Call SLIP.SetGroundSurfaceArray(MyN, DS, Xground, Zground, True)
            NG = NL.GetUpperBound(0)
            For i = 0 To NG
                Call RepositionReinforcement(NL(i), Xground, Zground, ExtendDim)
            Next
        End Sub
        ''' <summary>
        ''' Single-item form: builds the ground profile for stage MyN, then repositions this one
        ''' reinforcement.
        ''' </summary>
        Public Sub RepositionReinforcement(ByRef NL As SoilReinforcement, ByRef DS As MOD_DesignSections.DesignSection, ByRef MyN As Integer, ByRef ExtendDim As Double)
            Dim Xground() As Double
            Dim Zground() As Double
            Dim SLIP As New SlidingSurface
            Call SLIP.SetGroundSurfaceArray(MyN, DS, Xground, Zground, True)
            Call RepositionReinforcement(NL, Xground, Zground, ExtendDim)

        End Sub
        ''' <summary>
        ''' Casts a line of slope tan(Angle) through the current head. If it meets the ground, the
        ''' head moves to the meeting point plus ExtendDim along the angle; at 180° with ExtendDim
        ''' 0.5, X becomes Xint − 0.5 and Z stays at Yint. Only X and Z change: X2, Z2, Lfix and
        ''' Angle are left as they were, and with no intersection nothing moves.
        ''' </summary>
        Public Sub RepositionReinforcement(ByRef NL As SoilReinforcement, ByRef Xground() As Double, ByRef Zground() As Double, ByRef ExtendDim As Double)
            Dim AngleR As Double
            Dim ip, IT As Integer
            Dim Xint, Yint As Double
            Dim b As Boolean
            AngleR = NL.Angle * Math.PI / 180
            ip = -1
            IT = -1
            b = Find_Line_SurfaceIntersection(NL.X, NL.Z, Math.Tan(AngleR), Xint, Yint, Xground, Zground, True, ip, IT)
            If b Then
                NL.X = Xint + ExtendDim * Math.Cos(AngleR)
                NL.Z = Yint + ExtendDim * Math.Sin(AngleR)
            End If
        End Sub
        ''' <summary>
        ''' Appends copies of NL to SL. When SL is Nothing, the placeholder is replaced wholesale by
        ''' copies of NL, which keep their names (a Nothing NL leaves SL Nothing). Otherwise new
        ''' items get 1-based names: SL with upper bound 2 plus two new items puts them in slots 3
        ''' and 4, named NR4 and NR5.
        ''' </summary>
        Public Sub AddSoilReiforcementGroup(ByRef SL() As SoilReinforcement, ByRef NL() As SoilReinforcement)
            Dim i, NSLB4, NSLB, NSLNEW, n As Integer
            If SL Is Nothing Then
                ReDim SL(0)
                SL(0) = New SoilReinforcement(0, 0, 0.0#, 0.0#, 1.0#, 1.0#, 0, 0)
                Copy(NL, SL)
            Else
                NSLB = SL.GetUpperBound(0)
                If NL Is Nothing Then Exit Sub
                NSLNEW = NL.GetUpperBound(0)
                ReDim Preserve SL(NSLB + NSLNEW + 1)

                n = -1
                For i = NSLB + 1 To NSLNEW + NSLB + 1
                    n = n + 1
                    SL(i) = New SoilReinforcement(0, 0, 0.0#, 0.0#, 1.0#, 1.0#, 0, 0)
                    Copy(NL(n), SL(i))
                    SL(i).Name = "NR" & i + 1
                Next
            End If
        End Sub
        ''' <summary>
        ''' Creates a column of horizontal reinforcements between the two Z levels, spaced SpaceV
        ''' apart. Each starts where a horizontal line from Xstart meets the stage-MyN ground and
        ''' extends Lplate away from it, with spacing S set to SPaceH. The results go into NL, which
        ''' is grown with Preserve, so earlier contents stay in place.
        ''' </summary>
        Public Sub GenerateSoilReinforcementGroup(ByRef DS As MOD_DesignSections.DesignSection, ByRef NL() As SoilReinforcement, ByRef MyN As Integer, ByRef MyX1 As Double, ByRef MyZ1 As Double, ByRef MyX2 As Double, ByRef MyZ2 As Double, ByRef SPaceH As Double, ByRef SpaceV As Double)
            Dim Label As Integer
            Dim NST As Integer
            Dim aROW, bROW As Boolean
            Dim Xint, Yint, Angle, Length, XA, xb, Yb As Double
            Dim Xg(), Zg() As Double
            Dim SLIP As New SlidingSurface 'COMPULSORY TO CREATE A DUMMY FOR THE GROUND SURFACE
            Call SLIP.SetGroundSurfaceArray(MyN, DS, Xg, Zg, True)
            Dim i As Integer
            Dim Lplate As Double
            Dim LIMa, LIMb As Double
            Dim LIMsup, LIMINF As Boolean
            Dim Xstart, Ystart, OptionStart, nV As Double
            Dim sFCTR As Double = 0.3
            Dim NumberOfRows, NumberOffsets As Double

            Label = -1
            If DS.ProjectInfo.UnitSystem = UnitConversion.UnitSystemIndex.Imperial Then
                sFCTR = 1
            End If
            nV = Math.Tan(15 * Math.PI / 180)
            ' Rows run from just below the higher level (LIMa) down to just above the lower one
            ' (LIMb), with margins set by sFCTR.
            LIMa = Math.Max(MyZ1, MyZ2) - sFCTR
            LIMb = Math.Min(MyZ1, MyZ2) + sFCTR * 0.75
            ' Length is 80% of the band height rounded to a whole number, with a unit-dependent
            ' minimum. Metric example: Z levels 10 and 2 give 6.4, rounded to 6, which is above
            ' the minimum of 4.
            Lplate = Math.Round((Math.Max(MyZ1, MyZ2) - Math.Min(MyZ1, MyZ2)) * 0.8, 0)
            If DS.ProjectInfo.UnitSystem = UnitConversion.UnitSystemIndex.Imperial Then
                Lplate = Math.Max(Lplate, 12)
            Else
                Lplate = Math.Max(Lplate, 4)
            End If
            aROW = True
            ' Starting from the smaller X gives angle 0. Starting from MyX2 gives 180°, and aROW
            ' becomes False for the intersection search.
            If MyX1 < MyX2 Then
                Xstart = MyX1
                OptionStart = 0.0#
            Else
                Xstart = MyX2
                OptionStart = 180.0#
                aROW = False
            End If
            ' A band too thin to hold a row between the margins produces nothing.
            If LIMa < LIMb Then Exit Sub
            LIMa = Math.Round(LIMa, 2)
            LIMb = Math.Round(LIMb, 2)

            NST = DS.Stages.GetUpperBound(0)

            Dim angleRrad As Double
            angleRrad = OptionStart * Math.PI / 180

            Dim yo As Double
            ' Walks from the top row downward. Metric example: Z levels 10 and 2 with SpaceV 2
            ' give rows at 9.7, 7.7, 5.7 and 3.7; the next, 1.7, falls below LIMb. Levels where
            ' the line misses the ground are skipped without using a label number.
            For yo = LIMa To LIMb Step -SpaceV
                bROW = Find_Line_SurfaceIntersection(Xstart, yo, 0, Xint, Yint, Xg, Zg, aROW)
                If bROW Then
                    Label = Label + 1
                    ReDim Preserve NL(Label)
                    XA = Xint - Lplate * Math.Cos(angleRrad)
                    xb = Yint - Lplate * Math.Sin(angleRrad)
                    ' The constructor gets the stage upper bound and MyN as the first active
                    ' stage. Lfix and Angle are then overwritten so the exact 0 or 180 replaces
                    ' the value SetAngle computed, and X1,Z1 sit at the head because Lfree is 0.
                    NL(Label) = New SoilReinforcement(NST, MyN, Xint, Yint, XA, xb, 0, 0)
                    NL(Label).X1 = Xint
                    NL(Label).Z1 = Yint
                    NL(Label).Lfix = Lplate
                    NL(Label).Angle = OptionStart
                    NL(Label).S = SPaceH
                    NL(Label).IsActive(MyN) = True

                    ' Names here are 0-based, NR0, NR1 …, unlike the 1-based names
                    ' AddSoilReiforcementGroup gives.
                    NL(Label).Name = "NR" & Label
                End If
            Next
        End Sub
        ''' <summary>
        ''' Lays out the nodes and then clears every result for nST stages, so all earlier
        ''' capacities and forces are lost. The node count is max(Lfree/DX1 rounded, iDIV) + 1, with
        ''' at least 4. Example: Lfree 2, DX1 0.25 and iDIV 10 give max(8,10) + 1 = 11, so nodes run
        ''' 0..11.
        ''' </summary>
        Public Sub SetSoilReinfElements(ByVal nST As Integer, ByRef iDIV As Integer, ByRef DX1 As Double)
            Dim NDIV As Integer
            Dim i As Integer
            NDIV = Lfree / DX1
            NDIV = Math.Max(NDIV, iDIV)
            NDIV = NDIV + 1
            NDIV = Math.Max(NDIV, 4)
            ReDim Xi(NDIV)
            ReDim Zi(NDIV)

            ' The free/fixed junction lies Lfree back from the head along Angle.
            X1 = X - Lfree * Math.Cos(Angle * Math.PI / 180)
            Z1 = Z - Lfree * Math.Sin(Angle * Math.PI / 180)

            ' Node 0 is the head. Nodes 1 and 2 coincide at the junction, so the segment between
            ' them has zero length and adds nothing to the summed resistance.
            Xi(0) = X
            Zi(0) = Z
            Xi(1) = X1
            Zi(1) = Z1
            Xi(2) = X1
            Zi(2) = Z1
            Xi(NDIV) = X2
            Zi(NDIV) = Z2

            Dim deltax, deltaz As Double

            ' The NDIV − 2 equal steps along Lfix place nodes 3..NDIV−1. With NDIV 11 that is 9
            ' steps of Lfix/9 from node 2. The last node is then set exactly to X2,Z2.
            deltax = -Lfix / (NDIV - 2) * Math.Cos(Angle * Math.PI / 180)
            deltaz = -Lfix / (NDIV - 2) * Math.Sin(Angle * Math.PI / 180)
            For i = 3 To NDIV - 1
                Xi(i) = X1 + deltax * (i - 2)
                Zi(i) = Z1 + deltaz * (i - 2)
            Next
            ResetSkinElementResults(nST, NDIV)
            ResetResults(nST)
        End Sub
        ''' <summary>
        ''' For stage MyN, finds the soil's pullout resistance per unit length at each node of the
        ''' fixed length. It relies on Xi/Zi and the node arrays from SetSoilReinfElements. It then
        ''' sums from the far end to get sFu and sets PallGEO to the total and PultGEO to the total
        ''' times the skin safety factor.
        ''' </summary>
        Public Sub SetSoilReinfSkinFrictionsAtEachNode(ByRef MyN As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef MyB As ModBorings.Boring, ByRef MySoils() As MODsoils.Soil, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean)
            'MyN is current defSectID
            Dim i, NDiv, NR, NST As Integer
            Dim Wall1x As Double
            Dim ConvC As Double
            Dim MyS As Soil
            Dim EL As Double
            Dim KACTout, KPASout, TCRIT0s, STZt As Double
            Dim SafetyFactorDefault As Double = 1.0#
            Dim APSI As Double
            Dim Uwater, UnitWoutK As Double
            Dim SUP_Type As Integer
            Dim AEQs() As Double
            Dim Ao, Ap, Yo As Double 'IN SOIL POINT
            Dim phi, KA, SIGi, TcritST, KP As Double
            Dim ConvLoad As Double = 1000

            If DS.ProjectInfo.UnitSystem = UnitConversion.UnitSystemIndex.Imperial Then
                ConvLoad = 1 / DS.ProjectInfo.ConvC
                UnitWoutK = 0.144
            Else
                ConvLoad = 1 / DS.ProjectInfo.ConvC
                UnitWoutK = DS.ProjectInfo.ConvC
                If DS.ProjectInfo.UnitSystem = 5 Then UnitWoutK = UnitWoutK * 10000
            End If

            NR = DS.SoilReinforcements.GetUpperBound(0)

            NDiv = Xi.GetUpperBound(0)

            NST = DS.Stages.GetUpperBound(0)

            ' Head and first junction node carry no resistance, so the free length contributes
            ' nothing.
            qU(0, MyN) = 0.0#
            qU(1, MyN) = 0.0#

            ' In custom-line mode an equivalent boring is built at the junction X1 into MyB, and
            ' SoilAt_XYZ then reads soils from it.
            If UseCustomLineMode Then DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, X1, DS, MyB, MySoils)
            ' The skin safety factor comes from the user code, switches to the test-based value
            ' when the slope settings use Qskin tests, and comes from the slope soil code instead
            ' in slope-code mode.
            SafetyFactorDefault = tempUserCode.S(0).F_QskinNails
            If DS.SlopeSR(0).SoilNails_UseQskinTests Then SafetyFactorDefault = tempUserCode.S(0).F_QskinNailsTests

            If UseSlopeCodeB Then 'slope stability analysis
                SafetyFactorDefault = SoilCodes(DS.SlopeSR(0).SoilCode_Index).S(DS.SlopeSR(0).SoilCode_Case).F_QskinNails
                If DS.SlopeSR(0).SoilNails_UseQskinTests Then SafetyFactorDefault = SoilCodes(DS.SlopeSR(0).SoilCode_Index).S(DS.SlopeSR(0).SoilCode_Case).F_QskinNailsTests
            End If

            ' A is reset by type on every call, so the value set in the constructor only lasts
            ' until the first skin calculation; geotextiles get 0.8 here.
            Select Case Type
                Case 0 'steel strps
                    A = 1.0#        'empirical average friction coefficient
                    C = 2.0#        'Plastic covering will contribute to increase the friction F*
                Case 1 'geogrid
                    A = 0.8         'empirical average friction coefficient
                    C = 2.0#        'no plastic covering expected, F*=CF*min
                Case 2 'geotextile
                    A = 0.8         'empirical average friction coefficient
                    C = 2.0#        'no plastic covering expected, F*=CF*min
            End Select

            Wall1x = DS.MyWall(0).X

            Dim Uw As Double
            Dim Yw As Double
            Dim KoutD As Double
            For i = 2 To NDiv
                EL = Water_EL(MyN, Xi(i), DS, Wall1x)
                Uw = EL
                Uwater = Water_UatXYZ(MyN, DS, Xi(i), Zi(i), 0, DS.ProjectInfo)
                MyS = SoilAt_XYZ(MyN, Xi(i), Zi(i), DS, MyB, MySoils, tempUserCode, False, UseCustomLineMode, UseSlopeCodeB, True)
                Yw = Y_SurfaceGeneral(MyN, Xi(i), DS)
                fr(i, MyN) = MyS.FR
                coh(i, MyN) = MyS.c
                Cu(i, MyN) = MyS.Cu
                ' F* for steel strips uses log10(Cu), which is undefined at 0, so a zero Cu is
                ' replaced by 4 before use.
                If Cu(i, MyN) = 0 Then Cu(i, MyN) = 4.0#
                If Type = 0 Then
                    ' Steel items get a depth-dependent F* from their catalogue section, measured
                    ' from the ground level at the node's X; geosynthetics get 2/3·tan(phi).
                    Fstar(i, MyN) = Fstar_Calc(SteelStrips(Index), Zi(i), fr(i, MyN), Yw, Cu(i, MyN))
                Else
                    Fstar(i, MyN) = Fstar_Calc(fr(i, MyN))
                End If

                Sv(i, MyN) = SVE(MyN, Xi(i), Zi(i), Uwater, 0.0, MyB, False, DS.ProjectInfo.UnitSystem, MySoils, DS, False, UseCustomLineMode, tempUserCode, True)

                ' Example: F* 0.5, A 0.8 and Sv 100 give qU = 40.
                qU(i, MyN) = Fstar(i, MyN) * A * Sv(i, MyN)


                If MyS.PL < 0 Then MyS.PL = 0.0#

            Next

            Dim DLangle As Double
            Dim DL As Double

            Dim b_Geo As Double
            ' This local shadows the field: it is the effective width from Return_b_Geo, and the
            ' field keeps the input width.
            b_Geo = Return_b_Geo(Me, DS)

            sFu(NDiv, MyN) = 0.0#
            ' Sums from the far end toward the head: each element adds its length × (qU at both
            ' ends) × width. Example: an element of length 1 with qU 40 at both ends and width 1
            ' adds 80.
            For i = NDiv - 1 To 0 Step -1
                DL = Math.Sqrt((Xi(i) - Xi(i + 1)) ^ 2 + (Zi(i) - Zi(i + 1)) ^ 2)
                sFu(i, MyN) = sFu(i + 1, MyN) + DL * (qU(i + 1, MyN) + qU(i, MyN)) * b_Geo
            Next

            ' The total from node 0 is the allowable pullout; the ultimate value multiplies it by
            ' the same factor that is stored in FS_GEO.
            PallGEO(MyN) = sFu(0, MyN)
            PultGEO(MyN) = PallGEO(MyN) * SafetyFactorDefault
            FS_GEO(MyN) = SafetyFactorDefault

        End Sub
        ''' <summary>
        ''' For one trial sliding surface in stage MyN, finds each active reinforcement's tension,
        ''' records force and intersection in S's per-reinforcement arrays, and updates the stage
        ''' maxima. It returns the sum of |horizontal force per unit width × (SLP.Y − Z_INT)|.
        ''' Example: force 30, S 1.5, angle 180°, SLP.Y 10 and Z_INT 4 give |20 × (−1) × 6| = 120.
        ''' No reinforcements, or supports ignored, returns 0.
        ''' </summary>
        Public Function SoilReinf_FxFyMXY(ByRef S As MOD_SlopeStabl.SlidingSurface, ByRef DS As MOD_DesignSections.DesignSection, ByRef MyN As Integer, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef MySoils() As MODsoils.Soil, ByRef MyB As ModBorings.Boring, ByRef SL As SlopeSearch, ByRef SLP As SlopePoint, ByRef Dr_Side As Integer) As Double
            Dim CAPein As Double
            Dim ix, NSR As Integer
            Dim i As Integer
            Dim dFX As Double
            Dim RFl, wZ As Double
            Dim CHECk As Integer
            Dim Z_INT, X_INT, employed_CAP As Double
            Dim IntSoilReinf As Integer
            Dim MomentCase As Integer
            Dim NCT As Integer
            Dim SafefyFactor As Double
            Dim Teta As Double
            Dim Fx As Double

            If DS.SoilReinforcements Is Nothing Then Exit Function
            SafefyFactor = 1.0#

            If SL.SUP_Type = OtherOptions.IgnoreSupports Then
                Exit Function
            End If
            Try
                NSR = DS.SoilReinforcements.GetUpperBound(0)
                For ix = 0 To NSR
                    ' The maximum-intersection arrays are created lazily, sized to the section's
                    ' stage count.
                    If DS.SoilReinforcements(ix).XintShearMAX Is Nothing Then
                        ReDim DS.SoilReinforcements(ix).XintShearMAX(DS.Stages.GetUpperBound(0))
                        ReDim DS.SoilReinforcements(ix).ZintShearMAX(DS.Stages.GetUpperBound(0))
                        ReDim DS.SoilReinforcements(ix).IintShearMAX(DS.Stages.GetUpperBound(0))
                    End If
                    ' Inactive items are skipped, so their entries in S keep whatever values they
                    ' held before.
                    If DS.SoilReinforcements(ix).IsActive(MyN) = False Then Continue For

                    IntSoilReinf = -1
                    dFX = DS.SoilReinforcements(ix).CAP_SoilReinf_Tension(MyN, DS.SoilReinforcements(ix), S, MyB, CAPein, employed_CAP, Dr_Side,
                           DS.MyInfo.UnitSystem, MySoils, tempUserCode, DS, X_INT, Z_INT, CHECk, MomentCase, IntSoilReinf)

                    Fx = dFX
                    S.SoilRForces(ix) = Fx
                    S.SoilRXint(ix) = X_INT
                    S.SoilRZint(ix) = Z_INT
                    S.SoilRIint(ix) = IntSoilReinf
                    ' FxMAX keeps the largest tension over all surfaces tried for this stage. When
                    ' the current surface sets the maximum, its intersection is stored as well.
                    DS.SoilReinforcements(ix).FxMAX(MyN) = Math.Max(Fx, DS.SoilReinforcements(ix).FxMAX(MyN))
                    If Fx > 0 Then
                        If DS.SoilReinforcements(ix).FxMAX(MyN) = Fx Then
                            DS.SoilReinforcements(ix).XintShearMAX(MyN) = X_INT
                            DS.SoilReinforcements(ix).ZintShearMAX(MyN) = Z_INT
                            DS.SoilReinforcements(ix).IintShearMAX(MyN) = IntSoilReinf
                        End If
                        Fx = Fx / DS.SoilReinforcements(ix).S
                        Teta = DS.SoilReinforcements(ix).Angle * Math.PI / 180
                        dFX = Fx * Math.Cos(Teta) * ((SLP.Y) - Z_INT)
                        ' The absolute value makes every reinforcement add to the total, whatever
                        ' its direction.
                        SoilReinf_FxFyMXY = SoilReinf_FxFyMXY + Math.Abs(dFX)
                    End If
                Next
            Catch ex As Exception
            End Try
        End Function
        ''' <summary>
        ''' Tension capacity at a surface crossing: the smaller of the pullout capacity beyond the
        ''' crossing and the stage's structural capacity PultSTR.
        ''' </summary>
        Public Function CAP_SoilReinf_Tension(ByRef MyN As Integer, ByRef SP As SoilReinforcement, ByRef S As MOD_SlopeStabl.SlidingSurface, ByRef MyB As ModBorings.Boring, ByRef RgeoALL As Double, ByRef RgeoULT As Double, ByRef DR_Side As Integer, ByRef MyU As Integer, ByRef MySoils() As MODsoils.Soil, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef DS As MOD_DesignSections.DesignSection, ByRef Xint As Double, ByRef Yint As Double, ByRef iSliceInt As Integer, ByRef InterVertFaceB As Boolean, ByRef iIntSoilR As Integer) As Double
            'Tension On SoilReinforcement in MyN stage
            'Th can be distributed or concentrated on each rod/soil nail
            Dim Rgeo As Double
            iIntSoilR = -1  'index of interval found for soilreinf
            Rgeo = CAP_SoilReinf_GEO(MyN, SP, S, MyB, RgeoALL, RgeoULT, DR_Side, MyU, MySoils, tempUserCode, DS, Xint, Yint, iSliceInt, InterVertFaceB, iIntSoilR)
            CAP_SoilReinf_Tension = Math.Min(Rgeo, PultSTR(MyN))

        End Function
        ''' <summary>
        ''' Classifies the reinforcement against the sliding surface's base, finds where it crosses
        ''' the surface, and returns the pullout capacity available beyond that point. The crossing
        ''' point and slice index come back through Xint, Yint and iSliceInt.
        ''' </summary>
        Public Function CAP_SoilReinf_GEO(ByRef MyN As Integer, ByRef SP As SoilReinforcement, ByRef S As MOD_SlopeStabl.SlidingSurface, ByRef MyB As ModBorings.Boring, ByRef RgeoALL As Double, ByRef RgeoULT As Double, ByRef DR_Side As Integer, ByRef MyU As Integer, ByRef MySoils() As MODsoils.Soil, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef DS As MOD_DesignSections.DesignSection, ByRef Xint As Double, ByRef Yint As Double, ByRef iSliceInt As Integer, ByRef InterVertFaceB As Boolean, ByRef iIntSoilR As Integer) As Double
            Dim XB, yb, X1, Y1, X2, Y2, Angleintersection As Double
            iSliceInt = -1
            InterVertFaceB = False

            Dim REinfAngle As Double
            Dim i As Integer
            Dim DIRECTION As Integer
            Dim INtfound, ReinfComp As Boolean
            Dim Rgeo As Double
            Dim DL As Double
            Dim YLB1, YLB2 As Double
            Dim FSsr As Double

            REinfAngle = SP.Angle * Math.PI / 180
            INtfound = False
            ReinfComp = False

            X1 = SP.X1
            Y1 = SP.Z1
            X2 = SP.X2
            Y2 = SP.Z2

            Dim StatusLineY1 As Boolean
            Dim StatusLineY2 As Boolean

            ' Each call reports whether the X lies within the surface's span and, if so, gives the
            ' base elevation there.
            StatusLineY1 = S.Y_SlidingSurfaceBase(S, X1, YLB1)
            StatusLineY2 = S.Y_SlidingSurfaceBase(S, X2, YLB2)

            ' When the junction lies outside the surface's span, the whole fixed length counts
            ' (ReinfComp). The crossing search then uses the segment from the head instead of from
            ' the junction.
            If StatusLineY1 = False Then 'THE FREE RF IS ABOVE GROUND SURFACE
                Rgeo = 1
                ReinfComp = True
                X1 = SP.X
                Y1 = SP.Z
            Else
                If StatusLineY1 And StatusLineY2 Then
                    ' With both ends on or above the base, the reinforcement lies inside the
                    ' sliding mass and provides no resistance.
                    If Y1 >= YLB1 And Y2 >= YLB2 Then 'if both end of the reinforcement are inside the slicing surface.
                        Rgeo = 0
                        RgeoALL = 0.0#
                        RgeoULT = 0.0#
                        GoTo 2
                    End If
                End If
                If StatusLineY1 And StatusLineY2 = False Then
                    ' Junction below the base and far end outside the span: full capacity, with
                    ' the crossing search still run from the head.
                    If Y1 <= YLB1 Then ' If X2 is higher than sliding suface then go balanced 'reinforcements converge at top of soil
                        Rgeo = 1
                        RgeoALL = SP.PallGEO(MyN)
                        RgeoULT = SP.PultGEO(MyN)
                        ReinfComp = True
                        X1 = SP.X
                        Y1 = SP.Z
                        GoTo 0
                    End If
                End If
                If StatusLineY1 And StatusLineY2 Then
                    ' Both ends below the base: full capacity. Any other case leaves the segment
                    ' junction-to-far-end and ReinfComp False.
                    If Y1 <= YLB1 And Y2 <= YLB2 Then
                        Rgeo = 1
                        RgeoALL = SP.PallGEO(MyN)
                        RgeoULT = SP.PultGEO(MyN)
                        ReinfComp = True
                        X1 = SP.X
                        Y1 = SP.Z
                    End If
                End If
            End If
0:
            Dim dXn As Double
            Dim dYn As Double
            Dim nSlices_downRight As Integer
            nSlices_downRight = S.Slices.GetUpperBound(0)
            ' The end slice's vertical face on the downslope side is tested first when that face
            ' stands above the base; a hit there marks a vertical-face crossing.
            If S.Slices(0).ZT1 > S.Slices(0).Zs1 And S.DR_Side = -1 Then
                INtfound = Mod_Math.LineSegmentsIntesect(S.Slices(0).Xs1, S.Slices(0).Zs1, S.Slices(0).Xs1, S.Slices(0).ZT1, X1, Y1, X2, Y2, dXn, dYn)
                If INtfound Then
                    Xint = dXn
                    Yint = dYn
                    iSliceInt = 0
                    InterVertFaceB = True
                    GoTo 1
                End If
            End If
            If S.Slices(nSlices_downRight).ZT2 > S.Slices(nSlices_downRight).Zs2 And S.DR_Side = 1 Then
                INtfound = Mod_Math.LineSegmentsIntesect(S.Slices(nSlices_downRight).Xs2, S.Slices(nSlices_downRight).Zs2, S.Slices(nSlices_downRight).Xs2, S.Slices(nSlices_downRight).ZT2, X1, Y1, X2, Y2, dXn, dYn)
                If INtfound Then
                    Xint = dXn
                    Yint = dYn
                    iSliceInt = nSlices_downRight
                    InterVertFaceB = True
                    GoTo 1
                End If
            End If

            Dim isr As Integer
            Dim i0, ie, StepS As Integer
            i0 = 0
            ie = nSlices_downRight
            StepS = 1
            ' Slices are scanned from the downslope side (the last slice when DR_Side is 1), and
            ' the first crossing found wins.
            If S.DR_Side = 1 Then
                i0 = nSlices_downRight
                ie = 0
                StepS = -1
            End If
            For isr = i0 To ie Step StepS
                INtfound = Mod_Math.LineSegmentsIntesect(S.Slices(isr).Xs1, S.Slices(isr).Zs1, S.Slices(isr).Xs2, S.Slices(isr).Zs2, X1, Y1, X2, Y2, dXn, dYn)
                If INtfound Then
                    Xint = dXn
                    Yint = dYn
                    iSliceInt = isr
                    GoTo 1
                End If
            Next
            ' Finding no crossing always yields zero capacity, even in the full-capacity cases
            ' above.
            If INtfound = False Then
                Rgeo = 0.0#
                RgeoALL = 0.0#
                RgeoULT = 0.0#
                GoTo 2
            End If
1:
            ' Full-length cases sum the whole fixed length. Otherwise sFu is read at the crossing
            ' X, giving the resistance beyond the crossing. The soil-reinforcement factor is
            ' applied only in that crossing case, and only when the user code enables it.
            Rgeo = ReturnReinfCapTN(MyN, DR_Side, Xint, Yint, ReinfComp, DS.MyInfo, iIntSoilR, DS, SP)
            If Not ReinfComp Then
                FSsr = Return_FS_SoilReinforcement(DS, tempUserCode, MyN)
                If tempUserCode.S(0).UseSoilReinf_FS Then Rgeo = Rgeo * FSsr
            End If

2:          Return Rgeo
        End Function
        ''' <summary>
        ''' With NoIntersectFixB, sums the fixed length from node 2 to the end using the same
        ''' formula as sFu, so the result equals sFu(0, MyN). Otherwise it looks up sFu at Xi1 and
        ''' returns 0 when the lookup fails. In both cases it writes the effective width into
        ''' MySPT.b_Geo, which ToString then saves.
        ''' </summary>
        Public Function ReturnReinfCapTN(ByRef MyN As Integer, ByRef DR_Side As Integer, ByRef Xi1 As Double, ByRef Zi1 As Double, ByRef NoIntersectFixB As Boolean, ByRef MyI As ProjectInformation, ByRef iIntSoilR As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef MySPT As MOD_SoilReinforcement.SoilReinforcement) As Double
            Dim i As Integer
            Dim DA As Double
            Dim INtfound As Boolean
            Dim TRINtfix As Double
            Dim A_Rusted As Double
            Dim RUSTstatus As Boolean
            Dim ConvLoad, ConvC As Double
            Dim NDiv As Integer
            Dim DL As Double
            If MyI.UnitSystem = UnitConversion.UnitSystemIndex.Imperial Then
                ConvLoad = 1 / MyI.ConvC
                A_Rusted = 0.144
            Else
                ConvLoad = 1 / MyI.ConvC
                A_Rusted = MyI.ConvC
                If MyI.UnitSystem = 5 Then
                    A_Rusted = A_Rusted * 10000
                End If
            End If
            NDiv = MySPT.Xi.GetUpperBound(0)
            DA = Return_b_Geo(MySPT, DS)
            MySPT.b_Geo = DA
            If NoIntersectFixB Then
                For i = 3 To NDiv
                    DL = Math.Sqrt((MySPT.Xi(i) - MySPT.Xi(i - 1)) ^ 2 + (MySPT.Zi(i) - MySPT.Zi(i - 1)) ^ 2)
                    ReturnReinfCapTN = ReturnReinfCapTN + DL * (MySPT.qU(i - 1, MyN) + MySPT.qU(i, MyN)) * DA
                Next
            Else
                NDiv = Xi.GetUpperBound(0)
                INtfound = Find_VALatX(MySPT.Xi, MySPT.sFu, MyN, Xi1, TRINtfix, iIntSoilR)
                If INtfound Then
                    ReturnReinfCapTN = TRINtfix
                Else
                    GoTo 1
                End If

            End If
1:
        End Function
        ''' <summary>
        ''' Converts a percentage loss into a divisor: 20% gives 1/(0.8) = 1.25. At 100% the
        ''' floating-point division gives Infinity rather than throwing, so the Catch does not run.
        ''' </summary>
        Public Function Return_RF_From_Caploss_Percentage(ByRef cap As Double) As Double
            '% of loss section
            Try
                Return_RF_From_Caploss_Percentage = 1 / ((100 - cap) / 100)
            Catch ex As Exception
                Return_RF_From_Caploss_Percentage = 1.0#
            End Try
        End Function
        ''' <summary>
        ''' Reduces a capacity by this item's CapLoss for stage MyN: 50 with 20% loss gives 40.
        ''' </summary>
        Public Function CapacityWithLoss(ByRef MyN As Integer, ByRef S As MOD_SoilReinforcement.SoilReinforcement, ByRef FULTstr As Double) As Double

            Dim ctl As Double
            ctl = 0.0#
            ctl = CapLoss(MyN)
            CapacityWithLoss = FULTstr * (1 - ctl / 100)

        End Function
        Public Function ReturnTlossFromPercentage(ByRef S As MOD_SoilReinforcement.SoilReinforcement, ByRef PercentageLoss1 As Double) As Double
            Dim Diameter, Diameterm, Area As Double
            Dim Tl, TlossR, Area_loss As Double
            Diameter = Math.Sqrt(4 * Area / Math.PI)
            Area_loss = Area * (1 - PercentageLoss1 / 100)
            Area_loss = Math.Max(Area_loss, 0)
            Diameterm = Math.Sqrt(4 * Area_loss / Math.PI)
            ReturnTlossFromPercentage = 1 / 2 * (Diameter - Diameterm)
        End Function
        Public Function CalculatePercentageLoss(ByRef S As MOD_SoilReinforcement.SoilReinforcement, ByRef tLoss As Double) As Double
            Dim RFin, RFd As Double
            Dim n As Integer
            '% of loss section
            Dim Area, area0 As Double
            Dim Strength, IS_Nominal As Double
            Dim Diameter As Double
            Dim UnitSystem As String
            CalculatePercentageLoss = (1 - Area) * 100
        End Function
        ''' <summary>
        ''' For each reinforcement, over its active stages: Rmax is the largest of Fx and FxMAX,
        ''' starting from 0. Rmin is the smallest Fx, starting from 0, so it is never positive. Each
        ''' stress-check maximum is stored with the stage where it occurred. A Nothing SR throws
        ''' here, since nothing catches it.
        ''' </summary>
        Public Sub Calculate_Envelopes(ByRef SR() As SoilReinforcement, ByRef DS As MOD_DesignSections.DesignSection)
            Dim NR, i, iST, NST As Integer
            Dim Msg As String
            Dim SumTension As Double

            NR = SR.GetUpperBound(0)

            If NR >= 0 Then
                For i = 0 To NR
                    SR(i).Rmax = 0.0#
                    SR(i).Rmin = 0.0#
                Next
                ' Every item's stage count is taken from the first item, so all must share it.
                NST = SR(0).IsActive.GetUpperBound(0)

                'CALCULATE MAX MIN ENVELOPES IN REGARD TO ALL STAGES
                For i = 0 To NR
                    SR(i).StressCheckMax = 0
                    SR(i).StressCheckMaxGEO = 0
                    SR(i).StressCheckMaxSTR = 0
                    SR(i).Rmax = 0.0#
                    SR(i).Rmin = 0.0#
                    For iST = 0 To NST
                        If SR(i).IsActive(iST) = True Then

                            SR(i).Rmax = Math.Max(SR(i).Rmax, SR(i).Fx(iST))
                            SR(i).Rmax = Math.Max(SR(i).Rmax, SR(i).FxMAX(iST))
                            SR(i).Rmin = Math.Min(SR(i).Rmin, SR(i).Fx(iST))

                            ' The >= test means that with equal values the later stage is
                            ' recorded. Because the maximum starts at 0, an active stage with a
                            ' check of 0 still sets the index.
                            If SR(i).StressCheck(iST) >= SR(i).StressCheckMax Then
                                SR(i).StressCheckMax = Math.Max(SR(i).StressCheckMax, SR(i).StressCheck(iST))
                                SR(i).iSTmaxCHK = iST
                            End If
                            If SR(i).StressCheckGEO(iST) >= SR(i).StressCheckMaxGEO Then
                                SR(i).StressCheckMaxGEO = Math.Max(SR(i).StressCheckMaxGEO, SR(i).StressCheckGEO(iST))
                                SR(i).iSTmaxGEO = iST
                            End If
                            If SR(i).StressCheckSTR(iST) >= SR(i).StressCheckMaxSTR Then
                                SR(i).StressCheckMaxSTR = Math.Max(SR(i).StressCheckMaxSTR, SR(i).StressCheckSTR(iST))
                                SR(i).iSTmaxSTR = iST
                            End If

                        End If
                        MyScratch.WriteMSG("        Reinforcement " & i & " :")
                        MyScratch.WriteMSG("        Maximum Stress check for stage " & iST & ": " & SR(i).StressCheckMax)
                        MyScratch.WriteMSG("        Maximum Geotechnical Stress check for stage " & iST & ": " & SR(i).StressCheckMaxGEO)
                    Next

                    ' DS.STRmax is not reset here, so it keeps the largest value seen across
                    ' calls.
                    DS.STRmax = Math.Max(DS.STRmax, SR(i).StressCheckMax)
                    MyScratch.WriteMSG("        Maximum stress check bending and supports: " & DS.STRmax)

                Next
            End If

        End Sub
        ''' <summary>
        ''' Seeds each item's global envelope with its current run envelope.
        ''' </summary>
        Public Sub SetInitialGlobalEnvelopes(ByRef S() As SoilReinforcement)
            Dim i As Integer = 0
            For i = 0 To S.GetUpperBound(0)
                Call S(i).SetInitialGlobalEnvelope()
            Next
        End Sub
        Public Sub SetInitialGlobalEnvelope()
            Me.StressCheckMaxGlobal = Me.StressCheckMax
            Me.StressCheckMaxGEOGlobal = Me.StressCheckMaxGEO
            Me.StressCheckMaxSTRGlobal = Me.StressCheckMaxSTR
            Me.RmaxGlobal = Me.Rmax
            Me.RminGlobal = Me.Rmin
        End Sub
        ''' <summary>
        ''' Merges two parallel arrays item by item, where the same index is the same reinforcement,
        ''' keeping the larger maxima and the smaller minimum in W1. If W2 is shorter, the exception
        ''' ends the merge partway through.
        ''' </summary>
        Public Sub SetGlobalEnvelope(ByRef W1() As SoilReinforcement, ByRef W2() As SoilReinforcement)
            Dim i As Integer
            Try


                For i = 0 To W1.GetUpperBound(0)
                    W1(i).StressCheckMaxGlobal = Math.Max(W1(i).StressCheckMax, W2(i).StressCheckMax)
                    W1(i).StressCheckMaxGEOGlobal = Math.Max(W1(i).StressCheckMaxGEO, W2(i).StressCheckMaxGEO)
                    W1(i).StressCheckMaxSTRGlobal = Math.Max(W1(i).StressCheckMaxSTR, W2(i).StressCheckMaxSTR)
                    W1(i).RmaxGlobal = Math.Max(W1(i).Rmax, W2(i).Rmax)
                    W1(i).RminGlobal = Math.Min(W1(i).Rmin, W2(i).Rmin)
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' F* for steel items, with the depth measured below the ground level ztop. Strips use 1.2
        ''' + log10(Cu) when shallow and tan(phi) when deeper; Cu 4 gives 1.802. Grids use 20 × D/St
        ''' when shallow and 10 × D/St when deeper. phi arrives in degrees. The depth threshold
        ''' depends on the global unit system.
        ''' </summary>
        Public Function Fstar_Calc(ByRef S As SteelStrip, ByRef z1 As Double, ByRef phi As Double, ByRef ztop As Double, ByRef Cu As Double) As Double
            Dim Depth As Double
            phi = phi * 1 * Math.PI / 180
            Depth = ztop - z1
            If MODprojectInfo.GeneralInfo.UnitSystem = UnitConversion.UnitSystemIndex.Imperial Then
                If Not S.Is_SteelGrid Then
                    If Depth < 20 Then
                        Fstar_Calc = Math.Round(1.2 + Math.Log10(Cu), 3)
                    Else
                        Fstar_Calc = Math.Round(Math.Tan(phi), 3)
                    End If
                Else
                    If Depth < 20 Then
                        Fstar_Calc = Math.Round((20.0 * (S.R.D / S.St)), 3)
                    Else
                        Fstar_Calc = Math.Round((10.0 * (S.R.D / S.St)), 3)
                    End If
                End If
            Else
                If Not S.Is_SteelGrid Then
                    If Depth < 6 Then
                        Fstar_Calc = Math.Round(1.2 + Math.Log10(Cu), 3)
                    Else
                        Fstar_Calc = Math.Round(Math.Tan(phi), 3)
                    End If
                Else
                    If Depth < 6 Then
                        Fstar_Calc = Math.Round((20.0 * (S.R.D / S.St)), 3)
                    Else
                        Fstar_Calc = Math.Round((10.0 * (S.R.D / S.St)), 3)

                    End If
                End If

            End If
            Fstar_Calc = Fstar_Calc
        End Function
        ''' <summary>
        ''' F* for geosynthetics is 2/3 × tan(phi), with phi in degrees: 30° gives 0.385.
        ''' </summary>
        Public Function Fstar_Calc(ByRef phi As Double) As Double
            phi = phi * 1 * Math.PI / 180
            Fstar_Calc = Math.Round(2 / 3 * Math.Tan(phi), 3)
            Fstar_Calc = Fstar_Calc
        End Function


        ''' <summary>
        ''' Structural capacity for one stage. Non-positive reduction factors count as 1. Steel uses
        ''' FSR × Fy × area times unit conversions, with the net area for grids. Geosynthetics use
        ''' strength × width / (RFc × RFd × RFi). Example: a geotextile with LTS 200, width 1,
        ''' factors 2, 4 and 1.4 and FSR 1 gives 200/11.2 = 17.857.
        ''' </summary>
        Public Function CalculateSTR_OneStage_OneSoilReinf(ByRef MyN As Integer, ByRef SP As SoilReinforcement, ByRef DS As MOD_DesignSections.DesignSection, ByRef TempUserCode As General_SoilCode) As Double
            Dim b_Geo, FSR, Padm, RFc, RFi, RFd, RFl As Double
            b_Geo = Return_b_Geo(SP, DS)
            FSR = Return_FS_SoilReinforcement(DS, TempUserCode, MyN)

            If SP.RF_C(MyN) <= 0 Then
                RFc = 1.0#
            Else
                RFc = SP.RF_C(MyN)
            End If
            If SP.RF_D(MyN) <= 0 Then
                RFd = 1.0#
            Else
                RFd = SP.RF_D(MyN)
            End If
            If SP.RF_I(MyN) <= 0 Then
                RFi = 1.0#
            Else
                RFi = SP.RF_I(MyN)
            End If
            If SP.CapLoss(MyN) <= 0 Then
                RFl = 1.0#
            Else
                RFl = SP.Return_RF_From_Caploss_Percentage(SP.CapLoss(MyN))
            End If
            Select Case SP.Type
                Case 0
                    If Not SteelStrips(SP.Index).Is_SteelGrid Then
                        Padm = FSR * SteelStrips(SP.Index).Fy * SteelStrips(SP.Index).Ac * (DS.ProjectInfo.ConvE) * DS.ProjectInfo.ConvAE
                    Else
                        Padm = FSR * SteelStrips(SP.Index).Fy * SteelStrips(SP.Index).Anet * (DS.ProjectInfo.ConvE) * DS.ProjectInfo.ConvAE
                    End If
                Case 1
                    Padm = FSR * GeoGrids(SP.Index).ULS * b_Geo / (RFc * RFd * RFi)
                Case 2
                    Padm = FSR * Geotextiles(SP.Index).LTS * b_Geo / (RFc * RFd * RFi)
            End Select
            ' Capacity loss is applied only when flagged for this stage: with 20% loss the result
            ' is divided by 1.25.
            If SP.UseCapacityLoss(MyN) Then Padm = Padm / RFl
            CalculateSTR_OneStage_OneSoilReinf = Padm
        End Function
        ''' <summary>
        ''' Computes structural capacity for every stage of SP, using that stage's soil code, which
        ''' is built into the one-entry StageUserCode. Allowable and ultimate structural values are
        ''' set equal.
        ''' </summary>
        Public Sub CalculateSTR_AllStages_OneSoilReinf(ByRef DS As MOD_DesignSections.DesignSection, ByVal SP As SoilReinforcement, ByVal tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef UserSoilCase1 As Integer)
            Dim MyN, NST As Integer
            Dim StageUserCode As General_SoilCode
            ReDim StageUserCode.S(0)
            ReDim tempUserCode.S(0)
            Dim SameSlopesAtBaseUB As Boolean

            NST = DS.Stages.GetUpperBound(0)
            For MyN = 0 To NST
                Call Return_TempUserCode(MyN, DS, UserSoilCase1, tempUserCode)

                StageUserCode.S(0) = ReturnSlopeCodeCase(MyN, tempUserCode, UserSoilCase1, DS, DS.SlopeSR(0), SameSlopesAtBaseUB)
                SP.PultSTR(MyN) = CalculateSTR_OneStage_OneSoilReinf(MyN, SP, DS, StageUserCode)
                SP.PallSTR(MyN) = SP.PultSTR(MyN)

            Next

        End Sub
        ''' <summary>
        ''' Runs the all-stage structural calculation for every reinforcement in the section.
        ''' </summary>
        Public Sub CalculateSTR_AllStages_AllSoilReinfs(ByRef DS As MOD_DesignSections.DesignSection, ByRef TempUserCode As MOD_SoilCodes.General_SoilCode, ByRef UserSoilCase1 As Integer)
            Dim i, NSR As Integer
            NSR = DS.SoilReinforcements.GetUpperBound(0)
            For i = 0 To NSR
                Call CalculateSTR_AllStages_OneSoilReinf(DS, DS.SoilReinforcements(i), TempUserCode, UserSoilCase1)
            Next

        End Sub
        ''' <summary>
        ''' Effective width per unit of spacing. Steel uses the catalogue strip width in display
        ''' units, capped at S. Non-continuous geosynthetics use b_Geo capped at S. Continuous ones
        ''' cover the full spacing S. A zero width falls back to S: b_Geo 0.5 with S 1.8 gives 0.5,
        ''' and b_Geo 0 gives 1.8.
        ''' </summary>
        Public Function Return_b_Geo(ByRef MySPT As MOD_SoilReinforcement.SoilReinforcement, ByRef DS As MOD_DesignSections.DesignSection) As Double
            Dim diameter As Double
            Select Case MySPT.Type
                Case 0
                    Return_b_Geo = SteelStrips(MySPT.Index).b * (DS.ProjectInfo.ConvDX)
                    Return_b_Geo = Math.Min(Return_b_Geo, MySPT.S)
                    If Return_b_Geo = 0 Then Return_b_Geo = MySPT.S
                Case 1, 2 'geotextiles
                    If Not MySPT.IsContinuous Then
                        Return_b_Geo = Math.Min(MySPT.b_Geo, MySPT.S)
                        If Return_b_Geo = 0 Then Return_b_Geo = MySPT.S
                    Else
                        Return_b_Geo = MySPT.S
                    End If
            End Select
        End Function
        ''' <summary>
        ''' Converts lengths by U.L and custom capacities by U.F, then rounds to U.rL and U.rF
        ''' decimals when DoRound is set. Angle, nDIV and results are left unchanged.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversion, ByVal DoRound As Boolean)
            'GENERAL GEOMETRIC INFO
            X = X * U.L
            Z = Z * U.L
            X1 = X1 * U.L
            Z1 = Z1 * U.L
            X2 = X2 * U.L
            Z2 = Z2 * U.L
            Lfree = Lfree * U.L
            Lfix = Lfix * U.L
            DL = DL * U.L
            S = S * U.L

            Dim i, NST As Integer
            Try

                NST = IsActive.GetUpperBound(0)
                For i = 0 To NST
                    CustomCap(i) = CustomCap(i) * U.F
                Next
            Catch ex As Exception
            End Try

            If DoRound Then
                X = Math.Round(X, U.rL)
                Z = Math.Round(Z, U.rL)
                X1 = Math.Round(X1, U.rL)
                Z1 = Math.Round(Z1, U.rL)
                X2 = Math.Round(X2, U.rL)
                Z2 = Math.Round(Z2, U.rL)
                Lfree = Math.Round(Lfree, U.rL)
                Lfix = Math.Round(Lfix, U.rL)
                DL = Math.Round(DL, U.rL)
                S = Math.Round(S, U.rL)
                Try
                    For i = 0 To NST
                        CustomCap(i) = Math.Round(CustomCap(i), U.rF)
                    Next
                Catch ex As Exception
                End Try
            End If
        End Sub
        ''' <summary>
        ''' With the code's soil-reinforcement factors enabled, picks the static or earthquake
        ''' factor by type, grid flag and the stage's EQ_Use. Otherwise steel takes Rtb from the
        ''' support steel code, and geosynthetics get 1.
        ''' </summary>
        Public Function Return_FS_SoilReinforcement(ByRef DS As MOD_DesignSections.DesignSection, ByRef TempUserCode As MOD_SoilCodes.General_SoilCode, ByRef MyN As Integer) As Double
            Dim FS_defined As Double = 1.0#

            If TempUserCode.S(0).UseSoilReinf_FS Then
                Select Case Type
                    Case 0
                        If Not SteelStrips(Index).Is_SteelGrid Then
                            If Not DS.Stages(MyN).EQ_Use Then
                                FS_defined = TempUserCode.S(0).FS_SteelStrip_Static
                            Else
                                FS_defined = TempUserCode.S(0).FS_SteelStrip_Eq
                            End If
                        Else
                            If Not DS.Stages(MyN).EQ_Use Then
                                FS_defined = TempUserCode.S(0).FS_SteelGrid_Static
                            Else
                                FS_defined = TempUserCode.S(0).FS_SteelGrid_Eq
                            End If
                        End If
                    Case 1, 2
                        If Not DS.Stages(MyN).EQ_Use Then
                            FS_defined = TempUserCode.S(0).FS_Geosynthetics_Static
                        Else
                            FS_defined = TempUserCode.S(0).FS_Geosynthetics_Eq
                        End If

                End Select
            Else
                Select Case Type
                    Case 0
                        FS_defined = SteelCodes(DS.MySupportSteelCodeULT).Rtb
                    Case 1, 2
                        FS_defined = 1.0#
                End Select
            End If

            Return_FS_SoilReinforcement = FS_defined

        End Function
    End Class
End Module
