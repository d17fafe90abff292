' Finds the smallest structural wall section that carries the staged excavation loads, for
' soldier-pile, sheet-pile, secant and plain-concrete walls. DET_ReqWall works on a copy of the
' wall, can first replace its moments with statistical confidence moments, and then redesigns it
' with supports or without them. The result goes into the required-wall record only when the
' redesign succeeds. Redesign_Wall_DetCritical picks the governing node and stage on each moment
' sign, and the two Lu functions give the unbraced length at an elevation. The per-type redesign
' routines analyse both governing cases, optimise against the one with the higher stress check,
' and write the new section back only on success.
Imports System.Math
Imports NORNETO.ModMain
Imports NORNETO.MODprojectInfo

Partial Module ModMain

#Region "Design/Redesign of wall section"
    ''' <summary>
    ''' Returns True only when the redesign succeeds and TempW has been copied into MyWreq. The
    ''' confidence overwrite and the redesign act on TempW, so MyWreq is filled only from a
    ''' completed redesign.
    ''' </summary>
    Function DET_ReqWall(ByRef MyW As Wall, ByRef ST() As Stage, ByRef MyWreq As Wall, ByRef SP() As Support, ByRef DEEP_REDtemp As DEEP_Redesign, ByRef MyI As ProjectInformation, ByVal SetConfidenceB As Boolean, ByRef DS As DesignSection, ByRef UserSoilCodeIndex1 As Integer, ByRef Windex As Integer) As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim MyEI As ProjectInformation
        Dim txt As String

        'copy wall into working wall variable
        DET_ReqWall = False
        MyEI = MyI

        Dim TempW As Wall
        Try
            Try
                CopyWall(MyW, TempW, ST.GetUpperBound(0), True, True, True, False, False, DS, False, -1, True, True, False, Windex, True)

                ' With confidence moments on, each stage's statistical extremes replace every node
                ' moment, with the sign flipped by the node's current sign. For example, M=+12
                ' with Mmax=30 becomes -30, and M=-5 with Mmin=-20 becomes +20.
                If SetConfidenceB Then
                    For j = 0 To ST.GetUpperBound(0)
                        ' Any stage whose spring analysis failed ends the whole determination with
                        ' False before any redesign is tried.
                        If ST(j).STAT_ConfidenceParameters.SpringHasFailed Then
                            txt = "Statistical Confidence Level Moments can not be determined." & vbCrLf
                            txt &= "Failure results are likely greater % than confidence level limits."
                            MsgBox(txt, MsgBoxStyle.OkOnly, "DEEP: Warning")
                            MyScratch.WriteMSG("        " & txt)
                            Exit Function
                        End If
                        For i = 0 To TempW.M.GetUpperBound(0)
                            If TempW.M(i, j) >= 0 Then
                                TempW.M(i, j) = -ST(j).STAT_ConfidenceParameters.Mmax
                            Else
                                TempW.M(i, j) = -ST(j).STAT_ConfidenceParameters.Mmin
                            End If
                        Next i
                    Next j
                End If
            Catch ex As Exception
                ' An error while copying or applying confidence moments is reported and returns
                ' False without attempting a redesign.
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: Error Copying to Req Wall Parameters")
                Exit Function
            End Try

            ' GetUpperBound on an SP array that is Nothing throws, which sends control to the
            ' outer Catch and the no-supports design. Any exception raised inside
            ' Redesign_Wall_WithSupports also lands in that same Catch.
            i = SP.GetUpperBound(0)
            'redesign wall with supports
            DET_ReqWall = Redesign_Wall_WithSupports(TempW, ST, SP, DEEP_REDtemp, MyEI, 0, DS, UserSoilCodeIndex1)
        Catch ex As Exception
            'no supports exist - design wall without supports
            DET_ReqWall = Redesign_Wall_NoSupports(TempW, ST, DEEP_REDtemp, MyEI, 0, DS, UserSoilCodeIndex1)
        End Try

        Try
            Try
                ' On failure MyWreq is left as it was, and the warning goes both to a message box
                ' and to the scratch log.
                If DET_ReqWall Then 'copy parameters into Req'd Wall
                    CopyWall(TempW, MyWreq, 0, True, False, True, False, False, DS, False, -1, True, True, False, Windex, False)
                Else
                    txt = "Minimum structural required wall properties" & vbCrLf
                    txt &= "Can not be determined."
                    MsgBox(txt, MsgBoxStyle.OkOnly, "DEEP: Warning")
                    MyScratch.WriteMSG("        " & txt)
                End If
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: Error Copying to Req Wall Parameters")
                Exit Function
            End Try
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: Error Determining Req Wall Parameters")
        End Try

    End Function
    ''' <summary>
    ''' Picks the critical node and stage for positive moments (L) and negative moments (R). The
    ''' first pass ranks nodes that have a nonzero multiplier by |M/Mult|. For example, M=100 with
    ''' Mult=2 scores 50, so M=80 with Mult=1 (score 80) wins. The second pass lets nodes with a
    ''' zero multiplier replace the pick only by raw moment. LuxL and LuxR are not touched.
    ''' </summary>
    Sub Redesign_Wall_DetCritical(ByRef MyW As Wall, ByRef ST() As Stage, ByRef MmaxR As Double, ByRef MmaxL As Double, ByRef PmaxR As Double, ByRef PmaxL As Double, ByRef LuxL As Double, ByRef LuxR As Double, ByRef iCritL As Integer, ByRef iCritR As Integer, ByRef nCritL As Integer, ByRef nCritR As Integer)
        Dim j As Integer
        Dim i As Integer
        Dim ColM As Double
        Dim MomL As Double = 0
        Dim MomR As Double = 0
        Dim AxialL As Double = 0
        Dim AxialR As Double = 0
        Dim StageL As Integer = 0
        Dim StageR As Integer = 0
        Dim NodeL As Integer = 0
        Dim NodeR As Integer = 0
        ' These start at zero, so a node must have a ratio above zero to be picked in the first
        ' pass.
        Dim MCapL As Double
        Dim MCapR As Double

        'identify critical stage - determine by moment
        Dim uj As Integer = ST.GetUpperBound(0)
        ColM = 0
        For j = 0 To uj
            For i = 0 To MyW.Nd
                ' Only nodes inside the stage's active wall range take part, and both ends of the
                ' range are inclusive.
                If MyW.EL(i) > ST(j).WallTopActive Then Continue For
                If MyW.EL(i) < ST(j).WallBottomActive Then Continue For
                ' A zero moment counts on the left side, and the right side takes only strictly
                ' negative moments.
                If MyW.MultL(i, j) <> 0 And MyW.M(i, j) >= 0 Then
                    ColM = Abs(MyW.M(i, j) / MyW.MultL(i, j))
                    If ColM > MCapL Then
                        MCapL = ColM
                        NodeL = i
                        StageL = j
                        AxialL = MyW.P(i, j)
                        MomL = MyW.M(i, j)
                    End If
                End If
                If MyW.MultR(i, j) <> 0 And MyW.M(i, j) < 0 Then
                    ColM = Abs(MyW.M(i, j) / MyW.MultR(i, j))
                    If ColM > MCapR Then
                        MCapR = ColM
                        NodeR = i
                        StageR = j
                        AxialR = MyW.P(i, j)
                        MomR = MyW.M(i, j)
                    End If
                End If
            Next i
        Next j
        ' MomL and MomR now hold the raw moments from the first pass, or zero if nothing was
        ' picked. A zero-multiplier node wins only by a larger positive moment, or by a more
        ' negative one on the right. For example, a first-pass pick of M=40 loses to a
        ' zero-multiplier node with M=55.
        For j = 0 To uj
            For i = 0 To MyW.Nd
                If MyW.EL(i) > ST(j).WallTopActive Then Continue For
                If MyW.EL(i) < ST(j).WallBottomActive Then Continue For
                If MyW.MultL(i, j) = 0 Then
                    If MyW.M(i, j) > MomL Then
                        NodeL = i
                        StageL = j
                        AxialL = MyW.P(i, j)
                        MomL = MyW.M(i, j)
                    End If
                End If
                If MyW.MultR(i, j) = 0 Then
                    If MyW.M(i, j) < MomR Then
                        NodeR = i
                        StageR = j
                        AxialR = MyW.P(i, j)
                        MomR = MyW.M(i, j)
                    End If
                End If
            Next i
        Next j
        ' If no node qualifies on a side, that side reports node 0, stage 0 and zero moment and
        ' axial load.
        iCritL = NodeL
        nCritL = StageL
        PmaxL = AxialL
        ' Both moments are returned as magnitudes, so the right side's negative moment becomes
        ' positive.
        MmaxL = Abs(MomL)
        iCritR = NodeR
        nCritR = StageR
        PmaxR = AxialR
        MmaxR = Abs(MomR)

    End Sub
    ''' <summary>
    ''' Gives the unbraced length at elevation ELcheck for stage MyN, using the active supports on
    ''' this wall as brace points. Points below the stage's excavation elevation get the caller's
    ''' LUbelow.
    ''' </summary>
    Function Lu_Wall_At_I_wSupports(ByRef MyN As Integer, ByRef MyW As Wall, ByRef SP() As Support, ByRef ST() As Stage, ByRef ELcheck As Double, ByRef LUbelow As Double, ByRef Windex As Integer, ByRef AddLuBelowLowestSupport As Boolean)
        Dim i As Integer
        Dim K As Integer
        Dim j As Integer
        Dim temp As Double
        ' The excavation elevation is the wall elevation at the node index iExc(MyN).
        Dim MyEL As Double = MyW.EL(MyW.iExc(MyN))
        Dim Lu_Wall_At_I As Double
        Dim ELarray() As Double
        If ELcheck < MyEL Then
            Return LUbelow
        End If

        Dim ubSP As Integer = SP.GetUpperBound(0)
        K = -1
        ' Gathers the Z of every support active in this stage that is attached to this wall at
        ' either end and lies strictly above the excavation. A support exactly at the excavation
        ' is left out.
        For i = 0 To ubSP
            If SP(i).IsActive(MyN) Then
                If SP(i).WallIndex = Windex Or SP(i).WallIndexEnd = Windex Then
                    If SP(i).Z > MyEL Then
                        K = K + 1
                        ReDim Preserve ELarray(K)
                        ELarray(K) = SP(i).Z
                    End If
                End If
            End If
        Next i
        ' The excavation elevation goes last in the list, so K equals the number of supports
        ' found. K=0 means a cantilever, measured from the wall top.
        K = K + 1
        ReDim Preserve ELarray(K)
        ELarray(K) = MyEL
        If K = 0 Then
            Lu_Wall_At_I = MyW.Top - ELcheck
        Else
            If K >= 0 Then
                ' Exchange sort into descending order, so ELarray(0) is the highest support and
                ' ELarray(K) is the excavation elevation.
                For i = 0 To K - 1
                    For j = i + 1 To K
                        If ELarray(j) > ELarray(i) Then
                            temp = ELarray(i)
                            ELarray(i) = ELarray(j)
                            ELarray(j) = temp
                        End If
                    Next j
                Next i
            End If

            ' Example with supports at 10 and 4 and excavation at 0, giving ELarray {10,4,0}.
            ' ELcheck 12 gives Top-12. ELcheck 6 gives 10-4=6. ELcheck 2 gives 4-0=4, plus LUbelow
            ' when AddLuBelowLowestSupport is set.
            If ELcheck >= ELarray(0) Then
                Lu_Wall_At_I = MyW.Top - ELcheck
            ElseIf ELcheck < ELarray(K) Then
                Lu_Wall_At_I = LUbelow
            Else
                For i = 0 To K - 1
                    ' A point exactly on a support matches the upper span first because of Exit
                    ' For. With the example above, ELcheck 4 gives 6.
                    If ELcheck <= ELarray(i) And ELcheck >= ELarray(i + 1) Then
                        Lu_Wall_At_I = ELarray(i) - ELarray(i + 1)
                        ' Only the span that ends at the excavation elevation, the last array
                        ' entry, can have LUbelow added.
                        If i + 1 = ELarray.GetUpperBound(0) Then
                            If AddLuBelowLowestSupport Then
                                Lu_Wall_At_I = Lu_Wall_At_I + LUbelow
                            End If
                        End If
                        Exit For
                    End If
                Next i
            End If
        End If
        Return Lu_Wall_At_I
    End Function
    ''' <summary>
    ''' Cantilever case: at or above the excavation the length runs from the wall top, optionally
    ''' with LuBelow added. For example, Top 10, ELcheck 4 and LuBelow 3 give 6, or 9 with the
    ''' option set; below the excavation the result is LuBelow.
    ''' </summary>
    Function Lu_Wall_At_I_noSupports(ByRef MyN As Integer, ByRef MyW As Wall, ByRef ST() As Stage, ByRef ELcheck As Double, ByRef LuBelow As Double, ByRef OptionAddLuBelowAboveExcavation As Boolean) As Double
        Dim MyEL As Double = MyW.EL(MyW.iExc(MyN))
        If ELcheck >= MyEL Then
            Lu_Wall_At_I_noSupports = MyW.Top - ELcheck
            If OptionAddLuBelowAboveExcavation Then
                Lu_Wall_At_I_noSupports = Lu_Wall_At_I_noSupports + LuBelow
            End If
        Else
            Lu_Wall_At_I_noSupports = LuBelow
        End If

    End Function

    ''' <summary>
    ''' Checks the current beam under the left and right governing moments and axial loads, then
    ''' optimises against whichever case has the higher stress check. MyW.Beam is replaced only when
    ''' Optimize_Steel_Beam succeeds.
    ''' </summary>
    Function Redesign_SoldierPileWall(ByRef MyW As Wall, ByVal nCritL As Integer, ByVal iCritL As Integer, ByVal nCritR As Integer, ByVal iCritR As Integer, LuXL As Double, LuXR As Double, MyS_Code As Integer, ByVal MyR As DEEP_Redesign, ByRef MyU As Integer, ByRef MyI As ProjectInformation, ByRef MySizeStandard As Integer) As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim LBchk As Beam_Check
        Dim RBchk As Beam_Check
        Dim LS As BeamLoad
        Dim RS As BeamLoad
        Dim bResult As String
        Dim bResult2 As String
        Dim bResult3 As String
        Dim OptStatus As Boolean
        Dim TempBeam As SteelBeam

        TempBeam = MyW.Beam
        ' Effective length, moment-gradient and Cb factors are set to 1, and self-weight is left
        ' out because the analysed loads come from the wall results.
        LBchk.Kx = 1
        LBchk.Ky = 1
        LBchk.CmX = 1
        LBchk.CmY = 1
        LBchk.Cb = 1
        LBchk.AnA = 90
        LBchk.AnB = 0
        LBchk.Lx = LuXL
        LBchk.Ly = MyW.Lb
        ' The lateral-torsional length is the larger of the wall brace spacing and this side's
        ' unbraced length. For example, Lb=3 and LuXL=5 give 5.
        LBchk.Lb = Max(MyW.Lb, LuXL)
        LBchk.IncludeWeight = False

        'store current beam properties
        LS.Mx = Abs(MyW.M(iCritL, nCritL))
        LS.P = MyW.P(iCritL, nCritL)
        'analyze beam capacity
        Analyze_SteelBeamComb(TempBeam, LS, LBchk, bResult, SteelCodes(MyS_Code), MyU, MyW.SteelMatIndex, MyW.UseDoubleChannel)

        RBchk.Kx = 1
        RBchk.Ky = 1
        RBchk.CmX = 1
        RBchk.CmY = 1
        RBchk.Cb = 1
        RBchk.AnA = 90
        RBchk.AnB = 0
        RBchk.Lx = LuXR
        RBchk.Ly = MyW.Lb
        RBchk.Lb = Max(MyW.Lb, LuXR)
        RBchk.IncludeWeight = False

        'store current beam properties
        RS.Mx = Abs(MyW.M(iCritR, nCritR))
        RS.P = MyW.P(iCritR, nCritR)
        'analyze beam capacity
        Analyze_SteelBeamComb(TempBeam, RS, RBchk, bResult2, SteelCodes(MyS_Code), MyU, MyW.SteelMatIndex, MyW.UseDoubleChannel)

        Dim OptBeam As BeamLoad
        Dim OptBchk As Beam_Check
        ' On a tie the right-side case drives the optimisation.
        If RBchk.StressCheck >= LBchk.StressCheck Then
            OptBeam = RS
            OptBchk = RBchk
        Else
            OptBeam = LS
            OptBchk = LBchk
        End If

        'optimize beam combination
        OptStatus = Optimize_Steel_Beam(TempBeam, OptBeam, OptBchk, bResult3, SteelCodes(MyS_Code), MyR.WL_SP_KeepWithinLimits, MyR.WL_SP_KeepWithinLimits, MyR.WL_SP_Dplus, MyR.WL_SP_Dminus, MyU, MyI, MySizeStandard, MyW.SteelMatIndex, MyW.UseDoubleChannel)
        If OptStatus Then 'update wall beam section
            MyW.Beam = TempBeam
        End If
        Redesign_SoldierPileWall = OptStatus
    End Function
    ''' <summary>
    ''' Turns the sheet into an equivalent beam using the wall's Esteel, FySteel and S, checks both
    ''' governing cases with Ly and Lb set to 0, and hands the worse case to Optimize_Sheet_Pile.
    ''' The result is the optimiser's Boolean, returned through an undeclared return type.
    ''' </summary>
    Function Redesign_Wall_SheetPile(ByRef MyW As Wall, ByVal nCritL As Integer, ByVal iCritL As Integer, ByVal nCritR As Integer, ByVal iCritR As Integer, LuXL As Double, LuXR As Double, MyS_Code As Integer, ByVal MyR As DEEP_Redesign, ByRef MyU As Integer)
        Dim BMt As SteelBeam
        Dim LBchk As Beam_Check
        Dim RBchk As Beam_Check
        Dim LS As BeamLoad
        Dim RS As BeamLoad
        Dim bResult As String
        Dim bmessage As String
        Dim bmessage2 As String
        Dim TempSheet As SheetPile

        TempSheet = MyW.Sheet

        ''create beam from sheet material properties
        Call Transfer_Sheet_To_Beam(TempSheet, BMt, MyW.Esteel, MyW.FySteel, MyU, MyW.S)


        LBchk.Kx = 1
        LBchk.Ky = 1
        LBchk.CmX = 1
        LBchk.CmY = 1
        LBchk.Cb = 1
        LBchk.AnA = 90
        LBchk.AnB = 0
        LBchk.Lx = LuXL
        LBchk.Ly = 0
        LBchk.Lb = 0
        LBchk.IncludeWeight = False
        'store current beam properties
        LS.Mx = Abs(MyW.M(iCritL, nCritL))
        LS.P = MyW.P(iCritL, nCritL)
        'analyze beam capacity 
        Analyze_SteelBeamComb(BMt, LS, LBchk, bResult, SteelCodes(MyS_Code), MyU, MyW.SteelMatIndex, False)

        RBchk.Kx = 1
        RBchk.Ky = 1
        RBchk.CmX = 1
        RBchk.CmY = 1
        RBchk.Cb = 1
        RBchk.AnA = 90
        RBchk.AnB = 0
        RBchk.Lx = LuXR
        RBchk.Ly = 0
        RBchk.Lb = 0
        RBchk.IncludeWeight = False
        'store current beam properties
        RS.Mx = Abs(MyW.M(iCritR, nCritR))
        RS.P = MyW.P(iCritR, nCritR)
        'analyze beam capacity 
        Analyze_SteelBeamComb(BMt, RS, RBchk, bmessage, SteelCodes(MyS_Code), MyU, MyW.SteelMatIndex, False)


        Dim TempBchk As Beam_Check
        Dim TempBL As BeamLoad
        ' On a tie the right-side case governs, as in the steel-beam routines.
        If RBchk.StressCheck >= LBchk.StressCheck Then
            TempBchk = RBchk
            TempBL = RS
        Else
            TempBchk = LBchk
            TempBL = LS
        End If
        'optimize beam combination
        Redesign_Wall_SheetPile = Optimize_Sheet_Pile(MyW:=MyW, MySH:=MyW.Sheet, MyL:=TempBL, MyB:=TempBchk, MyResult:=bmessage2, MyC:=SteelCodes(MyS_Code), KeepSameMan:=MyR.WL_SH_KeepSameMan, MyU:=MyU)
        If Redesign_Wall_SheetPile Then 'update wall Beam section
            ' Rebuilding the beam from the new sheet keeps MyW.Beam matched to MyW.Sheet.
            Call Transfer_Sheet_To_Beam(MyW.Sheet, BMt, MyW.Esteel, MyW.FySteel, MyU, MyW.S)
            MyW.Beam = BMt
        End If

    End Function
    ''' <summary>
    ''' Analyses database sheet piles as equivalent beams under the governing load and picks, among
    ''' those with a stress check of at most 1, the one with the smallest beam W. It returns False
    ''' and leaves MySH unchanged when none passes.
    ''' </summary>
    Function Optimize_Sheet_Pile(ByRef MyW As Wall, ByRef MySH As SheetPile, ByRef MyL As BeamLoad, ByRef MyB As Beam_Check, ByRef MyResult As String, ByRef MyC As Steel_Code, ByVal KeepSameMan As Boolean, ByRef MyU As Integer) As Boolean
        Dim MyNomensclature() As String
        Dim MyA() As Double
        Dim MyWeight() As Double
        Dim MyManufacturer() As String
        Dim MyS() As Double
        Dim MyChkArray() As Double
        Dim MyUsed() As Boolean
        Dim i As Integer
        Dim Mymin As Integer
        Dim MyConfirm As Boolean = False
        Dim ubMyNomensclature As Integer
        Dim manufac As String
        Dim TempUnitConversion As UnitConversion
        Dim TempBeam As SteelBeam
        Dim TempSheet As SheetPile
        Dim Wmin As Double
        Try
            ' If reading the manufacturer fails, "N/A" is used, which sends the search through the
            ' unfiltered loop below.
            manufac = MySH.Manufacturer

        Catch ex As Exception
            manufac = "N/A"
        End Try

        ' For unit indices 2 and up, each database sheet is converted from UnitConvert(0) to
        ' UnitConvert(MyU-1) before analysis. For example, MyU=2 uses UnitConvert(1).
        If MyU >= 2 Then TempUnitConversion = DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyU - 1))


        Call UpdateSheetPileListFromDatabase_ARRAY(MyNomensclature, MyManufacturer, MyWeight, MyA, MyS)
        ubMyNomensclature = MyNomensclature.GetUpperBound(0)

        ' ReDim without Preserve clears these arrays, including MyS, which the analysis loops then
        ' refill with each candidate's beam W.
        ReDim MyChkArray(ubMyNomensclature)
        ReDim MyUsed(ubMyNomensclature)
        ReDim MyS(ubMyNomensclature)

        ubMyNomensclature -= 1
        ' Filtering by manufacturer is case-insensitive and applies only when KeepSameMan is set
        ' and the manufacturer is known. Entries that fail the filter are marked unused so the
        ' selection skips them.
        If KeepSameMan = False Or manufac = "N/A" Then
            For i = 0 To ubMyNomensclature
                Call GetSheetPileFromDatabase(MyNomensclature(i), TempSheet)
                If MyU >= 2 Then
                    Call ModifyUnits_SheetPile(TempSheet, TempUnitConversion, False)
                End If

                'create beam from sheet material properties
                Call Transfer_Sheet_To_Beam(TempSheet, TempBeam, MyW.Esteel, MyW.FySteel, MyU, MyW.S)

                'analyze beam capacity
                Analyze_SteelBeamComb(TempBeam, MyL, MyB, MyResult, MyC, MyU, MyW.SteelMatIndex, False)
                ' MyA is filled only in this unfiltered branch; the selection below does not read
                ' it.
                MyA(i) = TempBeam.A
                MyS(i) = TempBeam.W
                MyChkArray(i) = MyB.StressCheck
                MyUsed(i) = True
            Next i
        Else
            For i = 0 To ubMyNomensclature
                If MyManufacturer(i).ToUpper = manufac.ToUpper Then
                    Call GetSheetPileFromDatabase(MyNomensclature(i), TempSheet)
                    If MyU >= 2 Then
                        Call ModifyUnits_SheetPile(TempSheet, TempUnitConversion, False)
                    End If

                    'create beam from sheet material properties
                    Call Transfer_Sheet_To_Beam(TempSheet, TempBeam, MyW.Esteel, MyW.FySteel, MyU, MyW.S)

                    'analyze beam capacity
                    Analyze_SteelBeamComb(TempBeam, MyL, MyB, MyResult, MyC, MyU, MyW.SteelMatIndex, False)
                    MyS(i) = TempBeam.W
                    MyChkArray(i) = MyB.StressCheck
                    MyUsed(i) = True
                Else
                    MyUsed(i) = False
                End If
            Next i

        End If
        ' The 1E+10 sentinel accepts any real W. Mymin stays -1 when no candidate passes, so
        ' nothing is copied.
        Wmin = 1.0E+10
        Mymin = -1
        For i = 0 To ubMyNomensclature
            If MyUsed(i) And MyChkArray(i) <= 1 Then
                Try
                    ' Using <= lets a later entry with equal W replace an earlier one.
                    If MyS(i) <= Wmin Then
                        Wmin = MyS(i)
                        Mymin = i
                    End If
                Catch ex As Exception

                End Try
            End If
        Next i
        If Mymin >= 0 Then
            ' The winner is reloaded and re-analysed so that MyB and MyResult describe the chosen
            ' section rather than the last candidate in the loop.
            Call GetSheetPileFromDatabase(MyNomensclature(Mymin), TempSheet)
            If MyU >= 2 Then
                Call ModifyUnits_SheetPile(TempSheet, TempUnitConversion, False)
            End If

            'create beam from sheet material properties
            Call Transfer_Sheet_To_Beam(TempSheet, TempBeam, MyW.Esteel, MyW.FySteel, MyU, MyW.S)

            'analyze beam capacity
            Analyze_SteelBeamComb(TempBeam, MyL, MyB, MyResult, MyC, MyU, MyW.SteelMatIndex, False)
            MySH = TempSheet
            MyConfirm = True
        End If


        Optimize_Sheet_Pile = MyConfirm
    End Function
    ''' <summary>
    ''' Same flow as the soldier-pile redesign, except that Ly and Lb are 0, so only the strong-axis
    ''' unbraced length LuXL or LuXR enters the checks.
    ''' </summary>
    Function Redesign_SecantPileWall(ByRef MyW As Wall, ByVal nCritL As Integer, ByVal iCritL As Integer, ByVal nCritR As Integer, ByVal iCritR As Integer, LuXL As Double, LuXR As Double, MyS_Code As Integer, ByVal MyR As DEEP_Redesign, ByRef MyU As Integer, ByRef MyI As ProjectInformation, ByRef MySizeStandard As Integer) As Boolean
        Dim j As Integer
        Dim i As Integer
        Dim LBchk As Beam_Check
        Dim RBchk As Beam_Check
        Dim LS As BeamLoad
        Dim RS As BeamLoad
        Dim bResult As String
        Dim bResult2 As String
        Dim bResult3 As String
        Dim OptStatus As Boolean
        Dim OptBeam As BeamLoad

        Dim TempBeam As SteelBeam

        TempBeam = MyW.Beam

        LBchk.Kx = 1
        LBchk.Ky = 1
        LBchk.CmX = 1
        LBchk.CmY = 1
        LBchk.Cb = 1
        LBchk.AnA = 90
        LBchk.AnB = 0
        LBchk.Lx = LuXL
        LBchk.Ly = 0.0#
        LBchk.Lb = 0.0#
        LBchk.IncludeWeight = False

        'store current beam properties
        LS.Mx = Abs(MyW.M(iCritL, nCritL))
        LS.P = MyW.P(iCritL, nCritL)
        'analyze beam capacity
        Analyze_SteelBeamComb(TempBeam, LS, LBchk, bResult, SteelCodes(MyS_Code), MyU, MyW.SteelMatIndex, MyW.UseDoubleChannel)

        RBchk.Kx = 1
        RBchk.Ky = 1
        RBchk.CmX = 1
        RBchk.CmY = 1
        RBchk.Cb = 1
        RBchk.AnA = 90
        RBchk.AnB = 0
        RBchk.Lx = LuXR
        RBchk.Ly = 0.0#
        RBchk.Lb = 0.0#
        RBchk.IncludeWeight = False

        'store current beam properties
        RS.Mx = Abs(MyW.M(iCritR, nCritR))
        RS.P = MyW.P(iCritR, nCritR)
        'analyze beam capacity
        Analyze_SteelBeamComb(TempBeam, RS, RBchk, bResult2, SteelCodes(MyS_Code), MyU, MyW.SteelMatIndex, MyW.UseDoubleChannel)

        Dim OptBchk As Beam_Check
        ' On a tie the right-side case drives the optimisation.
        If RBchk.StressCheck >= LBchk.StressCheck Then
            OptBchk = RBchk
            OptBeam = RS
        Else
            OptBchk = LBchk
            OptBeam = LS
        End If
        'optimize beam combination
        OptStatus = Optimize_Steel_Beam(TempBeam, OptBeam, OptBchk, bResult3, SteelCodes(MyS_Code), MyR.WL_SP_KeepWithinLimits, MyR.WL_SP_KeepWithinLimits, MyR.WL_SP_Dplus, MyR.WL_SP_Dminus, MyU, MyI, MySizeStandard, MyW.SteelMatIndex, MyW.UseDoubleChannel)
        If OptStatus Then 'update wall beam section
            MyW.Beam = TempBeam
        End If
        Return OptStatus
    End Function
    ''' <summary>
    ''' Sets MyW.Fc to the larger required concrete strength from the left and right governing
    ''' cases, using the first diaphragm's section. Any exception returns False and leaves Fc
    ''' unchanged.
    ''' </summary>
    Function Redesign_PlainConcreteWall(ByRef MyW As Wall, ByRef nCritL As Integer, ByVal iCritL As Integer, ByRef nCritR As Integer, ByVal iCritR As Integer, ByRef ST() As Stage, ByRef MyU As Integer, ByRef MyI As ProjectInformation) As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim MchkL As Double
        Dim MchkR As Double
        Dim Mcap_LoadL As Double = 0
        Dim Temp_Mxx As Double
        Dim Temp_Mxxf As Double
        Redesign_PlainConcreteWall = False


        Try
            ' Ixx divided by half the depth is the elastic section modulus. For example, Ixx 0.5
            ' with D 1 gives 1.0.
            Temp_Mxx = MyW.Diaphragm(0).Ixx / (0.5 * MyW.Diaphragm(0).D)
            Temp_Mxxf = Abs(MyW.M(iCritL, nCritL))
            Dim FS As Double = 1
            ' The stage's structural wall factor of safety applies only when that stage enables
            ' it; otherwise the factor is 1.
            If ST(nCritL).UseWallFS Then
                FS = ST(nCritL).FS_STR_Wall
            End If
            MchkL = PlainConcrete_McapMinFc(Temp_Mxx, MyW.Diaphragm(0).A, MyW.P(iCritL, nCritL), Temp_Mxxf, MyW.FcTP, MyU, FS, MyI)
            Temp_Mxxf = Abs(MyW.M(iCritR, nCritR))
            FS = 1
            If ST(nCritR).UseWallFS Then
                FS = ST(nCritR).FS_STR_Wall
            End If
            MchkR = PlainConcrete_McapMinFc(Temp_Mxx, MyW.Diaphragm(0).A, MyW.P(iCritR, nCritR), Temp_Mxxf, MyW.FcTP, MyU, FS, MyI)
            ' The governing side sets the strength. For example, 3.2 on the left and 4.1 on the
            ' right give Fc 4.1.
            MyW.Fc = Max(MchkR, MchkL)
            Redesign_PlainConcreteWall = True
        Catch ex As Exception

        End Try

    End Function
#End Region

End Module
