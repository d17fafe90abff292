' Works on a wall element stage by stage: it builds a "variable" command that rescales bending
' stiffness when the wall section changes between stages, places the element's X from its section
' widths, copies element data, and computes structural capacity. CalculateCapacity calls the Caver
' and SteelWorld file generators where they apply, then CapacityDeepCalcs, then lagging design for
' every stage. CapacityDeepCalcs handles the active stages that neither Caver nor SteelWorld
' covers. It fills a temporary Wall through CopyToWall and CopyToWallResults, computes moment and
' shear capacity on it, and reads the results back with CopyWallCapToElement. Mcap_DIVIDE and
' Vcap_DIVIDE scale one stage's capacities by a factor.
Partial Module MOD_WallElements

    Partial Public Class WallElement

        '--------------------------------
        '-----------------------------------------------------
        'FAILURE
        '-----------------------------------------------------

        Function GenerateVariableThicknessCommand(ByRef ename As String, ByRef MyN As Integer, ByRef FirstAct As Integer, ByRef Estandard As Double, ByRef THstandard As Double, ByVal WSEC() As Wall, ByRef MyI As ProjectInformation, ByRef tempScalcWall As String, ByRef tempSpace1 As String, ByRef MC() As StructuralMaterial, ByRef MST() As StructuralMaterial) As String
            ' A negative FirstAct means there is no first active stage, so no command or comment
            ' is produced and the function returns Nothing.
            If FirstAct < 0 Then
                tempScalcWall = Nothing
                Exit Function
            End If
            Dim AdjustStiffness As Boolean
            Dim Ifac As Double
            Dim tempcommand As String
            Dim tempcomment As String
            Dim Nprop As Integer
            Dim E1 As Double
            Dim THstage1 As Double
            Dim TempMat As String
            '-----------------------------------
            AdjustStiffness = False
            Ifac = 1.0#
            '-----------------------------------
            If MyN > FirstAct Then
                If IsActive(MyN) = True Then
                    If IsActive(MyN - 1) = True Then
                        If Not WallProperty(MyN) = WallProperty(MyN - 1) Then
                            AdjustStiffness = True
                            Nprop = WallProperty(MyN)
                        End If
                    Else
                        AdjustStiffness = True
                        Nprop = WallProperty(MyN)
                    End If
                End If

            End If

            If AdjustStiffness = True Then
                'HERE THE PROPERTIES CHANGE
                tempcomment = tempSpace1 & "* Wall element " & ename & " stiffness adjusted in stage " & MyN & vbCrLf
                ' Reads the material for the stage's section; E1 is used after this call as the
                ' new modulus, and TempMat is not read later.
                WINPARA_SetDefaultWallMaterial(WSEC(WallProperty(MyN)), WallIndex, TempMat, E1, MC, MST)
                THstage1 = PAR_GEN_WALL_TH(WSEC(Nprop), E1, MyI.UnitSystem, MyI, tempcomment, tempSpace1)

                ' Bending stiffness scales with E times the cube of thickness, so the factor is
                ' the modulus ratio times the cubed thickness ratio, relative to the reference
                ' Estandard and THstandard, rounded to 5 decimals. For example, equal moduli with
                ' THstage1 = 0.6 and THstandard = 0.5 give 1.2^3 = 1.728.
                Ifac = Math.Round(E1 / Estandard * (THstage1 / THstandard) ^ 3, 5)
                tempcomment = tempcomment & tempSpace1 & "* Inertia adjusted by Factor = (EstandardNew / Estandard) x (THnew / THstandard) ^ 3" & vbCrLf
                tempcomment = tempcomment & tempSpace1 & "*                     Factor = (" & Math.Round(E1, 3) & "/" & Math.Round(Estandard, 3) & ") x (" & Math.Round(THstage1, 5) & "/" & Math.Round(THstandard, 5) & ")^ 3 = " & Ifac & vbCrLf

                ' The command text has the form "variable <name> <factor>" followed by a line
                ' break.
                tempcommand = "variable " & ename & " " & Ifac & vbCrLf

            End If
            ' The explanatory comment lines are returned through tempScalcWall; when no adjustment
            ' is made they were never assigned.
            tempScalcWall = tempcomment

            ' When no adjustment is made, tempcommand is never assigned, and VB treats Nothing as
            ' equal to "", so Nothing is returned.
            If tempcommand = "" Then Return Nothing
            Return tempcommand
        End Function


        ''' <summary>
        ''' Sets the element's X from the reference wall MyWREF according to PositionOption. Option
        ''' 3 keeps the current X untouched.
        ''' </summary>
        Sub ExaminePosition(ByRef MyWREF As Wall, ByRef WSEC() As Wall)
            'Check wall polygon limits
            If PositionOption = 3 Then Exit Sub
            Dim x_base As Double
            x_base = MyWREF.X
            Dim Maxlim As Double
            Maxlim = 0
            ' Maxlim is the far edge of the reference wall. For types 0, 2 and 3 it includes the
            ' pile offset when that is enabled. For example, X = 10, W = 2 and PileOffset = 0.5
            ' with the offset used give 12.5.
            Select Case MyWREF.WallType
                Case 0, 2, 3
                    If MyWREF.UsePileOffset = False Then
                        Maxlim = x_base + MyWREF.W
                    Else
                        Maxlim = x_base + MyWREF.W + MyWREF.PileOffset
                    End If
                Case 1
                    Maxlim = x_base + MyWREF.W
                Case 4
                    Maxlim = x_base + MyWREF.W
                Case 5, 6
                    Maxlim = x_base + MyWREF.W
            End Select

            Dim W0 As Double
            W0 = 0
            ' W0 is the width of the section used in stage 0. The choice to add the pile offset
            ' follows MyWREF.UsePileOffset, not the stage-0 section's own flag.
            Select Case WSEC(WallProperty(0)).WallType
                Case 0, 2, 3
                    If MyWREF.UsePileOffset = False Then
                        W0 = WSEC(WallProperty(0)).W
                    Else
                        W0 = WSEC(WallProperty(0)).W + WSEC(WallProperty(0)).PileOffset
                    End If
                Case 1, 4, 5, 6
                    W0 = WSEC(WallProperty(0)).W

            End Select

            ' Option -1 puts the element W0 to the left of the base, 0 at the base, 1 at the far
            ' edge and 2 at the base plus Xoff. Any other value leaves X unchanged.
            Select Case PositionOption
                Case -1
                    X = x_base - W0
                Case 0
                    X = x_base
                Case 1
                    X = Maxlim
                Case 2
                    X = x_base + Xoff
                Case 3

            End Select

        End Sub

        ''' <summary>
        ''' Copies the scalar settings and the per-stage IsActive and WallProperty arrays from W1 to
        ''' W2. Result and capacity arrays such as P, MultL and StressCheck are not copied.
        ''' </summary>
        Sub Copy(ByVal W1 As WallElement, ByRef W2 As WallElement)
            W2.Name = W1.Name
            W2.WallIndex = W1.WallIndex
            W2.Xoff = W1.Xoff
            W2.X = W1.X
            W2.Top = W1.Top
            W2.Bottom = W1.Bottom
            W2.L = W1.L
            W2.PositionOption = W1.PositionOption
            W2.IsSlave = W1.IsSlave
            W2.FIX_ROT_top = W1.FIX_ROT_top
            W2.FIX_ROT_bot = W1.FIX_ROT_bot
            W2.FIX_TR_top = W1.FIX_TR_top
            W2.FIX_TR_bot = W1.FIX_TR_bot
            '---------------------------------------------------------------------------------------
            Dim IUB As Integer
            Dim i As Integer

            '--- IsActive() ---------------------------------------------------------------------
            Try
                ' GetUpperBound throws when W1 has no IsActive array; that case is turned into -1.
                IUB = W1.IsActive.GetUpperBound(0)
            Catch ex As Exception
                IUB = -1
            End Try

            If IUB >= 0 Then
                ' W2 gets new arrays sized to W1's IsActive, so the copies do not share storage
                ' with W1. WallProperty is expected to have at least as many entries as IsActive.
                ReDim W2.IsActive(IUB)
                ReDim W2.WallProperty(IUB)

                For i = 0 To IUB
                    W2.IsActive(i) = W1.IsActive(i)
                    W2.WallProperty(i) = W1.WallProperty(i)
                Next

            Else
                ' With no source stages, W2's stage arrays are cleared so no data from an earlier
                ' use of W2 remains.
                Try
                    Erase W2.IsActive
                    Erase W2.WallProperty
                Catch ex As Exception
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Runs every capacity route for this element in design section DSindex. Errors from the
        ''' in-house calculation are shown in a message box and the lagging step still runs.
        ''' </summary>
        Sub CalculateCapacity(ByVal iWEL As Integer, ByRef UserSoilCodeIndex1 As Integer, ByRef DS As DesignSection, ByRef DSindex As Integer, ByRef CC As ConcreteCode)

            Dim CV_R As New CaverConcrete
            Dim WorkDir As String

            Dim Zak_FileCode As String
            ' Caver files are written only when the concrete code enables Caver. The file code has
            ' the form "DSindex-WEiWEL", for example "3-WE5".
            If CC.UseCaver Then
                '--------------------------------------------------------------------------
                'CAVER CODES
                '-------------------------
                'Construct the file name with full path
                WorkDir = ParentDirectory & "cavr\tempfiles\"
                ' A user setting redirects temporary files from the program folder to a separate
                ' directory; SteelWorld follows the same rule below.
                If WriteTemporaryFilesInMyDocuments Then WorkDir = CaverTempFilesDirectory

                '-------------------------
                'POSTFIX FOR FILE CODE
                Zak_FileCode = CStr(DSindex) & "-WE" & CStr(iWEL)
                Call CV_R.GenerateFiles_DesignSectionOneWallElement(Me, WallSections, iWEL, Concrete, RebarSteel, CC, WorkDir, DSindex, Zak_FileCode, UserSoilCodeIndex1, DS)

            End If
            '---------------------------------------------------------------------------
            'STEEL CODES - STEELWORLD
            Dim TemplateFilesOK, TemplatefileOK As Boolean
            Dim SW As New SteelWorld
            Dim myFileCode As String
            TemplatefileOK = False
            'MKCWORLD -------------------------------------------------------------------------------
            Dim STL_Required As String
            ' Besides returning the code string, this call sets TemplateFilesOK, which gates
            ' SteelWorld file generation here.
            STL_Required = SW.SetSteelCodeString(DS.MySteelCode, TemplateFilesOK, TemplatefileOK)
            If SW.WallElementUsesSteel(Me, WallSections) Then
                If TemplateFilesOK Then
                    Dim SteelWorldDir As String
                    SteelWorldDir = ParentDirectory & "stlw\tempfiles\"
                    If WriteTemporaryFilesInMyDocuments Then SteelWorldDir = SteelWorldTempFiles
                    ' The SteelWorld file code uses an underscore instead of a dash, for example
                    ' "3_WE5".
                    myFileCode = CStr(DSindex) & "_WE" & CStr(iWEL)
                    Call SW.GenerateFiles_WallElementOneElementPerStage(DS, DSindex, Steel, SteelWorldDir, myFileCode, WallIndex, True, UserSoilCodeIndex1, Me, iWEL, WallSections)
                End If

            End If

            Try
                Call CapacityDeepCalcs(DS, DSindex, CC, WallSections, UserSoilCodeIndex1)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try


            Dim FS_temp As Double = 1.0#
            Dim FS_temp2 As Double = 1.0#

            Dim UserCode_Temp As General_SoilCode
            ReDim UserCode_Temp.S(0)


            '----------------------------------------------------------------------------------
            'LAGGING CAPACITY
            Dim NSTAGES As Integer
            Dim isT As Integer
            Dim UseFS As Boolean

            ' For each stage, the wall factor comes from the stage first and is replaced by the
            ' user soil code's F_Wall when that code enables it. FS_temp2 then takes the larger of
            ' this and F_DriveEarth when F_DriveEarth exceeds 1. For example, F_Wall 1.5 with
            ' F_DriveEarth 1.8 gives 1.8.
            Try
                NSTAGES = DS.Stages.GetUpperBound(0)
                For isT = 0 To NSTAGES

                    UseFS = False
                    If DS.Stages(isT).UseWallFS Then
                        UseFS = True
                        FS_temp = DS.Stages(isT).FS_STR_Wall
                    End If

                    Call Return_TempUserCode(isT, DS, UserSoilCodeIndex1, UserCode_Temp)
                    If UserCode_Temp.S(0).UseWallFS Then
                        UseFS = True
                        FS_temp = UserCode_Temp.S(0).F_Wall
                    End If

                    FS_temp2 = FS_temp
                    If UserCode_Temp.S(0).F_DriveEarth > 1.0# Then
                        FS_temp2 = Math.Max(FS_temp2, UserCode_Temp.S(0).F_DriveEarth)
                    End If


                    ' An exception in any stage ends the loop for the remaining stages without a
                    ' message.
                    Call Lagging_DesignWallElement(Me, WallSections, DS.MyWall(WallIndex), isT, DS.Stages(isT), TimberLaggingSections, ConcreteLaggingSections, DS.ProjectInfo, UseFS, FS_temp2)
                Next isT

            Catch ex As Exception
            End Try

        End Sub


        ''' <summary>
        ''' A first pass marks each active stage as Caver, SteelWorld or in-house. Only in-house
        ''' stages are computed and written back, so capacities already produced by the other routes
        ''' are left alone.
        ''' </summary>
        Sub CapacityDeepCalcs(ByRef DS As DesignSection, ByRef DSindex As Integer, ByRef CC As ConcreteCode, ByRef WSEC() As Wall, ByVal UserSoilCodeIndex1 As Integer)

            Dim iST, NSTAGES As Integer
            Dim WpropIndex As Integer

            '----------------------------------------------------------------------------------
            NSTAGES = DS.Stages.GetUpperBound(0)
            Dim USE_DEEPCALC(NSTAGES) As Boolean
            Dim USE_CAVER(NSTAGES) As Boolean
            Dim use_steel(NSTAGES) As Boolean
            Dim UserCode_Temp As General_SoilCode
            Dim CV_R As New CaverConcrete
            Dim SW As New SteelWorld
            Dim TemplateFilesOK, TemplatefileOK As Boolean
            Dim STL_Required As String

            Dim FS_temp As Double
            Dim UseFS_lat As Boolean

            '-----------------------------------
            'WALL ELEMENT UNITS ARE USC
            'So no need to make transformation
            Dim WE_METRIC As Boolean = False
            '-----------------------------------
            Dim D As Double
            '--------------------------------------------------------------------------------------------------
            'STEEL CODES - STEELWORLD
            STL_Required = SW.SetSteelCodeString(DS.MySteelCode, TemplateFilesOK, TemplatefileOK)
            '--------------------------------------------------------------------------------------------------
            Dim AnyDeepCalc As Boolean
            Dim TempWall As Wall
            For iST = 0 To NSTAGES
                If Not IsActive(iST) Then Continue For
                WpropIndex = WallProperty(iST)
                'CAVER CODES
                USE_CAVER(iST) = CV_R.WallUsesRConcrete(WSEC(WpropIndex), WE_METRIC, D, DS.ProjectInfo)
                ' A reinforced concrete stage counts as Caver only when the code enables Caver;
                ' otherwise it falls through to the in-house calculation.
                If USE_CAVER(iST) Then USE_CAVER(iST) = CC.UseCaver

                If TemplateFilesOK Then
                    use_steel(iST) = SW.WallUsesSteel(WSEC(WpropIndex), 4.0#, STL_Required)
                End If

                'Stages checked by neither Caver nor SteelWorld are calculated here
                If Not USE_CAVER(iST) And Not use_steel(iST) Then
                    USE_DEEPCALC(iST) = True
                    AnyDeepCalc = True
                End If

            Next

            ' When every active stage is covered by Caver or SteelWorld, nothing more is needed
            ' and no buffer is built.
            If Not AnyDeepCalc Then Exit Sub

            '----------------------------------------------------------------------------------
            Dim i As Integer
            Dim NWPTS As Integer
            Dim WY() As Double

            NWPTS = EL.GetUpperBound(0)
            ReDim WY(NWPTS)

            ReDim UserCode_Temp.S(0)

            'ΔΙΑΒΑΖΟΥΜΕ ΜΕΣΑ ΣΤΟ BUFFER WALL
            Call CopyToWall(TempWall)
            ' Wall index 0 reads stage data from DS.Stages and passes 0 to CopyWall. Other walls
            ' read DS.StagesR and pass 1. The two branches are otherwise the same.
            If WallIndex = 0 Then
                For iST = 0 To NSTAGES
                    If Not IsActive(iST) Then Continue For
                    If Not USE_DEEPCALC(iST) Then Continue For

                    FS_temp = 1.0#
                    UseFS_lat = False
                    If DS.Stages(iST).UseWallFS Then
                        UseFS_lat = True
                        FS_temp = DS.Stages(iST).FS_STR_Wall
                    End If

                    Call Return_TempUserCode(iST, DS, UserSoilCodeIndex1, UserCode_Temp)
                    If UserCode_Temp.S(0).UseWallFS Then
                        UseFS_lat = True
                        FS_temp = UserCode_Temp.S(0).F_Wall
                    End If

                    TempWall.iExc(iST) = Find_iExc(TempWall, DS.Stages(iST))
                    ' WY holds the axial force at each node for this stage and is passed to both
                    ' capacity updates.
                    For i = 0 To NWPTS
                        WY(i) = P(i, iST)
                    Next

                    WpropIndex = WallProperty(iST)
                    ' Loads the stage's section properties into the buffer, then its materials and
                    ' this stage's P, M and V results, before the moment and shear capacities are
                    ' computed.
                    Call CopyWall(WallSections(WpropIndex), TempWall, 0, False, False, False, False, False, DS, False, 0, False, False, False, 0, False)
                    ''-----------------------------------------------------------------------------------------------------------------
                    PassWallMat(TempWall, Steel, Concrete, RebarSteel)
                    Call CopyToWallResults(TempWall, iST)
                    TempWall.Nd = EL.GetUpperBound(0)
                    Call Update_WallCapacity_M(TempWall, WY, iST, DS.MyInfo, WallIndex, DS.Stages(iST), DS, Concrete, RebarSteel, UseFS_lat, FS_temp)
                    Call Update_WallCapacity_V(TempWall, WY, iST, DS.MyInfo.UnitSystem, DS, WallIndex, UseFS_lat, FS_temp, DS.ConcCodeIndex)

                Next
            Else
                For iST = 0 To NSTAGES
                    If Not IsActive(iST) Then Continue For
                    If Not USE_DEEPCALC(iST) Then Continue For

                    FS_temp = 1.0#
                    UseFS_lat = False
                    If DS.Stages(iST).UseWallFS Then
                        UseFS_lat = True
                        FS_temp = DS.Stages(iST).FS_STR_Wall
                    End If

                    Call Return_TempUserCode(iST, DS, UserSoilCodeIndex1, UserCode_Temp)
                    If UserCode_Temp.S(0).UseWallFS Then
                        UseFS_lat = True
                        FS_temp = UserCode_Temp.S(0).F_Wall
                    End If

                    TempWall.iExc(iST) = Find_iExc(TempWall, DS.StagesR(iST))
                    For i = 0 To NWPTS
                        WY(i) = P(i, iST)
                    Next

                    WpropIndex = WallProperty(iST)
                    Call CopyWall(WallSections(WpropIndex), TempWall, 0, False, False, False, False, False, DS, False, 0, False, False, False, 1, False)
                    ''-----------------------------------------------------------------------------------------------------------------
                    PassWallMat(TempWall, Steel, Concrete, RebarSteel)
                    'Take the number of wall nodal points
                    TempWall.Nd = EL.GetUpperBound(0)
                    Call CopyToWallResults(TempWall, iST)
                    Call Update_WallCapacity_M(TempWall, WY, iST, DS.MyInfo, WallIndex, DS.StagesR(iST), DS, Concrete, RebarSteel, UseFS_lat, FS_temp)
                    Call Update_WallCapacity_V(TempWall, WY, iST, DS.MyInfo.UnitSystem, DS, WallIndex, UseFS_lat, FS_temp, DS.ConcCodeIndex)

                Next
            End If


            ' Copies back only the in-house stages, leaving the element's other capacity columns
            ' as they were.
            For iST = 0 To NSTAGES
                If USE_DEEPCALC(iST) Then Call CopyWallCapToElement(TempWall, iST)
            Next

        End Sub


        ''' <summary>
        ''' Resizes the target wall's arrays to (nodes, stages), using EL for the node bound and
        ''' IsActive for the stage bound. ReDim discards earlier contents, so results must be copied
        ''' in afterwards. For example, 11 nodes and 4 stages give P(10, 3).
        ''' </summary>
        Sub CopyToWall(ByRef myW As Wall)
            Dim i As Integer
            Dim j As Integer
            Dim IUB As Integer
            Dim IUBE As Integer = EL.GetUpperBound(0)

            IUB = IsActive.GetUpperBound(0)
            'ΔΗΜΙΟΥΡΓΕΙΑ ΣΤΟ ΒΑSE WALL
            ReDim myW.IsActive(IUB)
            ReDim myW.iSur(IUB)
            ReDim myW.iExc(IUB)

            ReDim myW.P(IUBE, IUB)
            ReDim myW.PaxialCapCompressionGEO(IUBE, IUB)
            ReDim myW.PaxialCapCompressionGEO_DES(IUBE, IUB)
            ReDim myW.PaxialCapTensionGEO(IUBE, IUB)
            ReDim myW.PaxialCapTensionGEO_DES(IUBE, IUB)
            ReDim myW.PaxialBearingCap(IUB)
            ReDim myW.PaxialBearingCap_DES(IUB)

            ReDim myW.EL(IUBE)
            ReDim myW.M(IUBE, IUB)
            ReDim myW.VI(IUBE, IUB)
            ReDim myW.VJ(IUBE, IUB)

            ReDim myW.MultL(IUBE, IUB)
            ReDim myW.MultR(IUBE, IUB)
            ReDim myW.VultL(IUBE, IUB)
            ReDim myW.VultR(IUBE, IUB)

            ReDim myW.StressCheck(IUBE, IUB)
            ReDim myW.StressCheckV(IUBE, IUB)

            ReDim myW.StressCheckM(IUBE, IUB)
            ReDim myW.SlabIndex(IUBE)
            ReDim myW.DoNotUseBaseWall(IUBE, IUB)

            myW.Top = Top
            ' Length is derived as Top minus Bottom; Bottom itself is not set on the target.
            myW.L = Top - Bottom
            '-------------------------------------------------------------------
            For i = 0 To IUB
                myW.IsActive(i) = IsActive(i)
            Next


            'TWRA PERNAME THN ELEVATION APO TO CHISEL STA APOTELESMATA
            For j = 0 To IUBE
                myW.EL(j) = EL(j)
            Next

        End Sub


        ''' <summary>
        ''' Copies one stage column of axial force, moment (MI into M) and shears into a wall
        ''' already sized by CopyToWall.
        ''' </summary>
        Sub CopyToWallResults(ByRef MyW As Wall, ByRef iST As Integer)

            Dim IUB As Integer
            Dim i As Integer
            IUB = EL.GetUpperBound(0)
            For i = 0 To IUB
                MyW.P(i, iST) = P(i, iST)
                MyW.M(i, iST) = MI(i, iST)
                MyW.VI(i, iST) = VI(i, iST)
                MyW.VJ(i, iST) = VJ(i, iST)
            Next


        End Sub


        ''' <summary>
        ''' Loops over the buffer's nodes, so this element's capacity arrays must have at least that
        ''' many rows. All moment, shear and stress-check values for stage iST are overwritten.
        ''' </summary>
        Sub CopyWallCapToElement(ByRef W As Wall, ByRef iST As Integer)


            Dim IUB As Integer
            Dim i As Integer

            IUB = W.EL.GetUpperBound(0)

            For i = 0 To IUB
                MultL(i, iST) = W.MultL(i, iST)
                MultR(i, iST) = W.MultR(i, iST)
                VultL(i, iST) = W.VultL(i, iST)
                VultR(i, iST) = W.VultR(i, iST)
                StressCheck(i, iST) = W.StressCheck(i, iST)
                StressCheckM(i, iST) = W.StressCheckM(i, iST)
                StressCheckV(i, iST) = W.StressCheckV(i, iST)
            Next i
        End Sub


        ''' <summary>
        ''' Same as CopyWallCapToElement but limited to shear values, leaving moment capacity and
        ''' the moment and combined stress checks untouched.
        ''' </summary>
        Sub CopyWallCapToElementShearOnly(ByRef W As Wall, ByRef iST As Integer)


            Dim IUB As Integer
            Dim i As Integer

            IUB = W.EL.GetUpperBound(0)

            For i = 0 To IUB
                VultL(i, iST) = W.VultL(i, iST)
                VultR(i, iST) = W.VultR(i, iST)
                StressCheckV(i, iST) = W.StressCheckV(i, iST)
            Next i
        End Sub

        ''' <summary>
        ''' Divides the left and right moment capacities of stage MyN at every node by FS. For
        ''' example, 300 with FS 1.5 becomes 200. Calling it twice divides twice.
        ''' </summary>
        Sub Mcap_DIVIDE(ByVal MyN As Integer, ByVal FS As Double)
            Dim IUB As Integer
            Dim i As Integer

            IUB = MI.GetUpperBound(0)
            For i = 0 To IUB
                MultL(i, MyN) = MultL(i, MyN) / FS
                MultR(i, MyN) = MultR(i, MyN) / FS
            Next

        End Sub


        Sub Vcap_DIVIDE(ByVal MyN As Integer, ByVal FS As Double)
            Dim IUB As Integer
            Dim i As Integer

            ' The node count is taken from VI's first dimension, and the left and right shear
            ' capacities of stage MyN are divided by FS in the same way as the moment capacities.
            IUB = VI.GetUpperBound(0)
            For i = 0 To IUB
                VultL(i, MyN) = VultL(i, MyN) / FS
                VultR(i, MyN) = VultR(i, MyN) / FS
            Next


        End Sub

    End Class
End Module
