' Validation and repair routines check a design section before analysis and the thrust (earth
' pressure) options that are saved with a project. Each Examine routine inspects one part of the
' section, such as supports, water, surface points, surcharges, wale beams or wall depth. It
' corrects what it can in place and returns or appends text messages for the diagnostics report.
' The thrust options are module-level globals: StringToThrustOptions and ThrustOptionsToString
' read and write them in the same field order, and ThrustMode_ApplySettingsToDS turns them into
' per-stage wall friction and passive method flags.
Option Strict Off
Option Explicit On

Imports NORNETO.ModMain
Imports NORNETO.MOD_Color
Imports NORNETO.ModProgram
Imports NORNETO.MOD_SoilCodes
Imports NORNETO.Mod_PostLicence
Imports NORNETO.Mod_Graphics
Imports System.Math
Imports System.Runtime.InteropServices
Partial Module MOD_DesignSections

    ''' <summary>
    ''' Checks the sign of each prestress against the support type and allows prestress on only one
    ''' stage. tempECHO gathers the messages, and SP is changed in place.
    ''' </summary>
    Public Sub ExamineSupportPrestress(ByRef SP As Support, ByRef iSP As Int32, ByRef tempECHO As String)
        Dim i As Int32
        Dim MySP As Int32
        Dim MyPr As Int32
        'count active and prestressed stages (install and post-install)
        MySP = SP.Prestress.GetUpperBound(0)
        ' MyPrA starts at -1, so after the loop it is one less than the number of active
        ' prestressed stages; a value above zero means two or more.
        MyPr = -1
        Dim MyPrA As Int32 = -1

        For i = 0 To MySP
            If SP.IsActive(i) = True Then
                MyPr = MyPr + 1
                If SP.IsPrestressed(i) = True Then
                    MyPrA = MyPrA + 1

                    '*******************************
                    'test or correct sign
                    Select Case SP.Type
                        Case 0 'tieback
                            If SP.Prestress(i) < 0 Then
                                tempECHO = tempECHO & "Support " & iSP & " is a tieback but is prestressed with compression " & SP.Prestress(i) & ". Prestress reset to tension (+value)." & ControlChars.NewLine
                                SP.Prestress(i) = Abs(SP.Prestress(i))
                            End If
                        Case 1 'strut
                            If SP.Prestress(i) > 0 Then
                                tempECHO = tempECHO & "Support " & iSP & " is a strut but is prestressed with tension " & SP.Prestress(i) & ". Prestress reset to compression (-value)." & ControlChars.NewLine
                                SP.Prestress(i) = -SP.Prestress(i)
                            End If
                    End Select
                End If
            End If
        Next i

        ' The reset loop clears IsPrestressed on every stage after each active stage. The stored
        ' prestress values are kept and only their flags change.
        If MyPrA > 0 Then
            tempECHO = tempECHO & "Support " & iSP & " is prestressed on more than one stages (after initial installation). Prestress reset to installation stage only" & ControlChars.NewLine
            For i = 0 To MySP
                If SP.IsActive(i) = True Then
                    If i + 1 <= MySP Then
                        For j = i + 1 To MySP
                            SP.IsPrestressed(j) = False
                        Next
                    End If
                End If
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Reports custom water pressure envelopes that have zero pressure above the water table on any
    ''' stage. The left wall is checked on both sides and the right wall only when it is used. It
    ''' adds warnings and makes no changes.
    ''' </summary>
    Public Sub ExamineCustomWaterIntegrity(ByRef DS As DesignSection, ByRef tempECHO As String)
        On Error Resume Next
        Dim Answer As Boolean
        Dim UseMessage As Boolean
        Dim ELs As Double
        'exit if no springs included, noWater applied if analysis is V.FOS or Passive only
        If DS.Stages(0).UseSprings = False Then Exit Sub

        For i = 0 To DS.Stages.GetUpperBound(0)

            ' Mode 4 is the custom surface pressure mode. The left-side envelope is tested against
            ' Z and the right-side envelope against Zexc.
            If DS.Water(0).Mode(i) = 4 Then 'custom surface pressure exists


                ELs = DS.Water(0).Z(i) 'get water elevation 
                Answer = ExamineCustomWaterInt(DS.Stages(i).UPRESSL, ELs)
                If Answer = True Then
                    UseMessage = True
                    tempECHO = tempECHO & "* WARNING: Custom water pressure (left wall, left side) on stage " & i & ", zero user pressure applied above water table. THIS INCREASES VERTICAL STRESS IN NL ANALYSIS." & vbCrLf
                End If

                ELs = DS.Water(0).Zexc(i) 'get water elevation 
                Answer = ExamineCustomWaterInt(DS.Stages(i).UPRESSR, ELs)
                If Answer = True Then
                    UseMessage = True
                    tempECHO = tempECHO & "* WARNING: Custom water pressure (left wall, right side) on stage " & i & ", zero user pressure applied above water table. THIS INCREASES VERTICAL STRESS IN NL ANALYSIS." & vbCrLf
                End If


            End If
        Next i


        If DS.UseRightWall = True Then
            For i = 0 To DS.Stages.GetUpperBound(0)

                ' The right wall uses its own water record, Water(1), with the StagesR envelopes.
                If DS.Water(1).Mode(i) = 4 Then 'custom surface pressure exists


                    ELs = DS.Water(1).Z(i) 'get water elevation 
                    Answer = ExamineCustomWaterInt(DS.StagesR(i).UPRESSL, ELs)
                    If Answer = True Then
                        UseMessage = True
                        tempECHO = tempECHO & "* WARNING: Custom water pressure (right wall, left side) on stage " & i & ", zero user pressure applied above water table. THIS INCREASES VERTICAL STRESS IN NL ANALYSIS." & vbCrLf
                    End If

                    ELs = DS.Water(1).Zexc(i) 'get water elevation 
                    Answer = ExamineCustomWaterInt(DS.StagesR(i).UPRESSR, ELs)
                    If Answer = True Then
                        UseMessage = True
                        tempECHO = tempECHO & "* WARNING: Custom water pressure (right wall, right side) on stage " & i & ", zero user pressure applied above water table. THIS INCREASES VERTICAL STRESS IN NL ANALYSIS." & vbCrLf
                    End If


                End If
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Returns True as soon as a point lies strictly above EL1 with exactly zero pressure. For
    ''' example, Y = {10, 5, 0}, P = {0, 20, 50} and EL1 = 8 give True at point 0. A zero at Y = 8
    ''' itself would not count.
    ''' </summary>
    Public Function ExamineCustomWaterInt(ByRef P As CustomPressureEnvelope, ByRef EL1 As Double) As Boolean
        Dim Answer As Boolean = False

        Dim j As Int32
        For j = 0 To P.Y.GetUpperBound(0)

            'find the first point above EL1 with zero pressure and abort search
            If P.Y(j) > EL1 And P.P(j) = 0 Then
                Answer = True
                Exit For
            End If
        Next j

        ExamineCustomWaterInt = Answer
    End Function

    ''' <summary>
    ''' Turns off custom water surfaces that have no points, then copies the left-wall surfaces to
    ''' the second wall. Nothing is assigned to the return value, so callers read only tempECHO.
    ''' </summary>
    Public Function ExamineCustomSurfaceWaterSettings(ByRef DS As DesignSection, ByRef tempECHO As String)
        On Error Resume Next

        Dim i As Int32


        For i = 0 To DS.Stages.GetUpperBound(0)

            ' A custom surface marked as used but with PT = Nothing goes back to a horizontal
            ' water table. The second wall's flag and points are cleared for the same stage.
            If DS.Water(0).UseCustomSurface(i) = True Then 'we are using custom surface on left wall

                If DS.Water(0).CustomSurface(i).PT Is Nothing Then 'does not have surface data
                    tempECHO = tempECHO & "* Horizontal water surface reset from custom surface because surface had no data points for stage " & i & ControlChars.NewLine
                    DS.Water(0).UseCustomSurface(i) = False
                    If DS.UseRightWall Then 'reset also right wall custom surface setting
                        DS.Water(1).UseCustomSurface(i) = False
                        DS.Water(1).CustomSurface(i).PT = Nothing
                    End If
                End If
            End If

        Next i
        'copies left to right wall custom surface line for water table
        Call CopyWaterCustomSurfacesFor2ndWall(DS)


    End Function


    ''' <summary>
    ''' Returns True when the section uses any feature that is blocked in the limited version. The
    ''' reasons go into tempECHO, headed by a summary line. Without a restriction the result stays
    ''' False.
    ''' </summary>
    Public Function ExamineLimitedVersion(ByRef DS As DesignSection, ByRef tempECHO As String) As Boolean
        Dim tempLimited As Int32 = 0

        ' An upper bound above 0 means more than one wall.
        If DS.MyWall.GetUpperBound(0) > 0 Then
            tempECHO = "Limited version cannot have two walls" & ControlChars.NewLine
            tempLimited = tempLimited + 1
        End If

        If DS.WallElements IsNot Nothing Then
            tempECHO = tempECHO & "Limited version cannot use wall elements" & ControlChars.NewLine
            tempLimited = tempLimited + 1
        End If


        ' The one-support limit applies only to non-linear (spring) analysis, and only when
        ' supports exist.
        If DS.Stages(0).UseSprings = True And DS.Supports Is Nothing = False Then
            If DS.Supports.GetUpperBound(0) > 0 Then
                tempECHO = tempECHO & "Limited version, for non-linear analysis the maximum number of supports is 1." & ControlChars.NewLine
                tempLimited = tempLimited + 1
            End If
        End If

        If DS.UseCustomLineMode = True Then
            tempECHO = tempECHO & "Limited version cannot include non horizontal soil layers" & ControlChars.NewLine
            tempLimited = tempLimited + 1
            ' Of these checks, only the non-horizontal layer mode is also switched off here. The
            ' others are just reported.
            DS.UseCustomLineMode = False
        End If

        ' The summary line is placed in front of the reasons listed so far.
        If tempLimited > 0 Then
            tempECHO = "Analysis cannot be performed because features are not enabled." & vbCrLf & tempECHO
            ExamineLimitedVersion = True
        End If

    End Function

    ''' <summary>
    ''' Removes wale beams whose support index is beyond the support list, then passes support
    ''' coordinates to each beam. It returns the messages, or Nothing when there are none.
    ''' </summary>
    Public Function ExamineWalerBeams(ByRef DS As DesignSection) As String
        Dim i As Int32
        Dim MySupMax As Int32
        Dim MyWBeams As Int32
        Dim tempECHO As String

        If DS.WaleBeams Is Nothing Then Exit Function

        If DS.Supports Is Nothing Then
            ' With no supports, MySupMax = -1, so any beam with a support index of 0 or more is
            ' removed.
            MySupMax = -1
        Else
            MySupMax = DS.Supports.GetUpperBound(0)
        End If
        'first check walebeams using supports that no longer exist
        Try
            MyWBeams = DS.WaleBeams.GetUpperBound(0)
            ' The loop runs backwards so deleting beam i does not shift beams that have not yet
            ' been checked.
            For i = MyWBeams To 0 Step -1
                If DS.WaleBeams(i).Supportindex > MySupMax Then
                    tempECHO = tempECHO & "* Wale beam " & i & " removed because it was using a support that does not exist." & ControlChars.NewLine
                    DeleteWaleBeam(DS.WaleBeams, i, False, DS)
                End If
            Next i

            'now correct many inactive wale beams all at once
            For i = 0 To MyWBeams
                DS.WaleBeams(i).PassSupportCoordinates(DS, 0, WaleSections, i)
            Next i

        Catch ex As Exception

        End Try
        If tempECHO <> "" Then ExamineWalerBeams = tempECHO
    End Function


    ''' <summary>
    ''' Runs the same-X surface check on every left-wall stage and, when used, on every right-wall
    ''' stage. It joins the messages; right-wall messages carry the same stage numbers.
    ''' </summary>
    Public Function ExamineSameXpointsStage(ByRef DS As DesignSection) As String
        'checks if there is a surface point in left/right side that coinsides/overlaps with the wall points
        '(same x-coordinates), removes those points

        Dim tmpv As String
        Dim tmpFinal As String = ""
        Dim iSt As Int32

        For iSt = 0 To DS.Stages.GetUpperBound(0)
            tmpv = ""
            'check left side
            tmpv = ExamineSameXPointsInSurfaceNextToWall(DS.Stages(iSt), iSt)
            tmpFinal = tmpFinal & tmpv
        Next iSt
        ''now for right wall
        If DS.UseRightWall Then
            For iSt = 0 To DS.StagesR.GetUpperBound(0)
                tmpv = ""
                'check left side
                tmpv = ExamineSameXPointsInSurfaceNextToWall(DS.StagesR(iSt), iSt)
                tmpFinal = tmpFinal & tmpv
            Next iSt
        End If
        ExamineSameXpointsStage = tmpFinal
    End Function

    ''' <summary>
    ''' Removes surface points that share the X of the surface point at the wall. On the left side
    ''' that is the last point of SurfaceL, and on the right side the first point of SurfaceR. It
    ''' returns the messages.
    ''' </summary>
    Public Function ExamineSameXPointsInSurfaceNextToWall(ByRef ST As Stage, ByRef MyN As Int32) As String
        Dim tstr As String
        Dim endN As Int32
        Dim i As Int32



        '--------------------------------------
        '1st check left side
Restart:
        endN = ST.SurfaceL.GetUpperBound(0)
        'go one by one to detect and remove any duplicate x point
        For i = 1 To endN - 1
            If ST.SurfaceL(endN).X = ST.SurfaceL(i).X Then
                tstr = tstr & "Point " & i & " on left side, stage " & MyN & " has same X= " & ST.SurfaceL(endN).X & " as point at wall, this is not permitted. Point removed." & ControlChars.NewLine
                Erase_SurfacePoint(ST, i, True)
                GoTo Restart
            End If
        Next i

        '-------------------------------------------
        '2nd check right side of wall
Restart1:
        endN = ST.SurfaceR.GetUpperBound(0)
        'go one by one to detect and remove any duplicate x point
        For i = 1 To endN - 1
            ' On the right side the wall point is index 0. The loop also stops before the last
            ' index, so the outermost right point is not compared.
            If ST.SurfaceR(0).X = ST.SurfaceR(i).X Then
                tstr = tstr & "Point " & i & " on right side, stage " & MyN & " has same X= " & ST.SurfaceR(0).X & "as point at wall, this is not permitted. Point removed." & ControlChars.NewLine
                Erase_SurfacePoint(ST, i, False) 'False means right side
                GoTo Restart1
            End If
        Next i

        ExamineSameXPointsInSurfaceNextToWall = tstr
    End Function

    ''' <summary>
    ''' Clears the slave flag on any support whose wall has no slave wall element. It returns the
    ''' messages, or Nothing when none arise.
    ''' </summary>
    Public Function ExamineSlaveElementSettings(ByRef DS As DesignSection) As String
        Dim i As Int32
        Dim tempECHO As String
        ' Indexed by WallIndex: 0 is the left wall and 1 the right wall.
        Dim WallHasElement(1) As Boolean 'checks which wall has slave wall element (right or left

        ' Without supports there is nothing to check, so control goes straight to the result.
        If DS.Supports Is Nothing Then GoTo A000
        If DS.WallElements IsNot Nothing Then
            'first check which wall has a slave element
            For i = 0 To DS.WallElements.GetUpperBound(0)
                If DS.WallElements(i).IsSlave Then WallHasElement(DS.WallElements(i).WallIndex) = True
            Next i
        End If

        'now check for slave supports
        For i = 0 To DS.Supports.GetUpperBound(0)
            If DS.Supports(i).IsSlave Then
                If WallHasElement(DS.Supports(i).WallIndex) = False Then 'there is no slave wall
                    If DS.Supports(i).WallIndex = 0 Then tempECHO = tempECHO & "* Support " & i & " is slave, but no slave wall element exists on left wall. Slave option unselected" & ControlChars.NewLine
                    If DS.Supports(i).WallIndex = 1 Then tempECHO = tempECHO & "* Support " & i & " is slave, but no slave wall element exists on right wall. Slave option unselected" & ControlChars.NewLine
                    DS.Supports(i).IsSlave = False
                End If
            End If
        Next i
A000:
        If tempECHO <> "" Then ExamineSlaveElementSettings = tempECHO
    End Function

    ''' <summary>
    ''' Repairs surface surcharges whose X points have zero or reversed width. It returns the
    ''' messages; only surcharges marked IsSurface are examined.
    ''' </summary>
    Public Function ExamineSurcharges(ByRef DS As DesignSection) As String
        Dim i As Int32
        Dim tempECHO As String
        Dim sqWidth As Double
        Dim LEWall1 As Double
        Dim LEEX As Double
        Dim LERWall2 As Double
        Dim LERX As Double

        If DS.Surcharges Is Nothing Then Exit Function

        LEWall1 = DS.MyWall(0).X
        ' LEEX is the first right-side surface point of the first wall, and LERX the same for the
        ' second wall. These bound the area between the walls.
        LEEX = DS.Stages(0).SurfaceR(0).X
        If DS.UseRightWall = True Then
            LERWall2 = DS.MyWall(1).X
            LERX = DS.StagesR(0).SurfaceR(0).X
        End If
        For i = 0 To DS.Surcharges.GetUpperBound(0)

            If DS.Surcharges(i).IsSurface = True Then

                sqWidth = DS.Surcharges(i).X(1) - DS.Surcharges(i).X(0)
                If sqWidth = 0 Then
                    ' A zero-width load at or left of the first wall (compared at 4 decimals) is
                    ' widened to the left. For example, X = {-3, -3} with the wall at 0 becomes
                    ' {-4, -3}.
                    If Round(DS.Surcharges(i).X(1), 4) <= Round(LEWall1, 4) Then
                        'the left point should be moved on the left
                        DS.Surcharges(i).X(0) = DS.Surcharges(i).X(1) - 1
                        tempECHO = tempECHO & "*Surface surcharge " & i & " on left side had zero width. Issue fixed left point moved by -1, please verify." & ControlChars.NewLine
                    ElseIf DS.UseRightWall = False Then
                        'the second point should be moved on the right side of surcharge
                        tempECHO = tempECHO & "*Surface surcharge " & i & " on right side had zero width. Issue fixed right point moved by +1, please verify." & ControlChars.NewLine
                        DS.Surcharges(i).X(1) = DS.Surcharges(i).X(0) + 1
                    Else
                        'check if the surcharge is on the right side of the 2nd wall
                        If Round(DS.Surcharges(i).X(0), 4) >= Round(LERX, 4) Then
                            'the second point should be moved on the right side of surcharge
                            tempECHO = tempECHO & "*Surface surcharge " & i & " on right side of 2nd wall had zero width. Issue fixed right point moved by +1, please verify." & ControlChars.NewLine
                            DS.Surcharges(i).X(1) = DS.Surcharges(i).X(0) + 1
                        Else 'the surcharge is between the two walls
                            ' A load between the walls is widened by 0.5 on each side and then
                            ' clamped between LEEX and the second wall's X. For example, X = 5
                            ' with LEEX = 2 and the second wall at 10 gives {4.5, 5.5}.
                            DS.Surcharges(i).X(0) -= 0.5
                            DS.Surcharges(i).X(1) += 0.5
                            DS.Surcharges(i).X(0) = Max(DS.Surcharges(i).X(0), LEEX)
                            DS.Surcharges(i).X(1) = Min(DS.Surcharges(i).X(1), LERWall2)
                            'the second point should be moved on the right side of surcharge
                            tempECHO = tempECHO & "*Surface surcharge " & i & " in center had zero width. Issue fixed points moved by -0.5 and +0.5, please verify." & ControlChars.NewLine

                        End If
                    End If
                ElseIf sqWidth < 0 Then 'update Sept 2013 (v9.4.1)

                    ' For reversed points, the X coordinates are swapped along with the start and
                    ' end intensities for every stage. This keeps each intensity attached to its
                    ' point.
                    SwapValues(DS.Surcharges(i).X(1), DS.Surcharges(i).X(0))
                    For j = 0 To DS.Surcharges(i).IsActive.GetUpperBound(0)
                        SwapValues(DS.Surcharges(i).qX(1, j), DS.Surcharges(i).qX(0, j))
                        SwapValues(DS.Surcharges(i).qZ(1, j), DS.Surcharges(i).qZ(0, j))
                    Next
                    tempECHO = tempECHO & "*Surface surcharge " & i & " coordinate points reversed. Issue fixed." & ControlChars.NewLine
                End If


            End If
        Next i
        Return tempECHO
    End Function

    ''' <summary>
    ''' In non-linear analysis, stage 0 needs the two surface points beside each wall at one
    ''' elevation. When they differ, a message box asks which side to keep.
    ''' </summary>
    Public Function ExamineDSnlSameSurfaceZeroStage(ByRef DS As DesignSection) As String
        If DS.Stages(0).UseSprings = False Then Exit Function
        Dim tempECHO As String
        Dim MyMb As String
        Dim Ans As Int32

        With DS.Stages(0)
            Dim ipL As Int32 = .SurfaceL.GetUpperBound(0)

            ' The last left-surface point and the first right-surface point are the two points
            ' that meet at the wall.
            If .SurfaceL(ipL).Y <> DS.Stages(0).SurfaceR(0).Y Then
                tempECHO = tempECHO & "Stage 0: Surface points left and right of 1st wall have different elevations. In non-linear analysis points must have same elevation." & ControlChars.NewLine
                MyMb = "Select YES to use the left point EL. " & Round(.SurfaceL(ipL).Y, 3) & ". Select no to use the right wall El. " & Round(.SurfaceR(0).Y, 3)

                ' Yes copies the left elevation to the right, and No copies the right to the left.
                ' Cancel leaves both as they are, but the mismatch message is still returned.
                Ans = MsgBox(tempECHO & MyMb, MsgBoxStyle.YesNoCancel, "Diagnostics message")
                If Ans = vbYes Then
                    .SurfaceR(0).Y = .SurfaceL(ipL).Y
                    tempECHO = tempECHO & "Stage 0: user selected to change the right wall el. next to 1st wall to " & Round(.SurfaceL(ipL).Y, 3) & ControlChars.NewLine
                End If
                If Ans = vbNo Then
                    .SurfaceL(ipL).Y = .SurfaceR(0).Y
                    tempECHO = tempECHO & "Stage 0: user selected to change the left wall el. next to 1st wall to " & Round(.SurfaceR(0).Y, 3) & ControlChars.NewLine
                End If

            End If

            If DS.UseRightWall = True Then
                ipL = DS.StagesR(0).SurfaceL.GetUpperBound(0)
                If DS.StagesR(0).SurfaceL(ipL).Y <> DS.StagesR(0).SurfaceR(0).Y Then
                    tempECHO = tempECHO & "Stage 0: Surface points left and right of 2nd wall have different elevations. In non-linear analysis points must have same elevation." & ControlChars.NewLine
                    MyMb = "Select YES to use the left point EL. " & Round(DS.StagesR(0).SurfaceL(ipL).Y, 3) & ". Select no to use the right wall El. " & Round(DS.StagesR(0).SurfaceR(0).Y, 3)

                    Ans = MsgBox(tempECHO & MyMb, MsgBoxStyle.YesNoCancel, "Diagnostics message")
                    If Ans = vbYes Then
                        DS.StagesR(0).SurfaceR(0).Y = DS.StagesR(0).SurfaceL(ipL).Y
                        tempECHO = tempECHO & "Stage 0: user selected to change the right wall el. next to 2nd wall to " & Round(DS.StagesR(0).SurfaceL(ipL).Y, 3) & ControlChars.NewLine
                    End If
                    If Ans = vbNo Then
                        DS.StagesR(0).SurfaceL(ipL).Y = DS.StagesR(0).SurfaceR(0).Y
                        tempECHO = tempECHO & "Stage 0: user selected to change the left wall el. next to 2nd wall to " & Round(DS.StagesR(0).SurfaceR(0).Y, 3) & ControlChars.NewLine
                    End If

                End If
            End If

        End With

        Return tempECHO

    End Function

    ''' <summary>
    ''' Trims the right wall's stage list so it has no more stages than the left wall. A shorter
    ''' right list is not extended.
    ''' </summary>
    Public Function Examine2ndStageNumberOfStages(ByRef DS As DesignSection) As String
        Dim tempECHO As String

        Try
            If DS.UseRightWall Then

                If DS.StagesR.GetUpperBound(0) > DS.Stages.GetUpperBound(0) Then
                    ' ReDim Preserve keeps the right-wall stages that still have a matching left
                    ' stage.
                    ReDim Preserve DS.StagesR(DS.Stages.GetUpperBound(0))
                    tempECHO = "Right wall stage numbers was greater than left wall. Issue fixed"
                End If
            End If
        Catch ex As Exception

        End Try

        Return tempECHO

    End Function

    ''' <summary>
    ''' Lowers the model bottom when it is not below the deepest wall or wall element. It returns a
    ''' message in that case, and otherwise Nothing.
    ''' </summary>
    Public Function ExamineWallBottomAndModelDimensions(ByRef DS As DesignSection) As String
        On Error Resume Next
        Dim AreasString As String
        Dim tempEL As Double
        Dim MinELmyWall As Double 'Overall lowest El of the wall(s)
        Dim ExtendModelBottomBy As Double


        ' Each wall's tip is Top minus L. For example, Top 0 and L 12 give -12. Wall element
        ' bottoms are included afterwards.
        tempEL = (DS.MyWall(0).Top - DS.MyWall(0).L)
        For i = 0 To DS.MyWall.GetUpperBound(0)
            MinELmyWall = DS.MyWall(i).Top - DS.MyWall(i).L
            tempEL = Min(tempEL, MinELmyWall)

        Next
        'include elements
        If DS.WallElements IsNot Nothing Then
            For i = 0 To DS.WallElements.GetUpperBound(0)
                tempEL = Min(tempEL, DS.WallElements(i).Bottom)
            Next
        End If

        ' A bottom equal to the tip (at 3 decimals) also triggers the change, so the wall never
        ' reaches the model bottom.
        If Round(DS.ProjectInfo.Bottom, 3) >= Round(tempEL, 3) Then


            If DS.ProjectInfo.UnitSystem = UnitSystemIndex.US Then
                ExtendModelBottomBy = 15
            Else
                ExtendModelBottomBy = 5 'in meters
            End If
            ' The tip is rounded to a whole number and then lowered by the margin. For example, a
            ' tip at -12.2 in metric units gives a bottom of -17. The updated ProjectInfo is
            ' copied into MyInfo.
            DS.ProjectInfo.Bottom = Round(tempEL, 0) - ExtendModelBottomBy
            DS.MyInfo = DS.ProjectInfo
            AreasString = "Wall bottom elevation is at El. " & Round(tempEL, 3) & " that is below current model bottom. Model bottom set to " & DS.ProjectInfo.Bottom & " " & GeneralInfo.UnitL & ControlChars.NewLine
        End If

        If AreasString <> vbNullString Then ExamineWallBottomAndModelDimensions = AreasString

    End Function

    ''' <summary>
    ''' Reads the thrust option globals from the saved text e, starting at position n. Files of
    ''' version 9.044 or older carry no such fields, so the defaults are applied instead.
    ''' </summary>
    Public Sub StringToThrustOptions(ByRef e As String, ByRef n As Int32, ByRef DIVS As String, ByRef MyVER As Double)

        If MyVER <= 9.044 Then
            Show_SoilTestData = False
            ThrustUserMode = 0
            ThrustModeAuto = False


            Use_GlobalKaKpMethod = False 'applies to all stages if true
            Global_KaMethod = 0
            Global_KpMethod = 0

        Else

            ' The order of the reads, and which calls pass DIVS, follow the three lines written by
            ' ThrustOptionsToString. Changing one side without the other would misread every later
            ' field.
            Show_SoilTestData = GetTextToCharNew(e, n)

            ThrustUserMode = GetTextToCharNew(e, n, DIVS)
            ThrustModeAuto = GetTextToCharNew(e, n)

            Use_GlobalKaKpMethod = GetTextToCharNew(e, n, DIVS) 'applies to all stages if true
            Global_KaMethod = GetTextToCharNew(e, n, DIVS)
            Global_KpMethod = GetTextToCharNew(e, n)
        End If

    End Sub

    ''' <summary>
    ''' Writes the thrust option globals as three lines: the soil test flag; the user mode and the
    ''' auto flag; then the global flag and the Ka and Kp methods. For versions before 9.045 nothing
    ''' is assigned, so the result is Nothing.
    ''' </summary>
    Public Function ThrustOptionsToString(ByRef DIVS As String, ByRef MyVER As Double) As String


        If MyVER >= 9.045 Then


            ThrustOptionsToString = Show_SoilTestData & ControlChars.NewLine

            ThrustOptionsToString &= ThrustUserMode & DIVS & ThrustModeAuto & ControlChars.NewLine


            ThrustOptionsToString &= Use_GlobalKaKpMethod & DIVS & Global_KaMethod & DIVS & Global_KpMethod & ControlChars.NewLine

        End If

    End Function

    ''' <summary>
    ''' Applies the global thrust settings to each design section. An exception in one section is
    ''' swallowed so the rest are still processed.
    ''' </summary>
    Public Sub ThrustMode_ApplySettingsToDS(ByRef DS() As DesignSection)

        For i = 0 To DS.GetUpperBound(0)
            Try

                ThrustMode_ApplySettingsToDS(DS(i), ThrustModeAuto, ThrustUserMode, Global_KaMethod, Global_KpMethod)
            Catch ex As Exception

            End Try
        Next


    End Sub

    ''' <summary>
    ''' Sets the wall friction and passive method flags for all stages, or only for stage MyN when
    ''' OptApplyToStageB is set. With On Error Resume Next, a failing statement is skipped and the
    ''' rest still run.
    ''' </summary>
    Public Sub ThrustMode_ApplySettingsToDS(ByRef DS As DesignSection, ByRef THauto As Boolean, ByRef THmodeUser As Int32, ByRef KaMETHOD As Int32, ByRef KpMETHOD As Int32, Optional ByVal OptApplyToStageB As Boolean = False, Optional ByVal MyN As Int32 = 0)
        On Error Resume Next
        Dim UFrA As Boolean
        Dim UFrP As Boolean
        Dim UseCaquot As Boolean
        Dim UseLancellotta As Boolean
        Dim UseFQ As Boolean

        Dim iST As Int32 = 0
        Dim iED As Int32 = DS.Stages.GetUpperBound(0)
        If OptApplyToStageB = True Then
            iST = MyN
            iED = MyN
        End If

        ' Automatic mode bases each stage on the wall's friction settings and on whether the
        ' current soil code has an earthquake value.
        If THauto = True Then


            Dim uCode As Int32 = Return_CurrentUserSoilCode(DS)

            Dim XS As General_SoilCode


            Reset_SoilCode(XS)
            ' UseFQst records the earthquake decision of each left-wall stage. The right wall then
            ' uses the same decision for its matching stage.
            Dim UseFQst(iED) As Boolean

            DS.UseActualKpEquationsInParatie = True

            For i = iST To iED

                UFrA = False
                UFrP = False
                UseFQ = False

                Return_TempUserCode(i, DS, uCode, XS)

                'I need to check if any of the user soil codes have friction angle value

                If DS.MyWall(0).DFrictionType > 0 Then
                    Select Case DS.MyWall(0).DFrictionType
                        Case 1 'delta/phi 
                            If DS.MyWall(0).DFRP > 0 Then UFrA = True : UFrP = True
                        Case 2
                            If DS.MyWall(0).DFR > 0 Then UFrA = True : UFrP = True
                    End Select
                End If
                DS.Stages(i).UseWallFRA = UFrA
                DS.Stages(i).UseWallFRP = UFrP


                'earthquake method
                If DS.Stages(i).EQ_Use Then
                    ' Earthquake increments count only when the stage uses earthquake and the soil
                    ' code's F_EQ is above zero.
                    If XS.S(0).F_EQ > 0 Then UseFQ = True
                End If
                UseFQst(i) = UseFQ

                'same as single wall
                If UseFQ = True Then 'permanent earthquake increments exist
                    DS.Stages(i).Resist_UseCaquot = False
                    DS.Stages(i).Resist_UseLancellotta = UFrP

                Else
                    DS.Stages(i).Resist_UseCaquot = UFrP
                    DS.Stages(i).Resist_UseLancellotta = False

                End If


            Next i

            If DS.UseRightWall Then

                For i = iST To iED
                    UFrA = False
                    UFrP = False

                    ' The right wall's friction comes from its own wall, MyWall(1), but the
                    ' earthquake choice comes from UseFQst.
                    If DS.MyWall(1).DFrictionType > 0 Then

                        Select Case DS.MyWall(1).DFrictionType
                            Case 1 'delta/phi 
                                If DS.MyWall(1).DFRP > 0 Then UFrA = True : UFrP = True
                            Case 2
                                If DS.MyWall(1).DFR > 0 Then UFrA = True : UFrP = True
                        End Select
                    End If
                    DS.StagesR(i).UseWallFRA = UFrA
                    DS.StagesR(i).UseWallFRP = UFrP

                    'same as single wall
                    UseFQ = UseFQst(i)
                    If UseFQ = True Then 'permanent earthquake increments exist
                        DS.StagesR(i).Resist_UseCaquot = False
                        DS.StagesR(i).Resist_UseLancellotta = UFrP

                    Else
                        DS.StagesR(i).Resist_UseCaquot = UFrP
                        DS.StagesR(i).Resist_UseLancellotta = False

                    End If


                Next i
            End If
        Else 'user settings
            Select Case THmodeUser
                Case 0

                    ' Mode 0 changes stages only when the global Ka/Kp option is on; this reads
                    ' the module global, not a parameter. Active friction (UFrA) stays False here.
                    If Use_GlobalKaKpMethod = False Then Exit Sub

                    'Active earth methods should always remain the same
                    'For kp
                    Select Case KpMETHOD
                        Case 0
                        Case 1 'caquot-kerisel
                            UFrP = True
                            UseLancellotta = True
                        Case 2 ' coulomb
                            UFrP = True
                            UseCaquot = True
                        Case 3 'Log-spiral
                            UFrP = True
                    End Select

                    For i = iST To iED

                        DS.Stages(i).UseWallFRA = UFrA
                        DS.Stages(i).UseWallFRP = UFrP
                        DS.Stages(i).Resist_UseCaquot = UseCaquot
                        DS.Stages(i).Resist_UseLancellotta = UseLancellotta

                    Next
                    If DS.UseRightWall Then
                        For i = iST To iED
                            DS.StagesR(i).UseWallFRA = UFrA
                            DS.StagesR(i).UseWallFRP = UFrP
                            DS.StagesR(i).Resist_UseCaquot = UseCaquot
                            DS.StagesR(i).Resist_UseLancellotta = UseLancellotta

                        Next
                    End If
                Case 1 'CURRENT USER SOIL CODES
                    ' Mode 1 switches off wall friction and both passive methods on every stage in
                    ' range. It also clears the Kp equation flag and the global earthquake Kp and
                    ' slope adjustments.
                    DS.UseActualKpEquationsInParatie = False
                    UFrA = False
                    UFrP = False
                    EnableEqKpChanges = False
                    EnableSlopeAngleAdjust = False

                    For i = iST To iED

                        DS.Stages(i).UseWallFRA = UFrA
                        DS.Stages(i).UseWallFRP = UFrP
                        DS.Stages(i).Resist_UseCaquot = False
                        DS.Stages(i).Resist_UseLancellotta = False
                    Next
                    If DS.UseRightWall Then
                        For i = iST To iED
                            DS.StagesR(i).UseWallFRA = UFrA
                            DS.StagesR(i).UseWallFRP = UFrP
                            DS.StagesR(i).Resist_UseCaquot = False
                            DS.StagesR(i).Resist_UseLancellotta = False

                        Next
                    End If
            End Select

        End If
    End Sub


End Module
