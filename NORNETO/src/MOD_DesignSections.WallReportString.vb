' Builds the multi-line text block that describes one retaining wall in a design-section report.
' The block has four parts joined in a fixed order: a header made of the wall name and DIV, a
' wall-type description, one or two lines of section and material properties, an optional
' support-method line, and an optional wall-friction line. Unit labels start from fixed defaults
' and are replaced by the ProjectInformation units when MyU is 2 or more. Windex chooses which
' stage list is read: Stages for the active side (0) or StagesR for the resisting side (1). The
' global flags EnableOnlyTrench and LangNumber also change the text.
Option Strict Off
Option Explicit On
Imports System.Math
Imports DEEPEX
Imports CBIOS4NET
Imports NORNETO.MODprojectInfo
Imports NORNETO.ModMain
Imports NORNETO.MOD_DesignSections

Partial Module MOD_DesignSections

    ''' <summary>
    ''' Returns the finished string and has no other output. MyN indexes the stage whose settings
    ''' are reported, and Windex picks which stage list is used. UseShortVersionB shortens the type
    ''' description for some wall types, but not for secant or tangent walls.
    ''' </summary>
    Function RETURN_WallString(ByRef MyWL As Wall, ByRef DIV As String, ByRef MyU As Integer, ByRef MyI As ProjectInformation, ByRef ShowSupportMethodB As Boolean, ByRef DS As DesignSection, ByRef MyN As Integer, ByRef Windex As Integer, ByRef UseShortVersionB As Boolean) As String
        'Windex=0 active side, Windex=1 resisting side
        Dim MyStr As String
        Dim retString As String
        Dim SxxU As String = "in3"
        Dim FyU As String = "ksi"
        Dim DU As String = "in"
        Dim SupportStr As String
        Dim UseTailorInchB As Boolean
        Dim ExtStr As String = ""

        ' The suffix choice reads the global DesignSections(0), not the DS argument, so every wall
        ' in a report gets the same label style. ExtStr is inserted after the Fy, Fc and Ft
        ' labels. For example, with ExtStr "'" the steel line reads "Fy'Beam = 36 ksi".
        If DesignSections(0).SizeStandard <> 1 Then UseTailorInchB = True
        If UseTailorInchB Then
            ExtStr = "k"
        Else
            ExtStr = "'"
        End If

        ' DU, the unit for pile diameter and wall thickness, is set only here. SxxU and FyU are
        ' set again by the same MyU test further down.
        If MyU >= 2 Then
            SxxU = MyI.UnitSxx 'uses proj. info units
            FyU = MyI.UnitFy
            DU = MyI.UnitD
        End If

        ' The header is the name, one space, then DIV. The type description is appended directly
        ' after it with no line break in between, so any separation has to come from DIV.
        retString = MyWL.Name & " " & DIV
        ' Wall type codes map to descriptions: 0 soldier pile, 1 sheet piling, 2 secant, 3
        ' tangent, 4 diaphragm or slurry panel, 5 SPTC, 6 custom, 7 gravity. Type 6 has no case in
        ' the properties Select below, so only its name is printed. A code outside 0 to 7 leaves
        ' MyStr as Nothing, which VB concatenates as an empty string.
        Select Case MyWL.WallType
            Case 0
                MyStr = "Soldier pile & timber lagging"
                If UseShortVersionB Then MyStr = "Soldier Pile-Lagging"

                ' In the short form the reinforced or plain text replaces the whole description
                ' instead of being appended to "Soldier Pile-Lagging".
                If MyWL.UseReinforcement Then
                    If Not UseShortVersionB Then
                        If Not MyWL.UsePlainConcrete Then
                            MyStr = MyStr & ": Reinforced concrete piles"
                        Else
                            MyStr = MyStr & ": Plain concrete piles, soil mix."
                        End If
                    Else
                        If Not MyWL.UsePlainConcrete Then
                            MyStr = "Reinf. Conc. Piles (lag.)"
                        Else
                            MyStr = "Plain Conc. Piles (soil mix)"
                        End If
                    End If
                End If

            Case 1
                MyStr = "Steel sheet piling"
                If UseShortVersionB Then MyStr = "Steel Sheets"
            Case 2
                MyStr = "Secant pile wall"
                If MyWL.UseReinforcement Then
                    If Not MyWL.UsePlainConcrete Then
                        MyStr = MyStr & ": Reinforced intesecting concrete piles (alternating)"
                    Else
                        MyStr = MyStr & ": Plain intesecting concrete piles, soil mix."
                    End If
                End If
            Case 3
                MyStr = "Tangent pile wall"
                If MyWL.UseReinforcement Then
                    If Not MyWL.UsePlainConcrete Then
                        MyStr = MyStr & ": Reinforced concrete piles"
                    Else
                        MyStr = MyStr & ": Plain concrete piles, soil mix."
                    End If
                End If
            Case 4 'slurry wall
                ' EnableOnlyTrench switches to trench output in three places: it selects this
                ' panel name, it reduces the properties line to the panel length, and it
                ' suppresses the support-method text.
                If Not EnableOnlyTrench Then
                    MyStr = "Diaphragm wall (US: slurry wall)"
                    If UseShortVersionB Then MyStr = "Diaphragm"
                Else
                    MyStr = "Slurry wall panel"
                End If
            Case 5
                MyStr = "Soldier pile and tremied concrete (SPTC) wall"
                If UseShortVersionB Then MyStr = "SPTC Wall"
            Case 6
                MyStr = "Custom"
            Case 7
                MyStr = "Gravity Retaining Wall"
                If UseShortVersionB Then MyStr = "Gravity"

        End Select

        'change variables to output in desired units
        SxxU = "in3"
        Dim LU As String = "ft"
        Dim gU As String = "kcf"
        FyU = "ksi"
        If MyU >= 2 Then
            SxxU = MyI.UnitSxx
            LU = MyI.UnitL
            FyU = MyI.UnitFy
            gU = MyI.UnitgMat
        End If

        ' The line break separates the type description from the properties. The properties text
        ' does not end with a line break, so the support section has to supply one.
        MyStr = MyStr & vbCrLf
        Dim SxxLabel As String = "Sxx= "
        ' The label for LangNumber 1 has no "= ", so the Sxx value follows the label directly.
        If LangNumber = 1 Then SxxLabel = "Wel"

        Select Case MyWL.WallType 'define wall type
            Case 0
                ' Unreinforced soldier piles report the steel beam designation, Sxx and spacing.
                ' Reinforced piles report the diameter, top bar count and bar name from
                ' Diaphragm(0). Plain concrete piles report FcTP as a percentage of Fc instead of
                ' rebar yield.
                If Not MyWL.UseReinforcement Then
                    MyStr = MyStr & "Pile: " & MyWL.Beam.DES & ", " & SxxLabel &
                        Math.Round(MyWL.Beam.Sxx, 2) & " " & SxxU & ", @" & Math.Round(MyWL.S, 2) & " " & LU & " O.C." & vbCrLf
                    MyStr = MyStr & "Fy" & ExtStr & "Beam = " & Math.Round(MyWL.FySteel, 2) & " " & FyU
                Else
                    If Not MyWL.UsePlainConcrete Then
                        ' Every value is rounded to 2 decimals. For example, S = 8.3333 with LU
                        ' "ft" prints "@8.33 ft O.C.".
                        MyStr = MyStr & "Pile Diam: " & Math.Round(MyWL.Diaphragm(0).D, 2) & " " & DU &
                          ", " & Math.Round(MyWL.Diaphragm(0).NRtop(0), 2) & " Rebars " & MyWL.Diaphragm(0).RTop(0).Name & ", @" & Math.Round(MyWL.S, 2) & " " & LU & " O.C." & vbCrLf
                        ' Fc is joined to FyU with no space. With Fc = 4.0, ExtStr "'" and FyU
                        ' "ksi", the output ends "Fc'= 4ksi".
                        MyStr = MyStr & "Fy" & ExtStr & "Rebars = " & Math.Round(MyWL.FyRebar, 2) & " " & FyU & ", Fc" & ExtStr & "= " & Math.Round(MyWL.Fc, 2) & FyU

                    Else
                        MyStr = MyStr & "Pile Diam: " & Math.Round(MyWL.Diaphragm(0).D, 2) & " " & DU &
                          ", @" & Math.Round(MyWL.S, 2) & " " & LU & " O.C." & vbCrLf
                        MyStr = MyStr & "Ft" & ExtStr & " = " & Math.Round(MyWL.FcTP, 2) & "% of Fc" & ExtStr & "' , Fc" & ExtStr & "= " & Math.Round(MyWL.Fc, 2) & FyU

                    End If

                End If

            Case 1
                ' Sheet section modulus is per unit wall length, so its unit is SxxU/LU, for
                ' example "in3/ft".
                MyStr = MyStr & "DES: " & MyWL.Sheet.Designation & ", " & SxxLabel &
                                        Math.Round(MyWL.Sheet.Sxx, 2) & " " & SxxU & "/" & LU & vbCrLf
                MyStr = MyStr & "Fy" & ExtStr & "Sheet = " & Math.Round(MyWL.FySteel, 2) & " " & FyU
            Case 2
                If Not MyWL.UseReinforcement Then
                    MyStr = MyStr & "Pile: " & MyWL.Beam.DES & ", " & SxxLabel &
                      Math.Round(MyWL.Beam.Sxx, 2) & " " & SxxU & ", @" & Math.Round(MyWL.S, 2) & " " & LU & " O.C." & vbCrLf
                    MyStr = MyStr & "Fy" & ExtStr & "Beam = " & Math.Round(MyWL.FySteel, 2) & " " & FyU & ", Fc" & ExtStr & "= " & Math.Round(MyWL.Fc, 2) & FyU

                Else
                    If Not MyWL.UsePlainConcrete Then
                        MyStr = MyStr & "Pile Diam: " & Math.Round(MyWL.Diaphragm(0).D, 2) & " " & DU &
                        ", " & Math.Round(MyWL.Diaphragm(0).NRtop(0), 2) & " Rebars " & MyWL.Diaphragm(0).RTop(0).Name & ", @" & Math.Round(MyWL.S, 2) & " " & LU & " O.C." & vbCrLf

                        MyStr = MyStr & "Fy" & ExtStr & "Rebars = " & Math.Round(MyWL.FyRebar, 2) & " " & FyU & ", Fc" & ExtStr & "= " & Math.Round(MyWL.Fc, 2) & FyU

                    Else
                        MyStr = MyStr & "Pile Diam: " & Math.Round(MyWL.Diaphragm(0).D, 2) & " " & DU &
                          ", @" & Math.Round(MyWL.S, 2) & " " & LU & " O.C." & vbCrLf

                        MyStr = MyStr & "Ft" & ExtStr & " = " & Math.Round(MyWL.FcTP, 2) & "% of Fc" & ExtStr & "' , Fc" & ExtStr & "'= " & Math.Round(MyWL.Fc, 2) & FyU

                    End If

                End If

            Case 3
                If Not MyWL.UseReinforcement Then
                    MyStr = MyStr & "Pile: " & MyWL.Beam.DES & ", " & SxxLabel &
                      Math.Round(MyWL.Beam.Sxx, 2) & " " & SxxU & ", @" & Math.Round(MyWL.S, 2) & " " & LU & " O.C." & vbCrLf
                    MyStr = MyStr & "Fy" & ExtStr & "Beam = " & Math.Round(MyWL.FySteel, 2) & " " & FyU & ", Fc" & ExtStr & "'= " & Math.Round(MyWL.Fc, 2) & FyU
                Else
                    If Not MyWL.UsePlainConcrete Then
                        MyStr = MyStr & "Pile Diam: " & Math.Round(MyWL.Diaphragm(0).D, 2) & " " & DU &
                        ", " & Math.Round(MyWL.Diaphragm(0).NRtop(0), 2) & " Rebars " & MyWL.Diaphragm(0).RTop(0).Name & ", @" & Math.Round(MyWL.S, 2) & " " & LU & " O.C." & vbCrLf

                        MyStr = MyStr & "Fy" & ExtStr & "Rebars = " & Math.Round(MyWL.FyRebar, 2) & " " & FyU & ", Fc" & ExtStr & "= " & Math.Round(MyWL.Fc, 2) & FyU

                    Else
                        MyStr = MyStr & "Pile Diam: " & Math.Round(MyWL.Diaphragm(0).D, 2) & " " & DU &
                          ", @" & Math.Round(MyWL.S, 2) & " " & LU & " O.C." & vbCrLf

                        MyStr = MyStr & "Ft" & ExtStr & " = " & Math.Round(MyWL.FcTP, 2) & "% of Fc" & ExtStr & "' , Fc" & ExtStr & "= " & Math.Round(MyWL.Fc, 2) & FyU

                    End If

                End If

            Case 4 'diaphragm wall
                If Not EnableOnlyTrench Then
                    If Not UseShortVersionB Then
                        ' The wall thickness is printed from Diaphragm(0).D. Top bars are labelled
                        ' L and bottom bars R, followed by "/" and the spacing S, giving bars per
                        ' S length. The short form drops the word "Rebars" from the L and R
                        ' labels.
                        MyStr = MyStr & "Thick: " & Math.Round(MyWL.Diaphragm(0).D, 2) & " " & DU &
                      ", " & Math.Round(MyWL.Diaphragm(0).NRtop(0), 2) & " L-Rebars " & MyWL.Diaphragm(0).RTop(0).Name & ", " & Math.Round(MyWL.Diaphragm(0).NRbot(0), 2) & " R-Rebars " & MyWL.Diaphragm(0).RBot(0).Name & "/" & Math.Round(MyWL.S, 2) & " " & LU & vbCrLf
                        MyStr = MyStr & "Fy" & ExtStr & "Rebars = " & Math.Round(MyWL.FyRebar, 2) & " " & FyU & ", Fc" & ExtStr & "= " & Math.Round(MyWL.Fc, 2) & FyU
                    Else
                        MyStr = MyStr & "Thick: " & Math.Round(MyWL.Diaphragm(0).D, 2) & " " & DU &
                        ", " & Math.Round(MyWL.Diaphragm(0).NRtop(0), 2) & " L-" & MyWL.Diaphragm(0).RTop(0).Name & ", " & Math.Round(MyWL.Diaphragm(0).NRbot(0), 2) & " R-" & MyWL.Diaphragm(0).RBot(0).Name & "/" & Math.Round(MyWL.S, 2) & " " & LU & vbCrLf
                        MyStr = MyStr & "Fy" & ExtStr & "Rebars = " & Math.Round(MyWL.FyRebar, 2) & " " & FyU & ", Fc" & ExtStr & "= " & Math.Round(MyWL.Fc, 2) & FyU
                    End If


                Else
                    ' In trench mode only the panel length L is reported; no reinforcement or
                    ' strength values are shown.
                    MyStr = MyStr & "Panel length L= " & Math.Round(MyWL.L, 2) & " " & LU

                End If

            Case 5 'SPTC
                MyStr = MyStr & "Pile: " & MyWL.Beam.DES & ", " & SxxLabel &
                                    Math.Round(MyWL.Beam.Sxx, 2) & " " & SxxU & ", @" & Math.Round(MyWL.S, 2) & " " & LU & " O.C." & vbCrLf
                MyStr = MyStr & "Fy" & ExtStr & "Beam = " & Math.Round(MyWL.FySteel, 2) & " " & FyU & ", Fc" & ExtStr & "= " & Math.Round(MyWL.Fc, 2) & FyU
            Case 7 'gravity 
                ' Concrete density is rounded to 3 decimals, for example 0.15 kcf, unlike the 2
                ' decimals used for the other values.
                MyStr = MyStr & "Concrete density: " & Math.Round(MyWL.gConc, 3) & " " & gU & ", Fy" & ExtStr & "Rebars = " & Math.Round(MyWL.FyRebar, 2) & " " & FyU & ", Fc" & ExtStr & "'= " & Math.Round(MyWL.Fc, 2) & FyU

        End Select

        Dim MySup() As Integer
        Dim NsupPR As Integer
        ' Support text is built only outside trench mode, when ShowSupportMethodB is set and stage
        ' 0 uses the conventional method. The stage-0 check applies whatever MyN and Windex are.
        ' In every other case SupportStr is a single line break.
        If EnableOnlyTrench Then
        ElseIf ShowSupportMethodB And DS.Stages(0).UseConventional Then 'only show beam analysis if using conventional method


            ' An exception thrown while finding active supports is turned into -1, so the wall is
            ' then reported as a cantilever rather than the error being passed up.
            Try
                NsupPR = GetActiveSupportsOnWall(Windex, MyN, DS.Supports, MySup)
            Catch ex As Exception
                NsupPR = -1
            End Try

            ' Only a negative count means cantilever. A count of 0 or more prints "Supports:".
            If NsupPR < 0 Then 'no support, cantilever wall
                SupportStr = "Cantilever: "
                ' The prefix already ends in a space, so the result is "Cantilever:  Free earth"
                ' with two spaces. A Windex other than 0 or 1 leaves "Cantilever: " with no line
                ' break.
                If Windex = 0 Then
                    If DS.Stages(MyN).FreeEarth Then
                        SupportStr = SupportStr & " Free earth" & vbCrLf
                    Else
                        SupportStr = SupportStr & " Fixed earth" & vbCrLf
                    End If
                ElseIf Windex = 1 Then
                    If DS.StagesR(MyN).FreeEarth Then
                        SupportStr = SupportStr & " Free earth" & vbCrLf
                    Else
                        SupportStr = SupportStr & " Fixed earth" & vbCrLf
                    End If

                End If

            Else
                SupportStr = "Supports: "
                If Windex = 0 Then
                    ' Two stage flags give four labels. Multi_DistributeF off gives "Beam
                    ' analysis", or "Simple span beam analysis" with UseSimpleSpanMoments on.
                    ' Multi_DistributeF on gives "Tributary", or "Simple span beam - Tributary"
                    ' with UseSimpleSpanMoments on.
                    If Not DS.Stages(MyN).Multi_DistributeF Then
                        If Not DS.Stages(MyN).UseSimpleSpanMoments Then
                            SupportStr = SupportStr & "Beam analysis" & vbCrLf
                        Else
                            SupportStr = SupportStr & "Simple span beam analysis" & vbCrLf
                        End If
                    Else
                        If Not DS.Stages(MyN).UseSimpleSpanMoments Then
                            SupportStr = SupportStr & "Tributary" & vbCrLf
                        Else
                            SupportStr = SupportStr & "Simple span beam - Tributary" & vbCrLf
                        End If
                    End If


                ElseIf Windex = 1 Then
                    ' This branch repeats the active-side logic, but reads the resisting-side
                    ' stage list StagesR at the same index MyN.
                    If Not DS.StagesR(MyN).Multi_DistributeF Then
                        If Not DS.StagesR(MyN).UseSimpleSpanMoments Then
                            SupportStr = SupportStr & "Beam analysis" & vbCrLf
                        Else
                            SupportStr = SupportStr & "Simple span beam analysis" & vbCrLf
                        End If
                    Else
                        If Not DS.StagesR(MyN).UseSimpleSpanMoments Then
                            SupportStr = SupportStr & "Tributary" & vbCrLf
                        Else
                            SupportStr = SupportStr & "Simple span beam - Tributary" & vbCrLf
                        End If
                    End If
                End If


            End If
            ' The leading line break ends the properties line, which has no trailing break, so the
            ' support text starts on its own line.
            SupportStr = vbCrLf & SupportStr
        Else
            SupportStr = vbCrLf
        End If

        'wall friction

        Dim FADStr As String 'friction angle string

        'output friction angle if using FRP or FRA
        Dim UseFADB As Boolean = False
        ' The friction line is shown only when the selected side's stage at MyN uses UseWallFRP or
        ' UseWallFRA. Otherwise FADStr stays Nothing and adds nothing to the result.
        If Windex = 0 Then
            If DS.Stages(MyN).UseWallFRP Or DS.Stages(MyN).UseWallFRA Then UseFADB = True
        ElseIf Windex = 1 Then
            If DS.StagesR(MyN).UseWallFRP Or DS.StagesR(MyN).UseWallFRA Then UseFADB = True
        End If


        If UseFADB Then
            ' DFrictionType 1 prints DFRP as a percentage, for example 66.6667 becomes "Wall d=
            ' 66.667% FR". Type 2 prints DFR in degrees. A type outside 0 to 2 leaves FADStr
            ' empty.
            Select Case MyWL.DFrictionType
                Case 0 'not wall friction
                    FADStr = "Wall d= 0deg" & vbCrLf
                Case 1 '% of passive FR
                    FADStr = "Wall d= " & Math.Round(MyWL.DFRP, 3) & "% FR" & vbCrLf
                Case 2 'deg
                    FADStr = "Wall d= " & Math.Round(MyWL.DFR, 3) & "deg" & vbCrLf
            End Select
        End If

        ' The parts are joined in the order header, type and properties, support text, friction
        ' line. Only the support and friction parts can end with a line break.
        RETURN_WallString = retString & MyStr & SupportStr & FADStr


    End Function


End Module
