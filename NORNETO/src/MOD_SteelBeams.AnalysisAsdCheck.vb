' Checks steel members under combined axial load and bending for several design codes, and derives
' how much moment capacity a member has left. Analyze_SteelBeamsMultiple sets yield and modulus
' for each member from the material table, then calls Analyze_SteelBeamComb. That routine either
' hands the member to SteelWorld file generation, or converts inputs to the base unit system, adds
' self-weight moments through DL_Moments, runs the check chosen by code name, works out shear
' ratios, and converts results back. ASD_BeamCheck first runs ASD_IsCompact, because the web and
' flange flags it stores on the section steer FbX_ASD, FbY_ASD and Fa_Comp_ASD.
' Check_SteelBeam_ASD then combines the allowables into one ratio. MxULT_LRFD_3 and
' Mall_AASHTO_ALL need StressCheck, MaX, Pa and Fbx already filled by a check.
Partial Module MOD_SteelBeams

    ''' <summary>
    ''' Returns the moment still available, from the unused part of the interaction ratio. Example:
    ''' StressCheck 0.6 and MaX 100 with P/Pa 0.3 give 0.4*9/8*100 = 45; with P/Pa 0.1 they give
    ''' 0.4*100 = 40. A ratio above 1.0 returns 0.
    ''' </summary>
    Public Function MxULT_LRFD_3(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, MyC As Steel_Code, ByRef TempS As String, P As Double) As Double
        Dim i, j As Integer
        Dim beta As Double
        Dim t1, t2, t3, t4 As Double
        Dim Msmall As Double
        MxULT_LRFD_3 = 0.0#
        Dim myuRAtio As Double
        beta = P / MyB.Pa
        Dim faULT As Double
        faULT = Math.Abs(P / MyS.A)
        If MyB.StressCheck <= 1.0# Then
            If P >= 0 Then
                beta = P / MyB.Pa
                ' The 9/8 scaling applies only when the axial ratio is at least 0.2.
                If beta >= 0.2 Then
                    Msmall = (1 - MyB.StressCheck) * 9 * MyB.MaX / 8
                Else
                    Msmall = (1 - MyB.StressCheck) * MyB.MaX
                End If
                MxULT_LRFD_3 = Msmall
            Else
                ' beta is reused here to hold a moment, not an axial ratio.
                beta = (1 - MyB.StressCheck) * MyB.MaX
                MxULT_LRFD_3 = beta
            End If
        Else
            MxULT_LRFD_3 = 0
        End If
        ' Keeps the result from going below zero.
        MxULT_LRFD_3 = Math.Max(MxULT_LRFD_3, 0.0#)
    End Function

    ''' <summary>
    ''' Returns the remaining allowable moment as the smaller of two limits. The first is an
    ''' amplified term: the unused ratio times Fbx*Sxx/12, times (1 - fa/Ce), divided by CmX. The
    ''' second is a yield-based term that does not scale with StressCheck. Example: StressCheck 0.5,
    ''' Fbx 30, Sxx 100, fa 5, Ce 50, CmX 1 and Fy 50 give 0.5*250*0.9 = 112.5 and (1-5/23.6)*250 ≈
    ''' 197, so the result is 112.5.
    ''' </summary>
    Public Function Mall_AASHTO_ALL(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, MyC As Steel_Code, ByRef TempS As String, P As Double) As Double
        Dim i, j As Integer
        Dim beta, fbALL, t1, t3 As Double
        Mall_AASHTO_ALL = 0.0#
        beta = P / MyB.Pa
        Dim faULT As Double
        faULT = Math.Abs(P / MyS.A)
        ' The test is strict here, so a ratio of exactly 1.0 goes to the zero branch.
        If MyB.StressCheck < 1.0# Then
            Dim Ce As Double = (12.0# * Math.PI ^ 2 * MyS.E) / (23.0# * ((MyB.Kx * MyB.Lx * 12.0#) / (MyS.rX)) ^ 2)
            ' Dividing by 12 turns the in-kip product Fbx*Sxx into the k-ft units used by MaX.
            fbALL = (1.0# - MyB.StressCheck) * MyB.Fbx * MyS.Sxx / 12.0# * (1.0# - faULT / Ce) / MyB.CmX
            t3 = (1.0# - (faULT / (0.472 * MyS.Fy))) * MyB.Fbx * MyS.Sxx / 12
            Mall_AASHTO_ALL = Math.Min(t3, fbALL)

        Else
            Mall_AASHTO_ALL = 0
        End If
        Mall_AASHTO_ALL = Math.Max(Mall_AASHTO_ALL, 0.0#)
    End Function

    ''' <summary>
    ''' Runs one member's check for code MyC and writes the report into MyResult. For MyU of 2 or
    ''' more it changes MyS, MyL and MyB in place, then assigns the saved input values back at the
    ''' end.
    ''' </summary>
    Public Sub Analyze_SteelBeamComb(ByRef MyS As SteelBeam, ByRef MyL As BeamLoad, ByRef MyB As Beam_Check, ByRef MyResult As String, ByRef MyC As Steel_Code, ByRef MyU As Integer, ByRef SteelMatIndex As Integer, ByRef IsDoubleChannelB As Boolean)
        Dim SteelCodeName As String
        SteelCodeName = MyC.Name
        Dim MyS_B1, MyA_B1, MyS_M1 As New SteelBeam
        Dim MyL_B1 As New BeamLoad
        Dim MyB_B1 As New Beam_Check
        Dim MxDL1, MyDL1 As Double
        Dim MyUConvert As UnitConversion
        Dim PreviousMu As Double
        Dim StressCheckV, ratioVY, RatioVX As Double
        Dim MyProjectInfo As ProjectInformation
        ' In the SteelWorld branch no local check runs. Only dead-load moments are set and
        ' analysis files are generated, so MyResult is left as passed in.
        If MyC.UsesSteelWorld Then
            Dim mySteelWorld As New SteelWorld
            Dim MyAnalysisType, MyAnalysisFileFolder As String
            MyAnalysisType = "BEAMR"
            ResetProjectInfo(MyProjectInfo, MyU)
            ' Self-weight is converted with the factor from the project information just reset for
            ' MyU.
            If MyB.IncludeWeight = True Then
                DL_Moments(MyB, MyS.W * MyProjectInfo.ConvWLtoF, MyL.MxDL, MyL.MyDL)
            Else
                MyL.MxDL = 0.0#
                MyL.MyDL = 0.0#
            End If
            Dim MyTempFolder As String = SteelWorldTempFiles
            If WriteTemporaryFilesInMyDocuments = True Then MyTempFolder = SteelWorldTempFiles
            MyAnalysisFileFolder = "BEAMR"
            ' Ltotal is raised to at least Lx and Ly before the files are generated.
            MyB.Ltotal = Math.Max(MyB.Ltotal, MyB.Lx)
            MyB.Ltotal = Math.Max(MyB.Ltotal, MyB.Ly)
            mySteelWorld.GenerateFiles_OneBeam(MyC.Index, MyL, MyS, ModMain.Steel, MyProjectInfo, MyTempFolder, MyAnalysisType, MyAnalysisFileFolder, MyB, "Beam analysis " & MyS.Name, SteelMatIndex, IsDoubleChannelB)
        Else
            ' Unit index 1 is the base system (UnitConvert(0)). Any higher index is converted into
            ' it so every check below works in one set of units.
            If MyU >= 2 Then
                ' Holds the section and load as passed in. They are assigned back to MyS and MyL
                ' after the check.
                MyS_B1 = MyS
                MyL_B1 = MyL
                ' Paired with the CopyBeamCheck call with True after the results are converted
                ' back.
                CopyBeamCheck(MyB, MyB_B1, False)
                MyUConvert = DetermineUnitConvertor(ModMain.UnitConvert(MyU - 1), ModMain.UnitConvert(0))
                ModifyUnits_SteelBeam(MyS, MyUConvert, False)
                ModifyUnits_BeamLoad(MyL, MyUConvert, False)
                ModifyUnits_BeamCheck(MyB, MyUConvert, False)
                PreviousMu = MyUConvert.fc
            End If
            If MyB.IncludeWeight = True Then
                ' W is divided by 1000 before the moments are built, so a weight of 50 enters as
                ' 0.05 per unit length.
                DL_Moments(MyB, MyS.W / 1000.0#, MyL.MxDL, MyL.MyDL)
            Else
                MyL.MxDL = 0.0#
                MyL.MyDL = 0.0#
            End If
            ' Dead-load moments are saved in base units so they can be scaled back to the caller's
            ' units after the check.
            MxDL1 = MyL.MxDL
            MyDL1 = MyL.MyDL

            ' Dispatch needs an exact name match. An unmatched name runs no check and leaves
            ' MyResult and the allowables as they were, but the shear step below still runs.
            If StrComp(MyC.Name, "ASD 1989") = 0 Then
                ASD_BeamCheck(MyS, MyC, MyL, MyB, MyResult)
            End If

            If StrComp(MyC.Name, "LRFD 2nd Edition 1997") = 0 Then
                LRFD_2_BeamCheck(MyS, MyC, MyL, MyB, MyResult)
            End If

            If StrComp(MyC.Name, "LRFD 3rd Edition 2003") = 0 Then
                LRFD_3_BeamCheck(MyS, MyC, MyL, MyB, MyResult)
            End If

            If StrComp(MyC.Name, "AASHTO 2000 SERVICE DESIGN") = 0 Then
                AASHTO_ALL_BeamCheck(MyS, MyC, MyL, MyB, MyResult)
            End If

            If StrComp(MyC.Name, "AASHTO 2000 STRENGTH DESIGN") = 0 Then
                AASHTO_2000_LRFD_BeamCheck(MyS, MyC, MyL, MyB, MyResult)
            End If

            'SHEAR ***********************************************
            'absolute of V shear to determine failure through web or area
            If MyS.IsBeam Then
                ' X shear capacity uses the clear web area tw*(D-2tf); Y shear uses the area of
                ' both flanges. Example: tw 0.3, D 12, tf 0.5, Rv 0.4 and Fy 50 give 0.3*11*0.4*50
                ' = 66.
                MyB.VcapXX = MyS.tw * (MyS.D - 2.0# * MyS.tf) * MyC.Rv * MyS.Fy
                MyB.VcapYY = 2.0# * MyS.tf * MyS.bf * MyC.Rv * MyS.Fy
            End If
            If MyS.IsChannel Then
                MyB.VcapXX = MyS.tw * (MyS.D - 2.0# * MyS.tf) * MyC.Rv * MyS.Fy
                MyB.VcapYY = 2.0# * MyS.tf * MyS.bf * MyC.Rv * MyS.Fy
            End If
            ' A Double in an If is tested for nonzero, so a zero capacity leaves its ratio at 0
            ' instead of dividing by zero. Shapes other than beams and channels keep whatever
            ' VcapXX and VcapYY MyB already held.
            If MyB.VcapXX Then RatioVX = Math.Abs(MyL.Vx) / MyB.VcapXX
            If MyB.VcapYY Then ratioVY = Math.Abs(MyL.Vy) / MyB.VcapYY
            ' The larger of the two directional ratios governs shear.
            MyB.StressCheckV = Math.Max(ratioVY, RatioVX)
            If MyU >= 2 Then
                MyS = MyS_B1
                MyL = MyL_B1
                ' The converter runs the other way, from base units back to the caller's units.
                MyUConvert = DetermineUnitConvertor(ModMain.UnitConvert(0), ModMain.UnitConvert(MyU - 1))
                If MyB.IncludeWeight = True Then
                    If MyU >= 2 Then
                        MxDL1 = MxDL1 * MyUConvert.M
                        MyDL1 = MyDL1 * MyUConvert.M
                    End If
                    MyL.MxDL = MxDL1
                    MyL.MyDL = MyDL1
                End If
                ' Results go back by dimension: moments by M, lengths by L, forces by F and
                ' stresses by fc.
                MyB.MaX = MyB.MaX * MyUConvert.M
                MyB.MaY = MyB.MaY * MyUConvert.M
                MyB.Lb = MyB.Lb * MyUConvert.L
                MyB.Lx = MyB.Lx * MyUConvert.L
                MyB.Ly = MyB.Ly * MyUConvert.L
                MyB.Pa = MyB.Pa * MyUConvert.F
                MyB.Fa = MyB.Fa * MyUConvert.fc
                MyB.Fbx = MyB.Fbx * MyUConvert.fc
                MyB.Fby = MyB.Fby * MyUConvert.fc
                MyB.VcapXX = (MyB.VcapXX * MyUConvert.F)
                MyB.VcapYY = (MyB.VcapYY * MyUConvert.F)
                CopyBeamCheck(MyB, MyB_B1, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks each member in turn. MyL, MyB and SteelMatIndex must have at least as many elements
    ''' as MyS. MyResult and IsCalculated are reallocated, so earlier results are cleared.
    ''' </summary>
    Public Sub Analyze_SteelBeamsMultiple(ByRef MyS() As SteelBeam, ByRef MyL() As BeamLoad, ByRef MyB() As Beam_Check, ByRef MyResult() As String, ByRef MyC As Steel_Code, ByRef MyU As Integer, ByRef SteelMatIndex() As Integer, ByRef IsDoubleChannelB As Boolean, ByRef IsCalculated() As Boolean)
        If MyS Is Nothing Then Exit Sub
        Dim i As Integer
        Dim n As Integer = MyS.GetUpperBound(0)
        ReDim IsCalculated(n)
        ReDim MyResult(n)
        ReDim IsCalculated(n)
        For i = 0 To n
            Try
                ' The first entry of the material's Ft table is used as yield stress, overriding
                ' any Fy on the section.
                MyS(i).Fy = ModMain.Steel(SteelMatIndex(i)).Ft(0)
                MyS(i).E = ModMain.Steel(SteelMatIndex(i)).E
                Analyze_SteelBeamComb(MyS(i), MyL(i), MyB(i), MyResult(i), MyC, MyU, SteelMatIndex(i), IsDoubleChannelB)
                IsCalculated(i) = True
            Catch ex As Exception
                IsCalculated(i) = False
            End Try
        Next i
    End Sub

    Public Sub DL_Moments(ByRef B As Beam_Check, w As Double, ByRef MxDL As Double, ByRef MyDL As Double)
        '****************************************
        'Updates MxDL and MyDL given Beam descriptions
        '****************************************
        Dim wX, wY, wA As Double
        ' With UseAngleA, the load is first projected by AnA. It is then split by AnB into a
        ' component for bending about X (wY) and one for bending about Y (wX).
        If B.UseAngleA Then
            wA = Math.Abs(w * Math.Cos(B.AnA * Math.PI / 180.0#))
        Else
            wA = w
        End If
        wY = Math.Abs(wA * Math.Cos(B.AnB * Math.PI / 180.0#))
        wX = Math.Abs(wA * Math.Sin(B.AnB * Math.PI / 180.0#))
        Dim t1, t2 As Double
        ' Uses the simple-span wL²/8. Example: w 0.05, AnB 0 and Lx 20 give MxDL = 0.05*400/8 =
        ' 2.5 and MyDL = 0.
        t1 = (wY * B.Lx ^ 2.0#) / 8.0# ' kip * (ft^2) 
        t2 = (wX * B.Ly ^ 2.0#) / 8.0# ' kip * (ft^2)
        MxDL = t1
        MyDL = t2
    End Sub

    ''' <summary>
    ''' Builds the ASD report text and fills MyB with Fa, Pa, Fbx, Fby, MaX, MaY and StressCheck.
    ''' Positive P is treated as compression.
    ''' </summary>
    Public Sub ASD_BeamCheck(ByRef MyS As SteelBeam, ByRef MyC As Steel_Code, ByRef MyL As BeamLoad, ByRef MyB As Beam_Check, ByRef MyResult As String)
        Dim fa As Double = MyL.P / MyS.A
        Dim MyeqC As String
        Dim SS As String
        Dim E1 As String
        Dim fbx, fby As Double
        ' Moments are changed from k-ft to in-kip and added as absolute values to the dead load.
        ' Example: Mx 50, MxDL 2.5 and Sxx 100 give 12*52.5/100 = 6.3 ksi.
        fbx = 12.0# * (Math.Abs(MyL.Mx) + Math.Abs(MyL.MxDL)) / MyS.Sxx
        fby = 12.0# * (Math.Abs(MyL.My) + Math.Abs(MyL.MyDL)) / MyS.Syy
        SS = "SECTION: " & MyS.Name & vbCrLf
        If MyS.IsBeam Then SS = SS & "Section is W or I beam" & vbCrLf
        If MyS.IsPipe Then SS = SS & "Section is pipe" & vbCrLf
        If MyS.IsCustom Then SS = SS & "Section is custom" & vbCrLf
        SS = SS & MyS.Section & vbCrLf
        E1 = E1 & SS & vbCrLf
        SS = "Dead Load Moments: " & "MxDL= " & CStr(Math.Round(MyL.MxDL, 2)) & " k-ft" & ", MyDL= " & CStr(Math.Round(MyL.MyDL, 2)) & " k-ft"
        E1 = E1 & SS & vbCrLf
        Dim WebAndFlangeC As Integer
        ' Tension is clamped to zero for the web limit. The flags this call sets on MyS must exist
        ' before the allowable-stress calls below read them.
        WebAndFlangeC = ASD_IsCompact(MyS, Math.Max(fa, 0.0#), MyS.WebIsCompact, MyS.FlangeIsCompact)
        If MyS.IsBeam Or MyS.IsChannel Or MyS.IsCustom Then
            Select Case MyS.WebIsCompact
                Case 0
                    SS = "Section has compact web"
                Case 1
                    SS = "Section has noncompact web"
                Case 2
                    SS = "Section has slender web"
            End Select
            E1 = E1 & SS & vbCrLf
            Select Case MyS.FlangeIsCompact
                Case 0
                    SS = "Section has compact flange"
                Case 1
                    SS = "Section has noncompact flange"
                Case 2
                    SS = "Section has slender flange"
            End Select
            E1 = E1 & SS & vbCrLf
        End If
        If MyS.IsPipe Then
            Select Case MyS.WebIsCompact
                Case 0
                    SS = "Pipe is compact"
                Case 1
                    SS = "Pipe is noncompact"
                Case 2
                    SS = "Pipe is slender"
            End Select
            E1 = E1 & SS & vbCrLf
        End If
        'KL /r
        SS = Check_KLR(MyS, MyL, MyB)
        E1 = E1 & SS
        If fa >= 0 Then
            E1 = E1 & "Axial Compression Stress, " & "fa= " & CStr(Math.Round(Math.Abs(fa), 2)) & " ksi" & vbCrLf
        Else
            E1 = E1 & "Axial Tensile Stress, " & "fa= " & CStr(Math.Round(Math.Abs(fa), 2)) & " ksi" & vbCrLf
        End If
        E1 = E1 & "Bending Stress in X-X, " & "fbx= " & CStr(Math.Round(Math.Abs(fbx), 2)) & " ksi" & vbCrLf
        E1 = E1 & "Bending Stress in Y-Y, " & "fby= " & CStr(Math.Round(Math.Abs(fby), 2)) & " ksi" & vbCrLf
        ' The sign of fa chooses between the compression and tension allowables.
        If fa >= 0 Then
            MyB.Fa = Fa_Comp_ASD(MyS, MyB, MyC, MyeqC)
            E1 = E1 & "All. Compression Fa= " & CStr(Math.Round(MyB.Fa, 2)) & " ksi" & ", Eq. " & MyeqC & vbCrLf
        Else
            MyB.Fa = Fa_Tens_ASD(MyS, MyB, MyC)
            E1 = E1 & "All. Tension Fa= " & CStr(Math.Round(MyB.Fa, 2)) & " ksi" & vbCrLf
        End If
        ' Pa is kept positive; MxULT_LRFD_3 and Mall_AASHTO_ALL divide by it.
        MyB.Pa = Math.Abs(MyB.Fa * MyS.A)
        ' Each call overwrites MyeqC, so the label printed right after a call belongs to that
        ' call.
        MyB.Fbx = FbX_ASD(MyS, MyB, MyC, MyeqC)
        E1 = E1 & "All. Bending Fbx= " & CStr(Math.Round(MyB.Fbx, 2)) & " ksi" & ", Eq. " & MyeqC & vbCrLf
        MyB.Fby = FbY_ASD(MyS, MyB, MyC, MyeqC)
        E1 = E1 & "All. Bending Fby= " & CStr(Math.Round(MyB.Fby, 2)) & " ksi" & ", Eq. " & MyeqC & vbCrLf
        ' Allowable moments in k-ft. Example: Fbx 30 and Sxx 100 give 250.
        MyB.MaX = MyB.Fbx * MyS.Sxx / 12.0#
        MyB.MaY = MyB.Fby * MyS.Syy / 12.0#
        ' The ratio is rounded to three decimals before the pass test, so 1.0004 reports as
        ' adequate.
        MyB.StressCheck = Math.Round(Check_SteelBeam_ASD(MyS, MyB, MyC, MyeqC, MyL.P, Math.Abs(MyL.Mx) + Math.Abs(MyL.MxDL), Math.Abs(MyL.My) + Math.Abs(MyL.MyDL)), 3)
        If MyB.StressCheck > 1.0# Then
            SS = ">1.0 Section not adequate."
        Else
            SS = "<=1.0 Section adequate."
        End If
        E1 = E1 & "Combined Stress Check= " & CStr(MyB.StressCheck) & " " & SS & " Eq. " & MyeqC & vbCrLf
        MyResult = E1
    End Sub

    ''' <summary>
    ''' Sets the web and flange flags (0 compact, 1 noncompact, 2 slender) and returns the worse of
    ''' the two.
    ''' </summary>
    Public Function ASD_IsCompact(ByRef MyS As SteelBeam, fa As Double, ByRef WebIsCompact As Integer, ByRef FlangeIsCompact As Integer) As Integer
        'Return values for compactness (WebIsCompact,FlangeIsComapct) for AISC: 0 for compact, 1 for noncompact, and 2 for slender
        FlangeIsCompact = 0
        WebIsCompact = 0
        Dim aA, bB, cC As Double
        If MyS.IsBeam Or MyS.IsChannel Or MyS.IsCustom Then
            Dim value1, value2, value3 As Double
            Dim r123 As Double
            value1 = MyS.bf / (MyS.tf)
            ' An I-shape flange is half its width, bf/2tf; a channel flange is its full width, bf/tf.
            If Not MyS.IsChannel Then value1 = value1 / 2.0#
            ' Flange limits for Fy 50: compact up to b/t 9.19 and noncompact up to 13.43.
            value2 = 65.0# / (MyS.Fy ^ 0.5)
            value3 = 95.0# / (MyS.Fy ^ 0.5)
            If value1 <= value2 Then
                FlangeIsCompact = 0
            ElseIf value1 > value2 And value1 <= value3 Then
                FlangeIsCompact = 1
            ElseIf value1 > value3 Then
                FlangeIsCompact = 2
            End If
            ' Web slenderness uses clear depth D-2k over tw.
            aA = (MyS.D - (2.0# * MyS.k)) / MyS.tw
            r123 = fa / MyS.Fy
            ' For low axial ratios the web limit drops as fa grows. At Fy 50 the limit is 90.5
            ' with fa 0 and about 77 with fa 2.
            If r123 <= 0.16 Then
                value2 = 640.0# * (1.0# - (3.74 * fa) / (MyS.Fy)) / MyS.Fy ^ 0.5
                If aA <= value2 Then
                    WebIsCompact = 0
                Else
                    WebIsCompact = 1
                End If
            ElseIf r123 > 0.16 Then
                value2 = 257.0# / (MyS.Fy ^ 0.5)
                If aA <= value2 Then
                    WebIsCompact = 0
                Else
                    WebIsCompact = 1
                End If
                aA = (MyS.T / MyS.tw)
                value3 = 760.0# / (MyS.Fy ^ 0.5)
                If aA <= value3 Then
                    WebIsCompact = 0
                Else
                    WebIsCompact = 2
                End If
            End If
        End If
        If MyS.IsPipe Then
            ' Pipes compare D/tP with 3330/Fy (66.6 at Fy 50) and give both flags the same value.
            aA = (MyS.D / MyS.tP)
            bB = 3330.0# / MyS.Fy
            If aA <= bB Then
                WebIsCompact = 0
                FlangeIsCompact = 0
            Else
                WebIsCompact = 1
                FlangeIsCompact = 1
            End If
        End If
        ASD_IsCompact = Math.Max(WebIsCompact, FlangeIsCompact)
    End Function

    ''' <summary>
    ''' Returns the X-axis allowable bending stress, with the equation label in MyEQ. The
    ''' compactness flags on MyS must already be set.
    ''' </summary>
    Public Function FbX_ASD(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code, ByRef MyEQ As String)
        Dim fb As Double
        '*****************************************************************
        If MyS.IsBeam Or MyS.IsChannel Or MyS.IsCustom Then
            'Return Value for allowable bending stress (fb) in X-X axis(MyB.Fbx)
            Dim J, Sx, ratio1, ratio2, ratio3, ratio4 As Double
            Dim RatioWebThickness As Double
            ' Here Sx is the flange area bf*tf, not a section modulus.
            Sx = MyS.bf * MyS.tf
            ' The two bracing limits are in inches and are divided by 12 to compare with Lb in
            ' feet. Example: bf 8, tf 0.5, D 12 and Fy 50 give min(86.0, 133.3)/12 ≈ 7.17 ft.
            ratio1 = (76.0# * MyS.bf) / (MyS.Fy ^ 0.5)
            ratio2 = (20000.0# / (MyS.D * MyS.Fy / Sx))
            ratio3 = Math.Min(ratio1, ratio2)
            ratio3 = ratio3 / 12.0#
            If MyB.Lb <= ratio3 Then
                ' Within the bracing limit the branches run in order: fully compact, then
                ' noncompact flange with compact web, then custom sections, then 0.6Fy.
                If MyS.WebIsCompact = 0 And MyS.FlangeIsCompact = 0 Then
                    fb = MyC.RbX * MyS.Fy
                    MyEQ = "ASD F1-1"
                ElseIf MyS.WebIsCompact = 0 And MyS.FlangeIsCompact = 1 And MyS.Fy <= 65 Then
                    fb = MyS.Fy * (0.79 - 0.002 * MyS.bf * MyS.Fy ^ 0.5 / (2 * MyS.tf))
                    MyEQ = "ASD F1-3"
                ElseIf MyS.IsCustom And MyS.Fy <= 65 And MyS.FlangeIsCompact = 1 Then
                    Dim Rpc As Double
                    RatioWebThickness = MyS.T / MyS.tw
                    ' Rpc falls below 1 only when T/tw exceeds 70.
                    If RatioWebThickness > 70 Then
                        Rpc = 4.05 / (RatioWebThickness ^ 0.46)
                    Else : Rpc = 1.0#
                    End If
                    fb = MyS.Fy * (0.79 - 0.002 * MyS.bf * (MyS.Fy / Rpc) ^ 0.5 / (2.0# * MyS.tf))
                    MyEQ = "ASD F1-4"
                Else
                    fb = 0.6 * MyS.Fy
                    MyEQ = "ASD F1-5"
                End If
            End If
            If MyB.Lb > ratio3 Then
                If MyS.WebIsCompact >= 0 Then
                    ' Cb is capped at 2.3 and written back to MyB.
                    MyB.Cb = Math.Min(MyB.Cb, 2.3)
                    Dim lamba_m1, lamba_m2, lambda_M As Double
                    lamba_m1 = ((102000.0# * MyB.Cb) / MyS.Fy) ^ 0.5 '102000Cb/Fy
                    lamba_m2 = ((510000.0# * MyB.Cb) / MyS.Fy) ^ 0.5 '510000Cb / Fy
                    lambda_M = (MyB.Lb * 12.0#) / MyS.rT
                    ' λ is Lb*12/rT. Example: Cb 1 and Fy 50 give bounds of about 45.2 and 101,
                    ' choosing F1-6 between them and F1-7 above.
                    If lamba_m1 <= lambda_M And lambda_M <= lamba_m2 Then
                        fb = (2.0# / 3.0# - (MyS.Fy * lambda_M ^ 2) / (1530000 * MyB.Cb)) * MyS.Fy
                        MyEQ = "ASD F1-6"
                    ElseIf lambda_M > lamba_m2 Then
                        fb = 170000.0# * MyB.Cb / (lambda_M ^ 2)
                        MyEQ = "ASD F1-7"
                    End If
                    Dim t1 As Double
                    ' The flange-area value replaces fb when larger; the result is then capped at
                    ' 0.6Fy.
                    t1 = (12000.0# * MyB.Cb) / ((MyB.Lb * 12.0#) * MyS.D / Sx)
                    If t1 > fb Then
                        fb = Math.Max(fb, t1)
                        MyEQ = "ASD F1-8"
                    End If
                    fb = Math.Min(fb, 0.6 * MyS.Fy)
                End If
            End If
        End If
        If MyS.IsPipe Then
            ' Return Value for allowable bending stress (fb) for tube or pipes
            If MyS.WebIsCompact = 0 Then
                fb = 0.66 * MyS.Fy
                MyEQ = "ASD F3-1"
            Else
                fb = 0.6 * MyS.Fy
                MyEQ = "ASD F3-3"
            End If
        End If
        FbX_ASD = fb
    End Function

    ''' <summary>
    ''' Returns the Y-axis allowable bending stress. Example for F2-3: bf 8, tf 0.5 and Fy 50 give
    ''' 50*(1.075-0.005*8*7.071) ≈ 39.6 ksi.
    ''' </summary>
    Public Function FbY_ASD(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code, ByRef MyEQ As String)
        Dim fb As Double
        'Return Value for allowable bending stress (fb) in Y-Y axis(MyB.Fby)
        If MyS.IsBeam Or MyS.IsChannel Then
            If MyS.FlangeIsCompact = 0 And MyS.Fy <= 65 Then
                fb = 0.75 * MyS.Fy
                MyEQ = "ASD F2-1"
            ElseIf MyS.FlangeIsCompact = 1 And MyS.Fy <= 65 Then
                fb = MyS.Fy * (1.075 - 0.005 * (0.5 * MyS.bf / MyS.tf) * MyS.Fy ^ 0.5)
                MyEQ = "ASD F2-3"
            Else
                fb = 0.6 * MyS.Fy
                MyEQ = "ASD F2-2"
            End If
        End If
        ' Custom sections always get 0.6Fy, whatever their flags.
        If MyS.IsCustom Then
            fb = 0.6 * MyS.Fy
            MyEQ = "ASD F2-2"
        End If
        'Return Value for allowable bending stress (fb) for tube or pipes
        If MyS.IsPipe Then
            If MyS.WebIsCompact = 0 Then
                fb = MyS.Fy * 0.66
                MyEQ = "ASD F3-1"
            Else
                fb = MyS.Fy * 0.6
                MyEQ = "ASD F3-3"
            End If
        End If
        FbY_ASD = fb
    End Function

    ''' <summary>
    ''' Uses the largest of three slenderness ratios. The first pairs Kx and Lb with rX, the others
    ''' use Ly with rY and Lx with rX.
    ''' </summary>
    Public Function Fa_Comp_ASD(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code, ByRef MyEQ As String)
        Dim fa As Double
        'Return Value for allowable compressive axial stress (fa)(MyB.Fa)
        Dim Lmax, KL As Double
        Lmax = Math.Max(MyB.Lx, MyB.Ly)
        Lmax = Math.Max(Lmax, MyB.Lb)
        Lmax = Lmax * 12.0#
        KL = MyB.Kx * MyB.Lb * 12.0# / (MyS.rX)
        Dim KL2 As Double
        KL2 = MyB.Ky * MyB.Ly * 12.0# / (MyS.rY)
        Dim KL3 As Double
        KL3 = MyB.Kx * MyB.Lx * 12.0# / (MyS.rX)
        KL = Math.Max(KL, KL2)
        KL = Math.Max(KL, KL3)
        Dim s As Double = KL

        Dim FaX1, fae As Double
        If MyS.IsBeam Or MyS.IsChannel Or MyS.IsCustom Then
            '*********************************************************
            If MyS.WebIsCompact <= 1 And MyS.FlangeIsCompact <= 1 Then
                Dim Cc As Double
                ' Cc divides inelastic from elastic buckling. E 29000 and Fy 50 give about 107.
                Cc = ((2 * Math.PI ^ 2 * MyS.E) / MyS.Fy) ^ 0.5
                If s < Cc Then
                    ' Example: s 50 with Cc 107 and Fy 50 gives 44.54/1.829 ≈ 24.35 ksi.
                    fa = ((1.0# - 0.5 * (s / Cc) ^ 2) * MyS.Fy) / (5 / 3 + 3 * s / (8 * Cc) - (s ^ 3) / (8 * Cc ^ 3))
                    MyEQ = "ASD E2-1"
                Else
                    fa = (12.0# * Math.PI ^ 2 * MyS.E) / (23.0# * s ^ 2)
                    MyEQ = "ASD E2-2"
                End If
            Else
                '*********************************************************
                Dim K3, MU3, RC3 As Double
                K3 = 1.0#
                MU3 = 0.3
                ' For slender elements the smaller of a plate-buckling estimate and the elastic
                ' column stress is used.
                RC3 = 0.425 * ((Math.PI ^ 2 * MyS.E * K3 ^ 0.5) / (12 * (1 - MU3 ^ 2) * ((MyS.D - 2 * MyS.k) / MyS.tw) ^ 2))
                FaX1 = (12.0# * Math.PI ^ 2 * MyS.E) / (23.0# * s ^ 2)
                fa = Math.Min(RC3, FaX1)
                MyEQ = "WARNING EQ. ASD C-B5-1 IS APPROX."
            End If
        End If
        If MyS.IsPipe Then
            If MyS.WebIsCompact <= 1 Then
                Dim Cc As Double
                Cc = ((2 * Math.PI ^ 2 * MyS.E) / MyS.Fy) ^ 0.5
                If s < Cc Then
                    fa = ((1.0# - 0.5 * (s / Cc) ^ 2) * MyS.Fy) / (5 / 3 + 3 * s / (8.0# * Cc) - (s ^ 3) / (8.0# * Cc ^ 3))
                    MyEQ = "ASD E2-1"
                Else
                    fa = (12.0# * Math.PI ^ 2 * MyS.E) / (23.0# * s ^ 2)
                    MyEQ = "ASD E2-2"
                End If
            Else
                Dim K3, MU3, RC3 As Double
                K3 = 1.0#
                MU3 = 0.3
                ' Pipes measure the plate ratio with (D-2tP)/tP.
                RC3 = 0.425 * ((Math.PI ^ 2 * MyS.E * K3 ^ 0.5) / (12 * (1 - MU3 ^ 2) * ((MyS.D - (2.0# * MyS.tP)) / (MyS.tP)) ^ 2))
                FaX1 = (12.0# * Math.PI ^ 2 * MyS.E) / (23.0# * s ^ 2)
                fa = Math.Min(RC3, FaX1)
                MyEQ = "WARNING EQ. ASD C-B5-1 IS APPROX."
            End If
        End If
        Fa_Comp_ASD = fa
    End Function

    Public Function Fa_Tens_ASD(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code)
        Fa_Tens_ASD = 0.6 * MyS.Fy
    End Function

    ''' <summary>
    ''' Mx and Myy arrive in k-ft and are changed to stresses with Sxx and Syy.
    ''' </summary>
    Public Function Check_SteelBeam_ASD(ByRef MyS As SteelBeam, ByRef MyB As Beam_Check, ByRef MyC As Steel_Code, ByRef MyEQ As String, P As Double, Mx As Double, Myy As Double) As Double
        'Check stress ratio
        Dim fa As Double
        Dim axc, fbx, fby As Double
        fa = P / MyS.A
        fbx = Math.Abs(Mx * 12.0# / MyS.Sxx)
        fby = Math.Abs(Myy * 12.0# / MyS.Syy)
        Dim ratio1, ratio2, ratio3, ratio, ratio4, CmY, KL_r2y As Double
        Dim F3 As Double
        If P >= 0.0# Then 'compression
            ratio1 = fa / MyB.Fa 'MyB.Fa, axial ALLOWABLE stress
            ' Only this middle band applies moment amplification. The larger of the amplified and
            ' yield-based sums governs.
            If ratio1 >= 0.15 And ratio1 <= 1.0# Then
                ratio4 = 118.4352528130723 * MyS.E / ((23.0# * ((MyB.Kx * MyB.Lx * 12.0#) / (MyS.rX)) ^ 2.0#))
                ratio2 = (MyB.CmX * fbx) / ((1.0# - fa / ratio4) * MyB.Fbx) 'ASD H-1
                KL_r2y = 118.4352528130723 * MyS.E / ((23.0# * ((MyB.Ky * MyB.Ly * 12.0#) / (MyS.rY)) ^ 2.0#))
                ratio3 = (MyB.CmY * fby) / ((1.0# - fa / KL_r2y) * MyB.Fby) 'ASD H-1
                ratio = ratio1 + ratio2 + ratio3
                MyEQ = "fa/Fa>=0.15 ASD H1-1"
                F3 = fa / (0.6 * MyS.Fy) + fbx / MyB.Fbx + fby / MyB.Fby
                If F3 > ratio Then
                    ratio = F3
                    MyEQ = "fa/Fa>=0.15 ASD H1-2"
                End If
            ElseIf ratio1 < 0.15 Then
                ratio2 = fbx / MyB.Fbx 'ASD H1-3, without Cm or amplification
                ratio3 = fby / MyB.Fby 'ASD H1-3
                ratio = ratio1 + ratio2 + ratio3
                MyEQ = "fa/Fa<=0.15 ASD H1-3"
            Else
                ratio = ratio1 + fbx / MyB.Fbx + fby / MyB.Fby
                MyEQ = "WARNING: AXIAL FORCE EXCEEDS MAX. ALLOWABLE"
            End If
        End If
        ' Tension uses a plain sum of ratios, with fa taken as its absolute value.
        If fa < 0 Then
            ratio = Math.Abs(fa) / MyB.Fa + fbx / MyB.Fbx + fby / MyB.Fby
            MyEQ = "TENSION ASD H2-2"
        End If
        Check_SteelBeam_ASD = ratio
    End Function
End Module
