' Builds the text command lines that describe one wall for an analysis input deck, stage by stage:
' VARIABLE lines for tiebacks, struts and slabs, geom and water lines for groundwater, UTAB
' pressure tables, and the support definitions. The list wrappers take parallel arrays of support
' name, install stage, removal stage and index into SP, all read with the same position i, and
' join the lines returned by the single-support functions. MyN is the stage number and selects the
' per-stage entry of every stage array it reads. The geometry and pressure functions pick an
' output layout from DR_SideFinal, DS.UserDrivingSide and a comparison of the ground levels on
' each side of the wall. In truss mode PAR_GEN_SUPPORTS fills each slab's uBottom, which
' PAR_GenerateVariableFor_Slab later subtracts from wL.
Partial Module MOD_PARATIE

    ''' <summary>
    ''' Returns one VARIABLE line for a tieback that is not modelled as a wire and is active at
    ''' stage MyN. Every other case returns an empty string, including struts, rakers, slabs, CEL
    ''' supports and types that have no Case.
    ''' </summary>
    Public Function PAR_GenerateVariableFor_SingleSupport(ByRef MyN As Integer, ByRef SPname As String, ByRef SPadd As Integer, ByRef SPremove As Integer, ByRef SP As Support, ByRef tempSpace As String) As String
        Dim AddThisrecord As Boolean
        Dim SP_NEW_Name As String
        Dim SP_NEW_Pmult As String
        Dim SP_NEW_ThermalStrain As String
        'Sets the index
        Dim SP_index As Integer
        SP_index = SP.Index
        Dim LB As Integer, UB As Integer

        UB = SP.IsActive.GetUpperBound(0)
        'Generates Variable Command for limit pressures

        If SP.IsActive(MyN) = False Then Return ""

        ' A support is written only after its install stage and up to its removal stage inclusive.
        ' For example, SPadd 2 and SPremove 5 give stages 3, 4 and 5. The IsActive test before
        ' this needs an element at MyN, or it raises an index error.
        If MyN > SPadd And MyN <= SPremove Then
        Else
            Return ""
        End If


        SP_NEW_Name = SPname
        ' The If operator evaluates only the branch it picks, so Tiebacks is never indexed for a
        ' helical anchor, and HelicalAnchors is never indexed for a plain tieback.
        Select Case SP.Type
            Case 0 'tieback
                ' A tieback modelled as a wire produces no VARIABLE line here, because
                ' AddThisrecord stays False. A helical anchor's wire flag is in its own section.
                If If(SP.IsHelicalAnchor, HelicalAnchors(SP_index).MyTB.UseWire, Tiebacks(SP_index).UseWire) = True Then
                Else
                    '-------------- CALCOLO DELLA MAX TENSILE FORCE SUL TIPO DI ANCORAGGIO SELEZIONATO -------------------
                    SP_NEW_Pmult = 0
                    ' The third field holds SP.Pult for this stage divided by SP.S, rounded to
                    ' three decimals with Math.Round's default banker's rounding. For example,
                    ' Pult 250 with S 2 gives 125, and the line reads VARIABLE name 0 125.
                    SP_NEW_ThermalStrain = Math.Round(SP.Pult(MyN) / SP.S, 3)
                    ' A ratio that rounds to zero, such as Pult 0.0004 with S 1, changes the
                    ' second field from 0 to -0.01, giving VARIABLE name -0.01 0.
                    If SP_NEW_ThermalStrain = 0 Then
                        SP_NEW_Pmult = -0.01
                    End If
                    AddThisrecord = True
                End If

            Case 1 'STRUT--------------------------------------------
            Case 2 'RAKER.........................................
            Case 3 'SLAB
            Case 5 'CEL (new 2017)
        End Select
        If AddThisrecord = True Then
            Dim retVAR As String


            ' The fields are name, multiplier and ratio, separated by single spaces. tempSpace
            ' indents the line and vbCrLf ends it.
            retVAR = tempSpace & "VARIABLE " & SP_NEW_Name & " " & SP_NEW_Pmult & " " & SP_NEW_ThermalStrain & vbCrLf
            Return retVAR
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Adds a comment line in front of each non-empty VARIABLE line from
    ''' PAR_GenerateVariableFor_SingleSupport. SPadd, SPremove and SPindex must have at least as
    ''' many elements as SPnames.
    ''' </summary>
    Public Function PAR_GenerateVariableCapacityForSupports(ByRef MyN As Integer, ByRef SPnames() As String, ByRef SPadd() As Integer, ByRef SPremove() As Integer, ByRef SPindex() As Integer, ByRef SP() As Support, ByRef tempSpace As String) As String
        Dim retSTRING As String
        ' An exception inside the loop ends it, and the text built up to that point is returned.
        Try
            Dim i As Integer
            Dim retPart As String
            For i = 0 To SPnames.GetUpperBound(0)
                retPart = ""
                retPart = PAR_GenerateVariableFor_SingleSupport(MyN, SPnames(i), SPadd(i), SPremove(i), SP(SPindex(i)), tempSpace)

                If retPart <> "" Then
                    ' The comment line gives the stage, the SP position of the support and its Z
                    ' rounded to three decimals, followed by the project's length unit.
                    retSTRING = retSTRING & tempSpace & "*Variable command, stage " & MyN & " for tieback  support " & SPindex(i) & ", at elevation " & Math.Round(SP(SPindex(i)).Z, 3) & " " & MODprojectInfo.GeneralInfo.UnitL & vbCrLf
                    retSTRING = retSTRING & retPart
                End If
            Next i

        Catch ex As Exception

        End Try
        ' retSTRING is Nothing when no support produced a line, so callers receive Nothing rather
        ' than an empty string.
        Return retSTRING
    End Function

    ''' <summary>
    ''' Same loop as PAR_GenerateVariableCapacityForSupports, but it calls the strut and slab
    ''' generator and adds no comment line of its own. An exception also ends the loop and returns
    ''' the partial text.
    ''' </summary>
    Public Function PAR_GenerateVariableForSlabsStruts(ByRef MyN As Integer, ByRef SPname() As String, ByRef SPadd() As Integer, ByRef SPremove() As Integer, ByRef SP_Index() As Integer, ByRef SP() As Support, ByRef tempSpace As String) As String
        Dim retSTRING As String
        Try
            Dim i As Integer
            Dim retPart As String
            For i = 0 To SPname.GetUpperBound(0)

                retPart = ""
                retPart = PAR_GenerateVariableFor_Slab(MyN, SPname(i), SPadd(i), SPremove(i), SP(SP_Index(i)), tempSpace)
                If retPart <> "" Then
                    retSTRING = retSTRING & retPart
                End If
            Next i

        Catch ex As Exception

        End Try
        Return retSTRING
    End Function


    ''' <summary>
    ''' Returns a VARIABLE line for a strut (type 1) or slab (type 3) at stage MyN when its thermal
    ''' strain or load needs stating. Every other type, and every stage where nothing applies,
    ''' returns an empty string.
    ''' </summary>
    Public Function PAR_GenerateVariableFor_Slab(ByRef MyN As Integer, ByRef SPname As String, ByRef SPadd As Integer, ByRef SPremove As Integer, ByRef SP As Support, ByRef tempSpace As String) As String
        Dim AddThisrecord As Boolean
        Dim SP_NEW_Name As String
        Dim SP_NEW_Pmult As String
        Dim SP_NEW_ThermalStrain As String
        Dim SP_NEW_ThermalStrainA As String = Nothing
        'Sets the index
        Dim SP_index As Integer
        SP_index = SP.Index
        Dim LB As Integer, UB As Integer

        UB = SP.IsActive.GetUpperBound(0)


        'Generates Variable Command for limit pressures
        If SP.IsActive(MyN) = False Then Return ""

        ' Unlike the tieback function, this window includes the install stage itself, so SPadd 2
        ' and SPremove 5 cover stages 2 to 5.
        If MyN >= SPadd And MyN <= SPremove Then
        Else
            Return ""
        End If


        SP_NEW_Name = SPname
        Dim retHEADER As String
        Select Case SP.Type
            Case 0 'tieback
                'NO VARIABLES REQUIRED
            Case 1 'STRUT--------------------------------------------
                ' After installation a strut line is written only at a stage whose ThermalE
                ' differs from the stage before. With ThermalE values 0, 0.0001, 0.0001 and SPadd
                ' 0, only stage 1 gets a line.
                If MyN > SPadd Then
                    ' Math.Max keeps the previous-stage index at 0 or above, so stage 0 compares
                    ' with itself and reads no negative index.
                    If SP.ThermalE(MyN) <> SP.ThermalE(Math.Max(MyN - 1, 0)) Then
                        ' The multiplier is the negated PultSTR over S, rounded to four decimals.
                        ' PultSTR 500 with S 4 gives -125, and the line reads VARIABLE name -125 0
                        ' followed by the thermal strain.
                        SP_NEW_Pmult = Math.Round(-SP.PultSTR(MyN) / SP.S, 4)
                        SP_NEW_ThermalStrain = 0
                        SP_NEW_ThermalStrainA = SP.ThermalE(MyN)
                        AddThisrecord = True
                    End If
                ElseIf MyN = SPadd Then
                    ' At the install stage there is no earlier value to compare, so any nonzero
                    ' ThermalE writes the line.
                    If SP.ThermalE(MyN) <> 0 Then
                        SP_NEW_Pmult = Math.Round(-SP.PultSTR(MyN) / SP.S, 4)
                        SP_NEW_ThermalStrain = 0
                        SP_NEW_ThermalStrainA = SP.ThermalE(MyN)
                        AddThisrecord = True
                    End If
                End If

                If AddThisrecord = True Then
                    retHEADER = tempSpace & "*Variable for strut support " & SPname & vbCrLf
                    retHEADER = retHEADER & tempSpace & "*          Name   Compression Tension=0   Thermal Strain" & vbCrLf
                End If
            Case 2 'RAKER.........................................
            Case 3
                If MyN > SPadd Then
                    ' After installation a slab line is written when wL or ThermalE changed from
                    ' the stage before, or when wL or uBottom is nonzero. A slab with a steady
                    ' nonzero load therefore gets a line at every stage.
                    If SP.wL(MyN) <> SP.wL(Math.Max(MyN - 1, 0)) Or SP.ThermalE(MyN) <> SP.ThermalE(Math.Max(MyN - 1, 0)) Or SP.wL(MyN) <> 0 Or SP.uBottom(MyN) <> 0 Then
                        ' The second field is the surcharge minus the bottom uplift. wL 10,
                        ' uBottom 3 and ThermalE 0.0002 give VARIABLE name 7 0.0002.
                        SP_NEW_Pmult = SP.wL(MyN) - SP.uBottom(MyN)
                        SP_NEW_ThermalStrain = SP.ThermalE(MyN)
                        AddThisrecord = True
                    End If
                ElseIf MyN = SPadd Then
                    ' At the install stage uBottom is not tested, so a slab whose only nonzero
                    ' value there is uBottom writes no line at that stage.
                    If SP.ThermalE(MyN) <> 0 Or SP.wL(MyN) <> 0 Then
                        SP_NEW_Pmult = SP.wL(MyN) - SP.uBottom(MyN)
                        SP_NEW_ThermalStrain = SP.ThermalE(MyN)
                        AddThisrecord = True
                    End If
                End If

                If AddThisrecord = True Then
                    retHEADER = tempSpace & "*Variable for slab support " & SPname & vbCrLf
                    retHEADER = retHEADER & tempSpace & "*          Name   Surcharge-Ubottom,   Thermal Strain" & vbCrLf
                End If
            Case 5 'CEL (new 2017)

        End Select
        If AddThisrecord = True Then
            Dim retVAR As String
            ' In Visual Basic a Nothing string compares equal to an empty one. Slabs, whose fourth
            ' field is never set, therefore write three values, while struts write four.
            If SP_NEW_ThermalStrainA = "" Then
                retVAR = tempSpace & "VARIABLE " & SP_NEW_Name & " " & SP_NEW_Pmult & " " & SP_NEW_ThermalStrain & vbCrLf
            Else
                retVAR = tempSpace & "VARIABLE " & SP_NEW_Name & " " & SP_NEW_Pmult & " " & SP_NEW_ThermalStrain & " " & SP_NEW_ThermalStrainA & vbCrLf
            End If
            Return retVAR
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Returns the geom line, and unless Mode is 4 a water line, for stage MyN. It chooses which
    ''' side's level is written first from the driving-side settings or from the ground levels next
    ''' to the wall.
    ''' </summary>
    Public Function PAR_ADD_GEOM_WATER(ByRef MyN As Integer, ByRef ST() As Stage, ByRef IsLEFT As Boolean, ByRef GWT As GroundWater, _
                                        ByRef MyI As ProjectInformation, ByRef MyW As Wall, ByRef DR_SideFinal As Integer, _
                                        ByRef DS As DesignSection) As String

        Dim IndexMAX As Integer
        Dim XXA As Boolean
        Dim Xl, Xr As Double
        Dim SpaceST As String = "    "
        Dim GeoCofS As String = ""
        Dim exstOBS As String = ""
        ' The default water levels are the stage values Z and Zexc of the groundwater data.
        Dim GLeff As Double = GWT.Z(MyN)
        Dim GReff As Double = GWT.Zexc(MyN)

        ' With a custom surface, the levels are read from that surface at the wall's X and at the
        ' first point of the right-hand ground surface.
        If GWT.UseCustomSurface(MyN) = True Then
            GLeff = GWT.CustomSurface(MyN).Y_Surface(MyW.X)
            GReff = GWT.CustomSurface(MyN).Y_Surface(ST(MyN).SurfaceR(0).X)
        End If


        ' In Mode 1 the extra value is 100 above the highest of both water levels and the wall
        ' top. For example, levels 5 and 2 with a top of 6 give 106.
        If GWT.Mode(MyN) = 1 Then
            Dim WaterElevation As Double
            WaterElevation = Math.Max(Math.Max(GLeff, GReff), MyW.Top) + 100
            GeoCofS = " " & WaterElevation
        Else
            ' In every other mode the extra value is the stage's active wall bottom, rounded to
            ' four decimals.
            GeoCofS = " " & Math.Round(ST(MyN).WallBottomActive, 4)
        End If


        Dim removeOBS As String
        removeOBS = " NOUPD"
        ' The last word of the water line is NOUPD by default, or UPDATE when pressures are to be
        ' updated at this stage.
        If GWT.UpdatePressures(MyN) = True Then
            removeOBS = " UPDATE"
        End If

        ' With lining the water line ends in REMOVE, otherwise in 0, and either is followed by the
        ' update word.
        If GWT.UseLining(MyN) = True Then
            exstOBS = " REMOVE" & removeOBS
        Else 'CustomLining 
            exstOBS = " 0" & removeOBS
        End If

        ' Xl is the Y of the last left-surface point and Xr the Y of the first right-surface
        ' point, which are the ground levels on the two sides next to the wall.
        If IsLEFT = True Then
            IndexMAX = ST(MyN).SurfaceL.GetUpperBound(0)
            Xl = ST(MyN).SurfaceL(IndexMAX).Y
            Xr = ST(MyN).SurfaceR(0).Y

            ' Taken together, the three checks below give this result: DR_SideFinal -1 always
            ' writes the left level first and 1 the right level first. Any other value falls
            ' through to the level comparison.
            If DS.UserDrivingSide = True Then
                If DR_SideFinal = -1 Then
                    GoTo SXgeomLObius
                ElseIf DR_SideFinal = 1 Then
                    GoTo DXgeomLObius
                End If
            End If

            If Xl = Xr Then
                'NO CHECKS -> then use USER chosen side
                If DR_SideFinal = -1 Then
                    GoTo SXgeomLObius
                ElseIf DR_SideFinal = 1 Then
                    GoTo DXgeomLObius
                End If
            End If

            If DR_SideFinal <> 0 Then
                If DR_SideFinal = -1 Then
                    GoTo SXgeomLObius
                ElseIf DR_SideFinal = 1 Then
                    GoTo DXgeomLObius
                End If
            End If

            ' Without a forced side, the higher side is written first, and equal levels count as
            ' the left side. Xl 0 and Xr -5 give the line geom 0 -5.
            If Xl >= Xr Then
SXgeomLObius:
                XXA = True
                PAR_ADD_GEOM_WATER = PAR_ADD_GEOM_WATER & _
                SpaceST & "geom " & Xl & " " & Xr & vbCrLf
                If GWT.Mode(MyN) = 4 Then
                Else
                    ' The water line gives the first side's level and then its difference from the
                    ' other side. Levels -1 and -6 with Mode 1 values give water -1 5 106 REMOVE
                    ' NOUPD.
                    PAR_ADD_GEOM_WATER = PAR_ADD_GEOM_WATER & _
                    SpaceST & "water " & GLeff & " " & (GLeff - GReff) & GeoCofS & exstOBS & vbCrLf
                End If
            Else
' This is the mirror case: Xr is written first, and the water line starts at GReff with GReff
' minus GLeff.
DXgeomLObius:
                XXA = False
                PAR_ADD_GEOM_WATER = PAR_ADD_GEOM_WATER & _
                SpaceST & "geom " & Xr & " " & Xl & vbCrLf
                If GWT.Mode(MyN) = 4 Then
                Else
                    If GWT.Mode(MyN) = 4 Then
                    Else
                        PAR_ADD_GEOM_WATER = PAR_ADD_GEOM_WATER & _
                        SpaceST & "water " & GReff & " " & (GReff - GLeff) & GeoCofS & exstOBS & vbCrLf
                    End If
                End If
            End If

        Else

            ' For the non-left case the side rules are the same, except that the first forced jump
            ' also needs more than one wall in the design section.
            IndexMAX = ST(MyN).SurfaceL.GetUpperBound(0)
            Xl = ST(MyN).SurfaceL(IndexMAX).Y
            Xr = ST(MyN).SurfaceR(0).Y

            If DS.UserDrivingSide = True And DS.MyWall.GetUpperBound(0) > 0 Then
                If DR_SideFinal = -1 Then
                    GoTo SXgeomLObius2
                ElseIf DR_SideFinal = 1 Then
                    GoTo DXgeomLObius2
                End If
            End If


            If Xl = Xr Then
                'NO CHECKS -> then use USER chosen side
                If DR_SideFinal = -1 Then
                    GoTo SXgeomLObius2
                ElseIf DR_SideFinal = 1 Then
                    GoTo DXgeomLObius2
                End If
            End If

            ' These jumps go to the labels in the IsLEFT branch, whose lines are identical to the
            ' ones written below.
            If DR_SideFinal <> 0 Then
                If DR_SideFinal = -1 Then
                    GoTo SXgeomLObius
                ElseIf DR_SideFinal = 1 Then
                    GoTo DXgeomLObius
                End If
            End If
            ' This is the level comparison used when no side is forced, as in the left branch.
            If Xl >= Xr Then
SXgeomLObius2:
                XXA = True
                PAR_ADD_GEOM_WATER = PAR_ADD_GEOM_WATER & _
                SpaceST & "geom " & Xl & " " & Xr & vbCrLf
                If GWT.Mode(MyN) = 4 Then
                Else
                    PAR_ADD_GEOM_WATER = PAR_ADD_GEOM_WATER & _
                    SpaceST & "water " & GLeff & " " & (GLeff - GReff) & GeoCofS & exstOBS & vbCrLf
                End If
            Else
DXgeomLObius2:
                XXA = False
                PAR_ADD_GEOM_WATER = PAR_ADD_GEOM_WATER & _
                SpaceST & "geom " & Xr & " " & Xl & vbCrLf
                If GWT.Mode(MyN) = 4 Then
                Else
                    PAR_ADD_GEOM_WATER = PAR_ADD_GEOM_WATER & _
                    SpaceST & "water " & GReff & " " & (GReff - GLeff) & GeoCofS & exstOBS & vbCrLf
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes one UTAB line for every point of the stage's left and right pressure tables. Each
    ''' line is tagged U or D according to which side is treated as driving.
    ''' </summary>
    Public Function PAR_ADD_UTAB(ByRef MyN As Integer, ByRef ST() As Stage, Wname As String, ByRef DR_SideFinal As Integer, _
                                        ByRef DS As DesignSection, ByRef tempSpace As String) As String
        Dim i As Integer
        Dim IndexMAX As Integer
        Dim Xl, Xr As Double, XXA As Boolean

        Dim AddSurcharge As Boolean = False
        ' With a user driving side, a positive DR_SideFinal chooses the swapped tagging, while
        ' zero or negative chooses the default tagging. Both skip the level comparison.
        If DS.UserDrivingSide = True Then
            If DR_SideFinal > 0 Then
                GoTo DXsurR
            Else
                GoTo DXsurF
            End If
        End If
        IndexMAX = ST(MyN).SurfaceL.GetUpperBound(0)
        Xl = ST(MyN).SurfaceL(IndexMAX).Y
        Xr = ST(MyN).SurfaceR(0).Y

        ' Otherwise, a left level at or above the right level keeps left as U and right as D.
        If Xl >= Xr Then
DXsurF:
            XXA = True
            If ST(MyN).UPRESSL.P(0) = 0 And AddSurcharge = True Then
                i = 0
                PAR_ADD_UTAB = PAR_ADD_UTAB & tempSpace & "UTAB " & Wname & " U " & ST(MyN).UPRESSL.Y(i) - 0.001 & " " & ST(MyN).UPRESSL.P(i) & vbCrLf
            End If

            ' Each point becomes UTAB name U Y P. A left table with Y 0 and -5 and P 0 and 50
            ' gives UTAB W1 U 0 0 and UTAB W1 U -5 50.
            For i = 0 To ST(MyN).UPRESSL.Y.GetUpperBound(0)
                PAR_ADD_UTAB = PAR_ADD_UTAB & tempSpace & "UTAB " & Wname & " U " & ST(MyN).UPRESSL.Y(i) & " " & ST(MyN).UPRESSL.P(i) & vbCrLf
            Next i
            If ST(MyN).UPRESSR.P(0) = 0 And AddSurcharge = True Then
                i = 0
                PAR_ADD_UTAB = PAR_ADD_UTAB & tempSpace & "UTAB " & Wname & " D " & ST(MyN).UPRESSR.Y(i) - 0.001 & " " & ST(MyN).UPRESSR.P(i) & vbCrLf
            End If
            For i = 0 To ST(MyN).UPRESSR.Y.GetUpperBound(0)
                PAR_ADD_UTAB = PAR_ADD_UTAB & tempSpace & "UTAB " & Wname & " D " & ST(MyN).UPRESSR.Y(i) & " " & ST(MyN).UPRESSR.P(i) & vbCrLf
            Next i
        Else
' In the swapped layout the left table is tagged D and the right table U.
DXsurR:
            If ST(MyN).UPRESSL.P(0) = 0 And AddSurcharge = True Then
                i = 0
                PAR_ADD_UTAB = PAR_ADD_UTAB & tempSpace & "UTAB " & Wname & " D " & ST(MyN).UPRESSL.Y(i) - 0.001 & " " & ST(MyN).UPRESSL.P(i) & vbCrLf
            End If
            For i = 0 To ST(MyN).UPRESSL.Y.GetUpperBound(0)
                PAR_ADD_UTAB = PAR_ADD_UTAB & tempSpace & "UTAB " & Wname & " D " & ST(MyN).UPRESSL.Y(i) & " " & ST(MyN).UPRESSL.P(i) & vbCrLf
            Next i
            If ST(MyN).UPRESSR.P(0) = 0 And AddSurcharge = True Then
                i = 0
                PAR_ADD_UTAB = PAR_ADD_UTAB & tempSpace & "UTAB " & Wname & " U " & ST(MyN).UPRESSR.Y(i) - 0.001 & " " & ST(MyN).UPRESSR.P(i) & vbCrLf
            End If
            For i = 0 To ST(MyN).UPRESSR.Y.GetUpperBound(0)
                PAR_ADD_UTAB = PAR_ADD_UTAB & tempSpace & "UTAB " & Wname & " U " & ST(MyN).UPRESSR.Y(i) & " " & ST(MyN).UPRESSR.P(i) & vbCrLf
            Next i
        End If

    End Function
    ''' <summary>
    ''' Works like PAR_ADD_UTAB, but the pressures come from the wall's per-elevation table for
    ''' stage MyN. Zero entries are skipped, and the lines carry no indent.
    ''' </summary>
    Public Function PAR_ADD_UTAB_FromWallPressures(ByRef MyN As Integer, ByRef W As Wall, ByRef ST() As Stage, Wname As String, ByRef DR_SideFinal As Integer, _
                                        ByRef DS As DesignSection) As String
        Dim i As Integer
        Dim IndexMAX As Integer
        Dim Xl, Xr As Double, XXA As Boolean

        If DS.UserDrivingSide = True Then
            If DR_SideFinal > 0 Then
                GoTo DXsurR
            Else
                GoTo DXsurF
            End If
        End If
        IndexMAX = ST(MyN).SurfaceL.GetUpperBound(0)
        Xl = ST(MyN).SurfaceL(IndexMAX).Y
        Xr = ST(MyN).SurfaceR(0).Y

        If Xl >= Xr Then
DXsurF:
            XXA = True
            ' WpresL and WpresR are indexed as elevation row and stage, and W.EL gives the
            ' elevation of each row. Both loops take their bound from WpresL, so WpresR and EL
            ' need at least as many rows.
            For i = 0 To W.WpresL.GetUpperBound(0)
                ' On both paths every nonzero pressure is written, negatives included.
                If W.WpresL(i, MyN) <> 0 Then
                    ' The elevation and pressure are each rounded to five decimals before they are
                    ' written.
                    PAR_ADD_UTAB_FromWallPressures = PAR_ADD_UTAB_FromWallPressures & _
                        "UTAB " & Wname & " U " & Math.Round(W.EL(i), 5) & " " & Math.Round(W.WpresL(i, MyN), 5) & vbCrLf
                End If
            Next i
            For i = 0 To W.WpresL.GetUpperBound(0)
                If W.WpresR(i, MyN) <> 0 Then
                    PAR_ADD_UTAB_FromWallPressures = PAR_ADD_UTAB_FromWallPressures & _
                        "UTAB " & Wname & " D " & Math.Round(W.EL(i), 5) & " " & Math.Round(W.WpresR(i, MyN), 5) & vbCrLf
                End If
            Next i
        Else
' In the swapped layout the left pressures are tagged D and the right pressures U, as in
' PAR_ADD_UTAB.
DXsurR:
            i = i
            For i = 0 To W.WpresL.GetUpperBound(0)
                If W.WpresL(i, MyN) <> 0 Then
                    PAR_ADD_UTAB_FromWallPressures = PAR_ADD_UTAB_FromWallPressures & _
                        "UTAB " & Wname & " D " & Math.Round(W.EL(i), 5) & " " & Math.Round(W.WpresL(i, MyN), 5) & vbCrLf
                End If
            Next i
            For i = 0 To W.WpresL.GetUpperBound(0)
                If W.WpresR(i, MyN) <> 0 Then
                    PAR_ADD_UTAB_FromWallPressures = PAR_ADD_UTAB_FromWallPressures & _
                        "UTAB " & Wname & " U " & Math.Round(W.EL(i), 5) & " " & Math.Round(W.WpresR(i, MyN), 5) & vbCrLf

                End If


            Next i


        End If

    End Function

    ''' <summary>
    ''' Builds the definition text for every support listed in SP_NAME by sending each support's
    ''' Type to its generator. S_TYPE 0 and 1 use wire, elasto-plastic and spring forms, and -1 uses
    ''' truss and slab forms. Any other S_TYPE returns Nothing.
    ''' </summary>
    Public Function PAR_GEN_SUPPORTS(ByRef SP() As Support, _
                                    ByRef S_TYPE As Integer, _
                                    ByRef wname As String, _
                                    ByRef SP_NAME() As String, _
                                    ByRef SP_I() As Integer, _
                                     ByRef SP_ADD() As Integer, ByRef matST As String, _
                                     ByVal MyU As Integer, _
                                     ByRef MyI As ProjectInformation, ByRef MCS() As String, ByRef MSS() As String, ByRef MRS() As String, ByRef Estandard As String _
                                     , ByRef MUS() As String, ByRef tempSpace1 As String, ByRef DS As DesignSection) As String

        Dim Cycle_SP_NAME As String
        Dim GEN_CAL As String
        Try

            '2-Generates GEOMETRIC input data line
            Dim i As Integer, I_SupportGeo As Integer, I_type As Integer
            Dim J_supp As Integer, NbodyBEAM As Boolean, EI As Double
            Dim retCOMMANDS As String

            Select Case S_TYPE
                Case 0


                    For i = 0 To SP_NAME.GetUpperBound(0)
                        retCOMMANDS = ""

                        '2-P-Generates GEOMETRIC input data line
                        I_SupportGeo = SP(SP_I(i)).Index
                        I_type = SP(SP_I(i)).Type

                        J_supp = SP_I(i)
                        Select Case I_type

                            Case 0 'TIEBACK-------------------------------
                                ' Both branches call the same wire generator whatever UseWire
                                ' holds. EI carries the absolute support angle here.
                                If SP(J_supp).IsHelicalAnchor = False Then
                                    If Tiebacks(I_SupportGeo).UseWire = True Then
                                        EI = Math.Abs(SP(J_supp).Angle)
                                        GEN_CAL = PAR_GEN_WIRE_FromTieback(SP_NAME(i), wname, SP(J_supp), Tiebacks(I_SupportGeo), MRS(Tiebacks(I_SupportGeo).RebarMatIndex), SP_ADD(i), EI, MyU, MyI, retCOMMANDS, tempSpace1)
                                    Else
                                        'WFF
                                        EI = Math.Abs(SP(J_supp).Angle)
                                        If EI < 0 Then EI = Math.Abs(EI)
                                        GEN_CAL = PAR_GEN_WIRE_FromTieback(SP_NAME(i), wname, SP(J_supp), Tiebacks(I_SupportGeo), MRS(Tiebacks(I_SupportGeo).RebarMatIndex), SP_ADD(i), EI, MyU, MyI, retCOMMANDS, tempSpace1)
                                    End If
                                Else
                                    If HelicalAnchors(I_SupportGeo).MyTB.UseWire = True Then
                                        EI = Math.Abs(SP(J_supp).Angle)
                                        GEN_CAL = PAR_GEN_WIRE_FromHelical(SP_NAME(i), wname, SP(J_supp), HelicalAnchors(I_SupportGeo), MRS(HelicalAnchors(I_SupportGeo).MyTB.RebarMatIndex), SP_ADD(i), EI, MyU, MyI, retCOMMANDS, tempSpace1)
                                    Else
                                        'WFF
                                        EI = Math.Abs(SP(J_supp).Angle)
                                        If EI < 0 Then EI = Math.Abs(EI)
                                        GEN_CAL = PAR_GEN_WIRE_FromHelical(SP_NAME(i), wname, SP(J_supp), HelicalAnchors(I_SupportGeo), MRS(HelicalAnchors(I_SupportGeo).MyTB.RebarMatIndex), SP_ADD(i), EI, MyU, MyI, retCOMMANDS, tempSpace1)
                                    End If
                                End If


                            Case 1 'STRUT--------------------------------------------
                                ' Strut and slab angles below -90 are shifted up by 360. For
                                ' example, -120 becomes 240, while -90 and larger angles pass
                                ' unchanged.
                                EI = (SP(J_supp).Angle)
                                If SP(J_supp).Angle < -90 Then EI += 360

                                GEN_CAL = PAR_GEN_ELPL_FromStrut(SP_NAME(i), wname, SP(J_supp), Struts(I_SupportGeo), MSS(Struts(I_SupportGeo).SteelMatIndex), SP_ADD(i), EI, MyU, MyI, retCOMMANDS, tempSpace1)

                            Case 2 'RAKER.........................................

                                ' The raker generator takes no angle argument.
                                GEN_CAL = PAR_GEN_ELPL_FromRaker(SP_NAME(i), wname, SP(J_supp), Struts(I_SupportGeo), MSS(Struts(I_SupportGeo).SteelMatIndex), SP_ADD(i), MyU, MyI, retCOMMANDS, tempSpace1)

                            Case 3 'SLAB
                                EI = (SP(J_supp).Angle)
                                If SP(J_supp).Angle < -90 Then EI += 360
                                GEN_CAL = PAR_GEN_ELPL_FromSLAB(SP_NAME(i), wname, SP(J_supp), ModMain.Slabs(I_SupportGeo), MCS(Slabs(I_SupportGeo).ConcMatIndex), SP_ADD(i), EI, MyU, MyI, retCOMMANDS, tempSpace1)

                            Case 4
                                ' A fixed support uses the material name stiffMAT and leaves
                                ' retCOMMANDS empty.
                                GEN_CAL = PAR_GEN_WIRE_ForFixed(SP_NAME(i), wname, SP(J_supp), "stiffMAT", SP_ADD(i), MyU, MyI)

                            Case 5 'CEL TYPE
                                ' A CEL support without elasto-plastic behaviour becomes a spring.
                                ' Otherwise the generator receives all the material name lists.
                                If SP(J_supp).UseElastoPlastic = False Then
                                    GEN_CAL = PAR_GEN_CELA_fromSpring(SP_NAME(i), wname, SP(J_supp), MyI) ' ordinary spring
                                Else
                                    GEN_CAL = PAR_GEN_ELPL_FromSPRING(SP_NAME(i), wname, SP(J_supp), matST, SP_ADD(i), Estandard, MyU, MCS, MSS, MRS, MUS, tempSpace1)

                                End If
                        End Select
                        ' Any preliminary commands a generator returned through retCOMMANDS come
                        ' before its definition, and in this mode the definition is indented by
                        ' tempSpace1.
                        Cycle_SP_NAME = Cycle_SP_NAME & retCOMMANDS
                        Cycle_SP_NAME = Cycle_SP_NAME & tempSpace1 & GEN_CAL
                    Next i

                Case 1
                    'CASO HELICAL ANCHOR
                    For i = 0 To SP_NAME.GetUpperBound(0)
                        retCOMMANDS = ""
                        I_SupportGeo = SP(SP_I(i)).Index
                        I_type = SP(SP_I(i)).Type
                        J_supp = SP_I(i)
                        Select Case I_type

                            Case 0 'TIEBACK-------------------------------
                                'GENERATES GEOMETRIC INPUT WITH DEFAULT VALUES
                                ' A helical anchor takes its own section, as in S_TYPE 0.
                                If SP(J_supp).IsHelicalAnchor Then
                                    EI = Math.Abs(SP(J_supp).Angle)
                                    GEN_CAL = PAR_GEN_WIRE_FromHelical(SP_NAME(i), wname, SP(J_supp), HelicalAnchors(I_SupportGeo), MRS(HelicalAnchors(I_SupportGeo).MyTB.RebarMatIndex), SP_ADD(i), EI, MyU, MyI, retCOMMANDS, tempSpace1)
                                ElseIf Tiebacks(I_SupportGeo).UseWire = True Then
                                    EI = Math.Abs(SP(J_supp).Angle)
                                    GEN_CAL = PAR_GEN_WIRE_FromTieback(SP_NAME(i), wname, SP(J_supp), Tiebacks(I_SupportGeo), MRS(Tiebacks(I_SupportGeo).RebarMatIndex), SP_ADD(i), EI, MyU, MyI, retCOMMANDS, tempSpace1)
                                Else
                                    'WFF
                                    EI = Math.Abs(SP(J_supp).Angle)
                                    GEN_CAL = PAR_GEN_WIRE_FromTieback(SP_NAME(i), wname, SP(J_supp), Tiebacks(I_SupportGeo), MRS(Tiebacks(I_SupportGeo).RebarMatIndex), SP_ADD(i), EI, MyU, MyI, retCOMMANDS, tempSpace1)
                                End If

                            Case 1 'STRUT--------------------------------------------

                                EI = (SP(J_supp).Angle)
                                If SP(J_supp).Angle < -90 Then EI += 360
                                GEN_CAL = PAR_GEN_ELPL_FromStrut(SP_NAME(i), wname, SP(J_supp), Struts(I_SupportGeo), MSS(Struts(I_SupportGeo).SteelMatIndex), SP_ADD(i), EI, MyU, MyI, retCOMMANDS, tempSpace1)
                            Case 2 'RAKER.........................................

                                EI = (SP(J_supp).Angle)
                                If SP(J_supp).Angle < -90 Then EI += 360
                                GEN_CAL = PAR_GEN_ELPL_FromRaker(SP_NAME(i), wname, SP(J_supp), Struts(I_SupportGeo), MSS(Struts(I_SupportGeo).SteelMatIndex), SP_ADD(i), MyU, MyI, retCOMMANDS, tempSpace1)
                            Case 3 'SLAB
                                EI = (SP(J_supp).Angle)
                                If SP(J_supp).Angle < -90 Then EI += 360
                                GEN_CAL = PAR_GEN_ELPL_FromSLAB(SP_NAME(i), wname, SP(J_supp), Slabs(I_SupportGeo), MCS(Slabs(I_SupportGeo).ConcMatIndex), SP_ADD(i), EI, MyU, MyI, retCOMMANDS, tempSpace1)

                            Case 4

                                GEN_CAL = PAR_GEN_WIRE_ForFixed(SP_NAME(i), wname, SP(J_supp), "stiffMAT", SP_ADD(i), MyU, MyI)

                            Case 5
                                If SP(J_supp).UseElastoPlastic = False Then
                                    GEN_CAL = PAR_GEN_CELA_fromSpring(SP_NAME(i), wname, SP(J_supp), MyI) ' ordinary spring
                                Else
                                    GEN_CAL = PAR_GEN_ELPL_FromSPRING(SP_NAME(i), wname, SP(J_supp), matST, SP_ADD(i), Estandard, MyU, MCS, MSS, MRS, MUS, tempSpace1)
                                End If
                        End Select
                        Cycle_SP_NAME = Cycle_SP_NAME & retCOMMANDS
                        Cycle_SP_NAME = Cycle_SP_NAME & GEN_CAL
                    Next i
                Case -1 'As truss
                    For i = 0 To SP_NAME.GetUpperBound(0)
                        retCOMMANDS = ""
                        ' GEN_CAL is cleared on every pass, so rakers, fixed supports and CEL
                        ' supports add nothing in truss mode.
                        GEN_CAL = ""
                        I_SupportGeo = SP(SP_I(i)).Index
                        I_type = SP(SP_I(i)).Type
                        J_supp = SP_I(i)
                        Select Case I_type

                            Case 0 'TIEBACK-------------------------------
                                'CALCULATE AS TRUSS
                                GEN_CAL = PAR_GEN_TRUS_FromTieback(SP_NAME(i), SP(J_supp), Tiebacks(I_SupportGeo), MRS(Tiebacks(I_SupportGeo).RebarMatIndex), False, SP_ADD(i), MyU, MyI, retCOMMANDS, tempSpace1)

                            Case 1 'STRUT--------------------------------------------
                                'CALCULATE AS TRUSS
                                If SP(J_supp).AllowTension = False Then
                                    GEN_CAL = PAR_GEN_TRUS(SP_NAME(i), SP(J_supp), Struts(I_SupportGeo), MSS(Struts(I_SupportGeo).SteelMatIndex), True, SP_ADD(i), MyU, MyI, retCOMMANDS, tempSpace1)
                                Else
                                    GEN_CAL = PAR_GEN_TRUS(SP_NAME(i), SP(J_supp), Struts(I_SupportGeo), MSS(Struts(I_SupportGeo).SteelMatIndex), False, SP_ADD(i), MyU, MyI, retCOMMANDS, tempSpace1)
                                End If
                            Case 2 'RAKER.........................................

                            Case 3

                                ' A slab with zero Ixx is passed with NbodyBEAM True.
                                If Slabs(I_SupportGeo).Ixx = 0 Then NbodyBEAM = True Else NbodyBEAM = False
                                ' The stage loop stops at the smaller of the support's stage count
                                ' and the design section's stage count, so neither array is read
                                ' past its end.
                                Dim IndexforThisSlabVAlue As Integer = Math.Min(SP(J_supp).IsActive.GetUpperBound(0), _
                                                           DS.Stages.GetUpperBound(0))
                                If SP(J_supp).uBottom Is Nothing Then
                                    ' An unallocated uBottom is created with one element per
                                    ' IsActive stage before it is filled.
                                    ReDim SP(J_supp).uBottom(SP(J_supp).IsActive.GetUpperBound(0))
                                End If
                                For IX As Integer = 0 To IndexforThisSlabVAlue
                                    ' These values are stored on the support and later read by
                                    ' PAR_GenerateVariableFor_Slab, which writes wL minus uBottom.
                                    ' That slab line reflects them only if this mode has run
                                    ' first.
                                    SP(J_supp).uBottom(IX) = Slab_CalculateUbottom(IX, SP(J_supp), DS)
                                Next
                                GEN_CAL = PAR_GEN_SLAB(SP_NAME(i), SP(J_supp), _
                                                   Slabs(I_SupportGeo), SP_ADD(i), NbodyBEAM, MCS(Slabs(I_SupportGeo).ConcMatIndex), Concrete(Slabs(I_SupportGeo).ConcMatIndex).E, MyU, MyI, retCOMMANDS, tempSpace1)

                            Case 4
                            Case 5
                                'n.m. nothing
                        End Select
                        Cycle_SP_NAME = Cycle_SP_NAME & retCOMMANDS
                        Cycle_SP_NAME = Cycle_SP_NAME & GEN_CAL
                    Next i

            End Select
        Catch ex As Exception
            ' The caller shows the error; no partial support list is returned.
            Throw
        End Try
        ' The result is the concatenation of every support's commands and definition, in SP_NAME
        ' order.
        Return Cycle_SP_NAME
    End Function


End Module
