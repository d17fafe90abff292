' Provides the per-support checking and redesign routines used by the solver. Check_Steel_Strut
' and Check_Steel_Raker turn a Support and its Strut record into a Beam_Check and a BeamLoad for
' one stage MyN, then run the steel check on them. Struts may instead go to the MOD_SteelWorld
' optimizer. Support_Redesign walks the supports of one design section and dispatches each by type
' to tieback, strut or slab redesign, reporting results in message boxes.
' Perform_SupportStressChecks turns the stage axial force into demand ratios, and the slab
' routines derive reactions, moments and shears, writing them back into the Support arrays at
' index MyN.
Imports System.Math

Partial Module ModMain

#Region "       GLOBAL FUNCTIONS AND SOLVER ROUTINES"

    ''' <summary>
    ''' Normalizes WallIndexEnd for the wall count nW. With nW = 0 every support gets WallIndexEnd =
    ''' -1. With nW = 1, a support whose start and end wall indexes are both 0, or both 1, has its
    ''' end cleared to -1, so only its start wall remains. Any other nW leaves the array untouched.
    ''' SlabSupportFactoredMomentsShears reads a negative WallIndexEnd as no end wall. Exceptions
    ''' are swallowed silently.
    ''' </summary>
    Public Sub Check_Support_WallIndexes(ByRef SP() As Support, ByRef nW As Integer)
        Try
            Dim i, iW As Integer
            If nW = 0 Then
                For i = 0 To SP.GetUpperBound(0)
                    SP(i).WallIndexEnd = -1
                Next
            ElseIf nW = 1 Then
                ' Two passes, first for wall index 0 and then for wall index 1, each clearing an
                ' end that repeats the start.
                iW = 0
                For i = 0 To SP.GetUpperBound(0)
                    If SP(i).WallIndex = iW Then
                        If SP(i).WallIndexEnd = iW Then SP(i).WallIndexEnd = -1
                    End If
                Next
                iW = 1
                For i = 0 To SP.GetUpperBound(0)
                    If SP(i).WallIndex = iW Then
                        If SP(i).WallIndexEnd = iW Then SP(i).WallIndexEnd = -1
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Sub Check_Steel_Strut(ByVal MyN As Integer, ByRef MyBM As MOD_SteelBeams.Beam_Check, ByRef MyL As MOD_Loads.BeamLoad,
                                 ByRef MyS As Support, ByRef MySTRS() As MOD_Struts.Strut, ByRef MyC As MOD_SteelCodes.Steel_Code,
                                 ByVal PassBeamParam As Boolean, ByVal PassBeamLoads As Boolean, ByRef TextR As String, ByRef MyU As Integer, ByRef iSP As Integer, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef PassToAllowableB As Boolean)

        ' MyS.Index selects this support's entry in MySTRS; every strut property used below comes
        ' from that entry.
        Dim i As Integer = MyS.Index
        If PassBeamParam = True Then
            'define steel beam properties
            MyBM.AnA = 0 : MyBM.AnB = 0 : MyBM.Cb = 1 : MyBM.CmX = 1 : MyBM.CmY = 1 : MyBM.Kx = 1 : MyBM.Ky = 1

            MyBM.Lb = MyS.Lfree 'note the unbraced length of the beam between supports is the free length not the s*h; full length of beam between supports is (L-2e)
            MyBM.Lx = MyS.Lfree
            MyBM.Ly = MyS.Lfree

            ' AnB takes the strut rotation, the same value tested against 0 and 90 when mapping
            ' custom unbraced lengths to the axes.
            MyBM.UseAngleA = True
            MyBM.AnB = MySTRS(MyS.Index).Rotation

            MyBM.IncludeWeight = True  'use this switch to include beam self weight
            ' Custom unbraced lengths override Lfree. At rotation 0, LuV goes to x and LuH to y;
            ' at 90 they swap; any other rotation uses the rotation-0 mapping. Lb is always the
            ' smaller one, e.g. LuV = 4 and LuH = 2.5 give Lb = 2.5.
            If MyS.UseCustomUnbraced Then
                'this code block added 1/20/2023
                If MySTRS(i).Rotation = 0 Then
                    MyBM.Lx = MyS.LuV
                    MyBM.Ly = MyS.LuH
                    MyBM.Lb = Math.Min(MyS.LuV, MyS.LuH)
                ElseIf MySTRS(i).Rotation = 90 Then
                    MyBM.Lx = MyS.LuH
                    MyBM.Ly = MyS.LuV
                    MyBM.Lb = Math.Min(MyS.LuV, MyS.LuH)
                Else
                    'assign maximum unbraced lengths to x and y directions
                    MyBM.Lx = MyS.LuV
                    MyBM.Ly = MyS.LuH
                    'assign unbraced length to beam
                    MyBM.Lb = Math.Min(MyS.LuV, MyS.LuH)
                End If

            End If
        End If

        ' Self weight from the strut record, converted by ConvWLtoF; it is only used for the
        ' dead-load moments below.
        Dim TempW As Double = MySTRS(MyS.Index).W
        TempW = TempW * MyI.ConvWLtoF

        If PassBeamLoads = True Then
            'define steel beam loads
            MyL.P = MyS.Fx(MyN) ' this is the axial load on the strut
            ' Applied moments are zeroed, so the only bending comes from DL_Moments, which works
            ' from MyBM and the converted weight; MyBM must already hold this strut's lengths and
            ' angle, from this call or an earlier one.
            MyL.Mx = 0
            MyL.My = 0
            MyL.MxDL = 0
            MyL.MyDL = 0
            MOD_SteelBeams.DL_Moments(MyBM, TempW, MyL.MxDL, MyL.MyDL)

            'we have to factor in the load factors to the DL moments
            MyL.MxDL *= MyC.LF_DL
            MyL.MyDL *= MyC.LF_DL

            'assign the dead load moment to the support
            If MySTRS(MyS.Index).Rotation = 0 Then
                ' The stored support moment is the x-axis value only at rotation 0; every other
                ' rotation, not just 90, stores the y-axis dead-load moment.
                MyS.M(MyN) = MyL.MxDL
            Else
                MyS.M(MyN) = MyL.MyDL
            End If

            ' Shears and torsion are zeroed, so the check sees axial load plus factored
            ' self-weight bending only.
            MyL.Vx = 0
            MyL.Vy = 0
            MyL.T = 0
        End If

        Dim tempDir As String
        ' UseSteelWorld decides from the steel code index whether this strut goes to the per-stage
        ' optimizer instead of Analyze_SteelBeamComb.
        Dim UseSteelWorldFF As Boolean = UseSteelWorld(MyC.Index, tempDir)
        If UseSteelWorldFF = True Then
            Dim tempModel As New MOD_SteelWorld.SteelWorld
            'CODES: 0=ALLOW, 1=AISC, 2=AISI, 3=AS4100, 4=NDS, 5=AS1720, 6=BS5950, 7=Eurocode3

            Dim tempFileName As String = "SP" & iSP & "_" & MyN
            Dim TempIteration As String
            Dim TempFilesFolder As String = MOD_SteelWorld.SteelWorldTempFiles

            If WriteTemporaryFilesInMyDocuments = True Then
                TempFilesFolder = MOD_SteelWorld.SteelWorldTempFiles
            End If

            TempIteration = "SP" & iSP & "_" & MyN
            ' The optimizer works on one support at one stage; MyL is not passed, so the loads
            ' prepared above reach it only through MyS (including MyS.M) and MyBM.
            tempModel.Optimize_OneSupportOneStage(MyC.Index, MyS, MySTRS(MyS.Index), iSP, MyN, Steel, MyI, TempFilesFolder,
                                                   tempFileName, TempIteration, PassToAllowableB, False, MyBM)
        Else
            'update variables for code AISC, DIN, or EuroCodes
            Dim TempBeam As New MOD_SteelBeams.SteelBeam
            ' TempBeam is a field-by-field copy of the strut section so Analyze_SteelBeamComb can
            ' take a SteelBeam; a property added to Strut takes part in the check only if it is
            ' copied here too.
            TempBeam.A = MySTRS(i).A
            TempBeam.bf = MySTRS(i).bf
            TempBeam.Cw = MySTRS(i).Cw
            TempBeam.D = MySTRS(i).D
            TempBeam.E = MySTRS(i).E
            TempBeam.Fy = MySTRS(i).Fy
            TempBeam.IsBeam = MySTRS(i).IsBeam
            TempBeam.IsCustom = MySTRS(i).IsCustom
            TempBeam.IsPipe = MySTRS(i).IsPipe
            TempBeam.IsFlat = MySTRS(i).IsFlat
            TempBeam.Ixx = MySTRS(i).Ixx
            TempBeam.Iyy = MySTRS(i).Iyy
            TempBeam.J = MySTRS(i).J
            TempBeam.k = MySTRS(i).k
            TempBeam.rT = MySTRS(i).rT
            TempBeam.rX = MySTRS(i).rX
            TempBeam.rY = MySTRS(i).rY
            TempBeam.Section = MySTRS(i).Section
            TempBeam.Sxx = MySTRS(i).Sxx
            TempBeam.Syy = MySTRS(i).Syy
            TempBeam.T = MySTRS(i).T
            TempBeam.tf = MySTRS(i).tf
            TempBeam.tP = MySTRS(i).tP
            TempBeam.tw = MySTRS(i).tw
            TempBeam.W = MySTRS(i).W
            TempBeam.Zxx = MySTRS(i).Zxx
            TempBeam.Zyy = MySTRS(i).Zyy
            ' The strut's own SteelMatIndex selects the material for the combined check.
            MOD_SteelBeams.Analyze_SteelBeamComb(TempBeam, MyL, MyBM, TextR, MyC, MyU, MySTRS(i).SteelMatIndex, False)
        End If


    End Sub
    ''' <summary>
    ''' Same preparation as Check_Steel_Strut, for a raker, with three differences. AnA is not
    ''' reset. No self-weight moments are computed, factored or stored in MyS.M, so every load
    ''' moment stays zero. The check always runs through Analyze_SteelBeamComb, with no optimizer
    ''' route. PassBeamParam and PassBeamLoads again allow earlier MyBM or MyL values to be kept.
    ''' </summary>
    Public Sub Check_Steel_Raker(ByVal MyN As Integer, ByRef MyBM As MOD_SteelBeams.Beam_Check, ByRef MyL As MOD_Loads.BeamLoad,
                                 ByRef MyS As Support, ByRef MySTRS() As MOD_Struts.Strut, ByRef MyC As MOD_SteelCodes.Steel_Code,
                                 ByVal PassBeamParam As Boolean, ByVal PassBeamLoads As Boolean, ByRef TextR As String, ByRef MyU As Integer)

        Dim i As Integer = MyS.Index
        ' Material index read up front from the raker's strut record and passed to the analysis at
        ' the end.
        Dim MySteelMatIndex As Integer = MySTRS(i).SteelMatIndex

        If PassBeamParam = True Then
            'define steel beam properties
            MyBM.AnB = 0 : MyBM.Cb = 1 : MyBM.CmX = 1 : MyBM.CmY = 1 : MyBM.Kx = 1 : MyBM.Ky = 1

            MyBM.Lb = MyS.Lfree 'note the unbraced length of the beam between supports is the free length not the s*h; full length of beam between supports is (L-2e)
            MyBM.Lx = MyS.Lfree
            MyBM.Ly = MyS.Lfree

            MyBM.UseAngleA = True
            MyBM.AnB = MySTRS(MyS.Index).Rotation

            MyBM.IncludeWeight = True  'use this switch to include beam self weight
            ' Same axis mapping as for struts: LuV on x at rotation 0, swapped at 90, and Lb set
            ' to the smaller length.
            If MyS.UseCustomUnbraced Then

                'this code block added 1/20/2023
                If MySTRS(i).Rotation = 0 Then
                    MyBM.Lx = MyS.LuV
                    MyBM.Ly = MyS.LuH
                    MyBM.Lb = Math.Min(MyS.LuV, MyS.LuH)
                ElseIf MySTRS(i).Rotation = 90 Then
                    MyBM.Lx = MyS.LuH
                    MyBM.Ly = MyS.LuV
                    MyBM.Lb = Math.Min(MyS.LuV, MyS.LuH)
                Else
                    'assign maximum unbraced lengths to x and y directions
                    MyBM.Lx = MyS.LuV
                    MyBM.Ly = MyS.LuH
                    'assign unbraced length to beam
                    MyBM.Lb = Math.Min(MyS.LuV, MyS.LuH)
                End If

            End If
        End If

        ' Unlike the strut check, MxDL and MyDL stay zero, so no factored dead-load moment reaches
        ' the analysis.
        If PassBeamLoads = True Then
            'define steel beam loads
            MyL.P = MyS.Fx(MyN) ' this is the axial load on the raker
            MyL.Mx = 0
            MyL.My = 0
            MyL.MxDL = 0
            MyL.MyDL = 0
            MyL.Vx = 0
            MyL.Vy = 0
            MyL.T = 0
        End If

        'update variables for code AISC, DIN, or EuroCodes
        Dim TempBeam As New MOD_SteelBeams.SteelBeam
        TempBeam.A = MySTRS(i).A
        TempBeam.bf = MySTRS(i).bf
        TempBeam.Cw = MySTRS(i).Cw
        TempBeam.D = MySTRS(i).D
        TempBeam.E = MySTRS(i).E
        TempBeam.Fy = MySTRS(i).Fy
        TempBeam.IsBeam = MySTRS(i).IsBeam
        TempBeam.IsCustom = MySTRS(i).IsCustom
        TempBeam.IsPipe = MySTRS(i).IsPipe
        TempBeam.IsFlat = MySTRS(i).IsFlat
        TempBeam.Ixx = MySTRS(i).Ixx
        TempBeam.Iyy = MySTRS(i).Iyy
        TempBeam.J = MySTRS(i).J
        TempBeam.k = MySTRS(i).k
        TempBeam.rT = MySTRS(i).rT
        TempBeam.rX = MySTRS(i).rX
        TempBeam.rY = MySTRS(i).rY
        TempBeam.Section = MySTRS(i).Section
        TempBeam.Sxx = MySTRS(i).Sxx
        TempBeam.Syy = MySTRS(i).Syy
        TempBeam.T = MySTRS(i).T
        TempBeam.tf = MySTRS(i).tf
        TempBeam.tP = MySTRS(i).tP
        TempBeam.tw = MySTRS(i).tw
        TempBeam.W = MySTRS(i).W
        TempBeam.Zxx = MySTRS(i).Zxx
        TempBeam.Zyy = MySTRS(i).Zyy
        MOD_SteelBeams.Analyze_SteelBeamComb(TempBeam, MyL, MyBM, TextR, MyC, MyU, MySteelMatIndex, False)

    End Sub
    ''' <summary>
    ''' Runs redesign for each support of design section DSindex and reports the outcome in a
    ''' message box. The loop bound comes from MySP, but the type and index of each support are read
    ''' from DS(DSindex).Supports, so that list needs at least as many entries. Type 0 goes to
    ''' tieback redesign. Types 1 and 2 share Redesign_StrutSupports on the global Struts table.
    ''' Type 3 redesigns the referenced slab, and types 4 and 5 do nothing.
    ''' </summary>
    Public Sub Support_Redesign(ByRef RED_P As MOD_Redesign.DEEP_Redesign, ByRef MyST() As Stage, ByRef MySP() As Support, ByRef MyW As Wall,
                                ByRef MyB As ModBorings.Boring, ByRef GWT As MODwater.GroundWater, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef MySoils() As MODsoils.Soil,
                                ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef DS() As MOD_DesignSections.DesignSection, ByRef DSindex As Integer, ByRef UseCustomLineMode As Boolean)
        'CODES: 0=ALLOW, 1=AISC, 2=AISI, 3=AS4100, 4=NDS, 5=AS1720, 6=BS5950, 7=Eurocode3

        Dim NSupports As Integer = MySP.GetUpperBound(0)
        Dim ss As String
        Dim tempSection As String
        Dim OK1 As Boolean
        Dim igArray() As Integer
        Dim i As Integer
        For i = 0 To NSupports

            ' The support type drives dispatch; DS(DSindex).Supports(i).Index points into Struts
            ' or Slabs depending on that type.
            Select Case DS(DSindex).Supports(i).Type 'support type

                Case 0 'tiebacks


                    'December 28, 2023 - ANCHORS START SUPPORT - TIE-BACK REDESIGN ADDED : GROUT ONLY
                    Beep() '------------------------------------------------------------- 

                    ' Tieback redesign returns no status, so no result message follows for this
                    ' type.
                    MOD_Tiebacks.Redesign_TiebackSupport(MyST, i, MySP, Tiebacks, MyW, GWT, MyB, MyI, igArray, MySoils, tempUserCode, DS(DSindex), UseCustomLineMode)




                Case 1 'struts
                    ' The section name is captured before redesign so the message can show the old
                    ' name; the new one is reread from the same Struts entry after the call.
                    tempSection = Struts(DS(DSindex).Supports(i).Index).Section
                    Select Case MyI.UnitSystem
                        Case 1 'SI units system
                            ' The steel code comes from the section's MySupportSteelCodeALL, and
                            ' STR_KeepSame fills two consecutive parameters; ss is passed by
                            ' reference and then overwritten below with the user message.
                            OK1 = Redesign_StrutSupports(i, MySP, Struts, ss, SteelCodes(DS(DSindex).MySupportSteelCodeALL), RED_P.STR_KeepSame, RED_P.STR_KeepSame,
                                                                RED_P.STR_Dplus, RED_P.STR_Dminus, RED_P.STR_DPmin, RED_P.STR_DPmax, RED_P.STR_DPs, RED_P.STR_Tpmin, RED_P.STR_Tpmax, RED_P.STR_TP_DT, MyI, DS, DSindex)
                        Case 2 'english units system
                            OK1 = Redesign_StrutSupports(i, MySP, Struts, ss, SteelCodes(DS(DSindex).MySupportSteelCodeALL), RED_P.STR_KeepSame, RED_P.STR_KeepSame,
                                                                RED_P.STR_Dplus, RED_P.STR_Dminus, RED_P.STR_DPmin, RED_P.STR_DPmax, RED_P.STR_DPs, RED_P.STR_Tpmin, RED_P.STR_Tpmax, RED_P.STR_TP_DT, MyI, DS, DSindex)
                    End Select

                    If OK1 = False Then 'create log file
                        ss = "Solver failed to optimize steel section-strut support " & i & vbNewLine
                        ss = ss & "Try changing support data manually" & vbNewLine
                        MsgBox(ss, vbOKOnly, "DEEP: WARNING")
                    Else
                        ss = "Solver optimized steel section for strut support " & i & vbNewLine
                        ss = ss & "Old section was: " & tempSection & vbNewLine
                        ss = ss & "New section is: " & Struts(DS(DSindex).Supports(i).Index).Section & vbNewLine
                        ss = ss & "Supports with same section have been updated."
                        MsgBox(ss, vbOKOnly, "DEEP: Steel Section Optimization")
                    End If


                ' Rakers use the same strut redesign call and the same Struts table as type 1;
                ' only the success text differs.
                Case 2 'raker
                    tempSection = Struts(DS(DSindex).Supports(i).Index).Section
                    Select Case MyI.UnitSystem
                        Case 1 'SI units system
                            OK1 = Redesign_StrutSupports(i, MySP, Struts, ss, SteelCodes(DS(DSindex).MySupportSteelCodeALL), RED_P.STR_KeepSame, RED_P.STR_KeepSame,
                                                                RED_P.STR_Dplus, RED_P.STR_Dminus, RED_P.STR_DPmin, RED_P.STR_DPmax, RED_P.STR_DPs, RED_P.STR_Tpmin, RED_P.STR_Tpmax, RED_P.STR_TP_DT, MyI, DS, DSindex)
                        Case 2 'english units system
                            OK1 = Redesign_StrutSupports(i, MySP, Struts, ss, SteelCodes(DS(DSindex).MySupportSteelCodeALL), RED_P.STR_KeepSame, RED_P.STR_KeepSame,
                                                                RED_P.STR_Dplus, RED_P.STR_Dminus, RED_P.STR_DPmin, RED_P.STR_DPmax, RED_P.STR_DPs, RED_P.STR_Tpmin, RED_P.STR_Tpmax, RED_P.STR_TP_DT, MyI, DS, DSindex)
                    End Select
                    If OK1 = False Then 'create log file
                        ss = "Solver failed to optimize steel section-strut support " & i & vbNewLine
                        ss = ss & "Try changing support data manually" & vbNewLine
                        MsgBox(ss, vbOKOnly, "DEEP: WARNING")
                    Else
                        ss = "Solver optimized steel section for raker support " & i & vbNewLine
                        ss = ss & "Old section was: " & tempSection & vbNewLine
                        ss = ss & "New section is: " & Struts(DS(DSindex).Supports(i).Index).Section & vbNewLine
                        ss = ss & "Supports with same section have been updated."
                        MsgBox(ss, vbOKOnly, "DEEP: Steel Section Optimization")
                    End If


                Case 3
                    Try
                        ' The old description comes from the first bottom reinforcement layer,
                        ' e.g. D 300, Bw 1000 and 5 bars give "RE 300 x 1000 Reinf. 5 " followed
                        ' by the bar name.
                        tempSection = "RE " & Slabs(DS(DSindex).Supports(i).Index).D & " x " & Slabs(DS(DSindex).Supports(i).Index).Bw & " Reinf. " &
                            Slabs(DS(DSindex).Supports(i).Index).NRbot(0) & " " & Slabs(DS(DSindex).Supports(i).Index).RBot(0).Name

                        Select Case MyI.UnitSystem
                            Case 1 'SI units system
                                ' Redesign_Slab receives the slab entry, the section's support
                                ' list and the global rebar and concrete tables; the new
                                ' description below is read from the same Slabs entry after the
                                ' call.
                                OK1 = Redesign_Slab(Slabs(DS(DSindex).Supports(i).Index), i, DS(DSindex).Supports, 0, 0, MOD_Concrete.Rebars,
                                                           RED_P.SLB_Smin, RED_P.SLB_Smax, RED_P.SLB_DS, RED_P.SLB_Increase, RED_P.SLB_Dmax, RED_P.SLB_DSslab, DS(DSindex).MyInfo, DS(DSindex), Concrete)
                            Case 2 'english units system
                                OK1 = Redesign_Slab(Slabs(DS(DSindex).Supports(i).Index), i, DS(DSindex).Supports, 0, 0, MOD_Concrete.Rebars,
                                                           RED_P.SLB_Smin, RED_P.SLB_Smax, RED_P.SLB_DS, RED_P.SLB_Increase, RED_P.SLB_Dmax, RED_P.SLB_DSslab, DS(DSindex).MyInfo, DS(DSindex), Concrete)
                        End Select
                    Catch ex As Exception
                        ' Any exception from building the description or from the redesign is
                        ' shown in full and treated as a failed redesign.
                        MsgBox(ex.ToString(), vbOKOnly, "DEEP: CONCRETE REDESIGN ERROR")
                        OK1 = False
                    End Try
                    If OK1 = False Then 'create log file
                        ss = "Solver failed to optimize concrete slab support " & i & vbNewLine
                        ss = ss & "Try changing support data manually" & vbNewLine
                        MsgBox(ss, vbOKOnly, "DEEP: WARNING")
                    Else
                        ss = "Solver optimized slab section for support " & i & vbNewLine
                        ss = ss & "Old section was: " & tempSection & vbNewLine
                        ss = ss & "New section is: " & "RE " & Slabs(DS(DSindex).Supports(i).Index).D & " x " & Slabs(DS(DSindex).Supports(i).Index).Bw & " Reinf. " &
                        Slabs(DS(DSindex).Supports(i).Index).NRbot(0) & " " & Slabs(DS(DSindex).Supports(i).Index).RBot(0).Name & vbNewLine
                        ss = ss & "Supports with same section have been updated."
                        MsgBox(ss, vbOKOnly, "DEEP: Slab Section Optimization")
                    End If


                ' Sheet piles and ground anchors have no redesign path here and are skipped
                ' without a message.
                Case 4 'sheet piles

                Case 5 'groundanchors

            End Select
        Next
    End Sub


    ''' <summary>
    ''' Computes demand ratios for stage MyN as the absolute value of Fx / Pall rounded to three
    ''' decimals, e.g. Fx = -120 and Pall = 160 give 0.75. A zero capacity yields 100 when there is
    ''' force and 0 when there is none, so a loaded support without capacity always reads as
    ''' failing. The geotechnical and structural ratios use PallGEO and PallSTR the same way, or are
    ''' set to -1 when their flag is False. An exception leaves the later ratios unchanged.
    ''' </summary>
    Public Sub Perform_SupportStressChecks(ByRef MySP As ModMain.Support, ByRef MyN As Integer, ByVal CheckGEOB As Boolean, ByVal CheckSTRB As Boolean)
        Try
            'perform stress checks
            If MySP.Pall(MyN) <> 0 Then
                MySP.StressCheck(MyN) = Math.Abs(Math.Round(MySP.Fx(MyN) / MySP.Pall(MyN), 3))
            Else
                If MySP.Fx(MyN) <> 0 Then
                    MySP.StressCheck(MyN) = 100
                Else
                    MySP.StressCheck(MyN) = 0
                End If
            End If
            If CheckGEOB = True Then
                If MySP.PallGEO(MyN) <> 0 Then
                    MySP.StressCheckGEO(MyN) = Math.Abs(Math.Round(MySP.Fx(MyN) / MySP.PallGEO(MyN), 3))
                Else
                    If MySP.Fx(MyN) <> 0 Then
                        MySP.StressCheckGEO(MyN) = 100
                    Else
                        MySP.StressCheckGEO(MyN) = 0
                    End If
                End If
            Else
                MySP.StressCheckGEO(MyN) = -1
            End If
            If CheckSTRB = True Then
                If MySP.PallSTR(MyN) <> 0 Then
                    MySP.StressCheckSTR(MyN) = Math.Abs(Math.Round(MySP.Fx(MyN) / MySP.PallSTR(MyN), 3))
                Else
                    If MySP.Fx(MyN) <> 0 Then
                        MySP.StressCheckSTR(MyN) = 100
                    Else
                        MySP.StressCheckSTR(MyN) = 0
                    End If
                End If
            Else
                MySP.StressCheckSTR(MyN) = -1
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns half the factored net line load times the span: L * (FS_DeadLoad * slab weight +
    ''' FS_LiveLoad * wL - uBottom) / 2. For example, L = 6, slab weight 7.2, wL = 5, uBottom 0 and
    ''' both factors 1 give 6 * 12.2 / 2 = 36.6. L is Lfree, or LuV when custom unbraced lengths are
    ''' on. The slab is found through MySP.Index in the global Slabs table. Under On Error Resume
    ''' Next, a failed weight lookup leaves tempWS at zero and the calculation continues.
    ''' </summary>
    Public Function SlabSupportVerticalReaction(ByRef MySP As ModMain.Support, ByRef MyN As Integer, ByRef FS_DeadLoad As Double, ByRef FS_LiveLoad As Double, ByRef MyI As MODprojectInfo.ProjectInformation) As Double
        On Error Resume Next

        Dim TLfree As Double = MySP.Lfree
        Dim TCid As Double = 1
        Dim tempW1 As Double = MySP.wL(MyN)
        Dim tempWS As Double

        Dim sl As Integer = MySP.Index
        ' Slab weight from the slab geometry, the unit system and the unit weight g of the slab's
        ' concrete material.
        tempWS = MOD_Concrete.W_Slab(Slabs(sl), MyI.UnitSystem, MyI, Concrete(Slabs(sl).ConcMatIndex).g)

        If MySP.UseCustomUnbraced = True Then 'select maximum unbraced length
            TLfree = MySP.LuV
        End If

        ' uBottom acts against the downward loads and carries no factor in this overload.
        Dim theVR As Double = TLfree * (FS_DeadLoad * tempWS + FS_LiveLoad * tempW1 - MySP.uBottom(MyN)) / 2

        Return theVR

    End Function
    ''' <summary>
    ''' Same as the previous overload except that uBottom is multiplied by FS_Uplift, e.g. uBottom 2
    ''' with FS_Uplift 1.5 removes 3 from the net load before multiplying by L / 2.
    ''' </summary>
    Public Function SlabSupportVerticalReaction(ByRef MySP As ModMain.Support, ByRef MyN As Integer, ByRef FS_DeadLoad As Double, ByRef FS_LiveLoad As Double, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef FS_Uplift As Double) As Double
        On Error Resume Next

        Dim TLfree As Double = MySP.Lfree
        Dim TCid As Double = 1
        Dim tempW1 As Double = MySP.wL(MyN)
        Dim tempWS As Double

        Dim sl As Integer = MySP.Index
        tempWS = MOD_Concrete.W_Slab(Slabs(sl), MyI.UnitSystem, MyI, Concrete(Slabs(sl).ConcMatIndex).g)

        If MySP.UseCustomUnbraced = True Then 'select maximum unbraced length
            TLfree = MySP.LuV
        End If

        Dim theVR As Double = TLfree * (FS_DeadLoad * tempWS + FS_LiveLoad * tempW1 - MySP.uBottom(MyN) * FS_Uplift) / 2

        Return theVR

    End Function
    ''' <summary>
    ''' Derives center and end moments and shears of a slab support for stage MyN. It stores
    ''' unfactored M, VL and VR and their factored counterparts. One combined factor FS2, weighted
    ''' by the dead and live loads, scales every factored result. End moments ML and MR must already
    ''' be set by the caller. End shears are recomputed when the slab lacks a wall at either end, or
    ''' when end moments are cancelled by MomentEffective = 0.
    ''' </summary>
    Public Sub SlabSupportFactoredMomentsShears(ByRef SP As ModMain.Support, ByRef MyN As Integer, ByRef SLB As MOD_Slabs.Slab,
                                      ByRef FSLive As Double, ByRef FSdead As Double, ByRef MyI As MODprojectInfo.ProjectInformation)
        Dim FS2 As Double
        Dim tempWS As Double 'unfactored slab weight
        tempWS = MOD_Concrete.W_Slab(SLB, MyI.UnitSystem, MyI, Concrete(SLB.ConcMatIndex).g)
        Dim tM, tMF, tML, tMR, tVL, tVR, tLfree, AanA As Double

        Try
            ' FS2 is factored net load over unfactored gross load, e.g. slab 10, live 5, uBottom
            ' 0, FSdead 1.4 and FSLive 1.6 give (14 + 8) / 15 = 1.4667. It is then raised to at
            ' least FSdead: uBottom 10 gives 12 / 15 = 0.8, lifted to 1.4. Double division by zero
            ' raises no exception, so the FSLive fallback only covers errors in reading the
            ' arrays.
            FS2 = (FSdead * tempWS + FSLive * SP.wL(MyN) - SP.uBottom(MyN)) / (tempWS + SP.wL(MyN))
            If tempWS - SP.wL(MyN) < tempWS Then 'this is the case of uplift; do not modify the live load fos

            End If

        Catch ex As Exception
            FS2 = FSLive
        End Try

        'check 3/2/21
        FS2 = Math.Max(FS2, FSdead) 'this is a new code snippet 3/2/21

        ' Span for the moment and shear formulas: Lfree, or LuV when custom unbraced lengths are
        ' on, matching SlabSupportVerticalReaction.
        tLfree = SP.Lfree


        If SP.UseCustomUnbraced = True Then 'select maximum unbraced length
            tLfree = SP.LuV
        End If

        ' Simple-span center moment S * w * L^2 / 8 on the unfactored net load, e.g. S = 1, net
        ' load 15 and L = 6 give 67.5. It may be replaced below by the end-moment corrected value.
        tM = SP.S * (tempWS + SP.wL(MyN) - SP.uBottom(MyN)) * tLfree ^ 2 / 8
        ' End moments from the caller are factored by FS2 at once; their rounded values choose the
        ' branch below.
        tML = SP.ML(MyN) * FS2
        tMR = SP.MR(MyN) * FS2

        ' Without a wall at either end, the end shears become the simple half-span reaction with
        ' unit factors; otherwise the VL and VR already on the support are kept.
        If SP.WallIndexEnd < 0 Or SP.WallIndex < 0 Then
            SP.VL(MyN) = SlabSupportVerticalReaction(SP, MyN, 1, 1, MyI)
            SP.VR(MyN) = SP.VL(MyN)
        End If

        tVL = SP.VL(MyN) * FS2
        tVR = SP.VR(MyN) * FS2

        ' Nonzero end moments, after rounding to two decimals, mean the slab is treated as
        ' continuous into its ends.
        If Not Math.Round(tML, 2) = 0 Or Not Math.Round(tMR, 2) = 0 Then 'slab is assumed to be continuous at the end walls so end moment is restored to the slab
            ' MomentEffective = 0 cancels the end moments and resets the shears to net load * L /
            ' 2, leaving tM at the simple-span value.
            If SP.MomentEffective = 0 Then 'this code added 11/19/2019
                tML = 0
                tMR = 0
                SP.VL(MyN) = (tempWS + SP.wL(MyN) - SP.uBottom(MyN)) * tLfree / 2
                SP.VR(MyN) = SP.VL(MyN)
                tVL = SP.VL(MyN) * FS2
                tVR = tVL

            End If


            If SP.UseCustomUnbraced = False Then '----------------------------------------------- these lines have been moved to outside of the slab
                ' The center-moment correction needs both factored shears nonzero and a positive
                ' MomentEffective, and runs only with the default Lfree span.
                If Not Math.Round(tVL, 2) = 0 And Not Math.Round(tVR, 2) = 0 And SP.MomentEffective > 0 Then 'calculate the correction in center moment
                    'the purpose of this block is to reintroduce the moment at the ends back into the slab. The moments at the ends had to be temporarily removed to use simple formula for the shear
                    'the goal of the shear Formula to include the reinforcing setback zone and to use the effective span integrated for one single load
                    '02/24/2021
                    Try
                        If SP.VR(MyN) + SP.VL(MyN) <> 0 Then
                            ' AanA is the distance from the left end to the zero-shear point,
                            ' splitting the span in proportion to the end shears, e.g. L = 6 with
                            ' VL = VR = 30 gives 3. A zero shear sum falls back to mid-span.
                            AanA = tLfree * SP.VL(MyN) / (SP.VR(MyN) + SP.VL(MyN))
                        Else
                            AanA = tLfree / 2
                        End If

                        ' Center moment is the left end moment plus the triangular shear area up
                        ' to zero shear, e.g. ML = -20, VL = 30 and AanA = 3 give -20 + 45 = 25.
                        ' ML is unfactored here, and FS2 is applied later.
                        tM = SP.ML(MyN) + (AanA) * SP.VL(MyN) / 2

                    Catch ex As Exception
                        ' On failure tM keeps the simple-span value.
                        AanA = 0
                    End Try

                End If
            '----------------------------------------------- end of lines that have been modified/moved
            End If
        Else
            ' With zero end moments and MomentEffective = 0, the shears are reset to the simple
            ' reaction even when wall reactions were already present on the support.
            If tML = 0 And tMR = 0 AndAlso SP.MomentEffective = 0 Then 'this case is when walls or soil anchors are the end supports but simply-supported slab
                tML = 0
                tMR = 0
                SP.VL(MyN) = (tempWS + SP.wL(MyN) - SP.uBottom(MyN)) * tLfree / 2
                SP.VR(MyN) = SP.VL(MyN)
                tVL = SP.VL(MyN) * FS2
                tVR = tVL

            End If
        End If

        ' The factored center moment uses the same FS2 as the end moments and shears.
        tMF = tM * FS2

        ' M holds the unfactored center moment, while the factored fields all carry FS2; end
        ' moments are stored only in factored form.
        SP.M(MyN) = tM
        SP.MCFactored(MyN) = tMF

        SP.MLfactored(MyN) = tML
        SP.MRfactored(MyN) = tMR

        SP.VLfactored(MyN) = tVL
        SP.VRfactored(MyN) = tVR
    End Sub


#End Region

End Module
