' Runs one construction stage of the conventional analysis for one wall and records the results on
' the stage and design-section objects. CalculateStage first puts the stage's code factors into
' case 0 of tempUserCode. It then finds the driving side and computes water pressures and vertical
' soil stresses. Next it adds each kind of surcharge from module-level collections (Footings,
' Buildings, UniformAreaSurcharges, PointLoads, Vehicles), runs the conventional method and the
' basal stability check, and advances the progress bar. IterateStage_1 gives a stage cantilever
' springs when it has no active supports. Update_TXTbox puts each new message at the top of a text
' box.
Imports VB = Microsoft.VisualBasic
Imports System.Xml 'needed for XMLdocument
Imports System.Math
Imports System.Double
Imports ZedGraph 'needed for excel and zed graph
Imports CBIOS4NET
Imports DeepEx
Imports System.Globalization     '  <- the neccessary import
Imports System.Net.Mail
Imports System.Reflection


Partial Module ModMain
    '------------------------------------------------------------------------------
    ' This module contains all the subroutines needed for reading input, 
    '    calculating deep excavations and plotting output graphs
    '   Variables in this module are Global and retain their value between module calls

#Region "Calculation Modules (Core Calculations)"
    ''' <summary>
    ''' This Subroutine is used to perform the actual calculations for each stage.
    ''' This includes the Conventional mode of calculation
    ''' </summary>
    ''' <param name="MyN">Stage number</param>
    ''' <param name="MyW">Wall class including all wall data</param>
    ''' <param name="MyST">Stage data</param>
    ''' <param name="MyB">Boring data, including Healthy Rock Depth</param>
    ''' <param name="DS_Index">Allways set this value to 0, added to avoid compilation error</param>
    ''' <param name="MyGWT">Groundwater data</param>
    ''' <param name="MyI">Project information</param>
    ''' <param name="MySoils">Soil data</param>
    ''' <remarks>This Subroutine is called from within a loop counting the stages</remarks>

    Public Sub CalculateStage(ByVal MyN As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef MySP() As Support,
     ByRef MyGWT As GroundWater, ByRef MyB As Boring, ByRef MyI As ProjectInformation, ByVal Windex As Integer, ByRef MySoils() As Soil,
     ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef TXT_Up As TextBox,
     ByRef ImpactFromWallIndex As Integer, ByRef DS_Index As Integer, ByRef TXT_MSG As TextBox, ByRef PBAR As System.Windows.Forms.ProgressBar, ByRef PBARbase As Integer, ByRef UseCustomLineMode As Boolean)

        Dim i As Integer
        Dim Disp_SpringIndex As Integer
        Dim SoilCodeIndex As Integer, SoilCodeCase As Integer
        Dim Msg As String, TEXTLOAD As String
        Dim DriveIndex As Integer
        Dim BasalMsg As String
        ' Passed to Calculate_BasalFSIndex as the two-tab indentation used when it builds the
        ' basal stability text.
        Dim LoadSpacer As String = vbTab + vbTab
        ' Never assigned in this routine, so it reaches Calculate_BasalFSIndex with its default
        ' value of 0 unless that call changes it.
        Dim AE_DS_Step As Double

        MyScratch.WriteMSG("***********************************************************************************")
        MyScratch.WriteMSG("***********************************************************************************")

        ' Any exception while building or showing the start message is swallowed, so logging
        ' cannot stop the stage calculation.
        Try
            'CheckIF DesignSection
            If DS.UseRightWall = False Then
                Msg = "Start Conventional analysis, Stage No. " & CStr(MyN) & ", name: " & MyST.Name & vbCrLf
            Else
                If Windex = 0 Then
                    Msg = "Start Conventional analysis, Left wall, Stage No. " & CStr(MyN) & ", name: " & MyST.Name & vbCrLf
                ElseIf Windex = 1 Then
                    Msg = "Start Conventional analysis, Right wall, Stage No. " & CStr(MyN) & ", name: " & MyST.Name & vbCrLf
                End If
            End If
            MyScratch.WriteMSG("        " & Msg)
            Update_TXTbox(TXT_MSG, Msg)
        Catch ex As Exception

        End Try

        'Store Original UserCode Parameters
        Dim tempUserCode_driveEarth As Double = 1.0, tempUserCode_RES As Double = 1.0, tempUserCode_STAB As Double = 1.0, tempUserCode_gdSTAB As Double = 1.0
        ' These factors and the four above start at 1.0. A stage that uses neither a single soil
        ' code nor multiple codes therefore writes 1.0 into every factor of case 0 below.
        Dim tempUserCode_EQ As Double = 1.0, tempUserCode_LPfavor As Double = 1.0, tempUserCode_LVfavor As Double = 1.0
        tempUserCode.S(0).F_HYDgDST = 1.0 'always 1.0 for conventional
        Dim UseCodeIndex As Integer
        ' With a single code, the factors come from the global SoilCodes table, chosen by the
        ' stage's SoilCode_Index and SoilCode_Case.
        If MyST.SoilCode_Use = True And MyST.UseMultipleCodes = False Then
            tempUserCode_driveEarth = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_DriveEarth
            tempUserCode_STAB = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_gSTAB
            tempUserCode_RES = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_RES
            tempUserCode_gdSTAB = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_gDSTAB
            tempUserCode_EQ = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_EQ
            tempUserCode_LPfavor = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_LPfavor
            tempUserCode_LVfavor = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_LVfavor
        ElseIf MyST.UseMultipleCodes = True Then
            ' With multiple codes, the current values of case 0 are read back, so the write-back
            ' below leaves them as they were.
            tempUserCode_driveEarth = tempUserCode.S(0).F_DriveEarth 'was set to 1.0 at beginning, returned below
            tempUserCode_STAB = tempUserCode.S(0).F_gSTAB
            tempUserCode_gdSTAB = tempUserCode.S(0).F_gDSTAB
            tempUserCode_RES = tempUserCode.S(0).F_RES
            tempUserCode_EQ = tempUserCode.S(0).F_EQ
            tempUserCode_LPfavor = tempUserCode.S(0).F_LPfavor
            tempUserCode_LVfavor = tempUserCode.S(0).F_LVfavor
            ' UseCodeIndex is 0 on every path, since its default is also 0. It is passed to the
            ' footing, building, uniform, point and vehicle load routines.
            UseCodeIndex = 0
        End If
        'Change to Stage Safety Factors
        'These was chagned to be taken from the Stage Code
        tempUserCode.S(0).F_gDSTAB = tempUserCode_gdSTAB
        ' Case 0 of the working code now holds this stage's factors. Every later call in this
        ' routine receives that tempUserCode.
        tempUserCode.S(0).F_gSTAB = tempUserCode_STAB
        tempUserCode.S(0).F_RES = tempUserCode_RES
        tempUserCode.S(0).F_DriveEarth = tempUserCode_driveEarth
        'Change to Stage Force Factors
        tempUserCode.S(0).F_EQ = tempUserCode_EQ
        tempUserCode.S(0).F_LPfavor = tempUserCode_LPfavor
        tempUserCode.S(0).F_LVfavor = tempUserCode_LVfavor

        ' This test reads the design section's stage record rather than MyST. When it is true,
        ' Return_TempUserCode is called for case 0 after the manual copy above.
        If DS.Stages(MyN).SoilCode_Use = True And DS.Stages(MyN).UseMultipleCodes = False Then
            SoilCodeIndex = DS.Stages(MyN).SoilCode_Index
            SoilCodeCase = DS.Stages(MyN).SoilCode_Case
            Call Return_TempUserCode(MyN, DS, 0, tempUserCode)
        End If
        'Calculate Drive side
        Try
            ' i is still 0 here, because no loop has run yet. If DrivingSide throws, the error is
            ' ignored and DriveIndex stays 0 for every surcharge routine below.
            DriveIndex = DrivingSide(i, MyW, MyST, DS.Stages(MyN), MyGWT, MyB, MyI.UnitSystem, MySoils, tempUserCode, DS, Windex, UseCustomLineMode)
        Catch ex As Exception

        End Try
        'Print Results
        MyScratch.WriteSoilCodeCaseTable(tempUserCode, 0)

        '3.0 Calculate water pressures
        'this is only done once for each TIE-BACK (or BRACE level)
        If DS.UseRightWall = False Then
            ' With a single wall, water pressures for the stage come from this wall's own stage
            ' and groundwater data.
            Call Calculate_WaterPressures(MyN, MyW, MyST, MyGWT, MyB, MyI, MySoils, tempUserCode, DS, UseCustomLineMode)
        End If

        ' With two walls, groundwater mode 3 computes both walls together, but only on the
        ' left-wall pass (Windex 0), and then copies the flow-net flag to the right stage. On the
        ' right-wall pass under mode 3 no water calculation is made here. Any other mode computes
        ' each wall separately.
        If DS.UseRightWall = True Then

            If MyGWT.Mode(MyN) = 3 And Windex = 0 Then
                Call Calculate_WaterPressures_2WALLS(MyN, DS.MyWall, DS.Stages(MyN), DS.StagesR(MyN),
                                                 DS.Water(0), DS.Water(1), MyB, Windex, DS.ProjectInfo, MySoils, tempUserCode,
                                                DS, UseCustomLineMode)
                DS.StagesR(MyN).FlowNetIsCalculated = DS.Stages(MyN).FlowNetIsCalculated

            ElseIf MyGWT.Mode(MyN) <> 3 Then
                Call Calculate_WaterPressures(MyN, MyW, MyST, MyGWT, MyB, MyI, MySoils, tempUserCode, DS, UseCustomLineMode)
            End If

        End If

        ' Vertical soil stresses are computed after the water pressures and before any surcharge
        ' routine runs.
        Calculate_VerticalStresses_Soil(MyN, MyW, MyB, MyST, MyGWT, MyI.UnitSystem, MySoils, DS.ProjectInfo, DS, Windex, UseCustomLineMode,
                                            tempUserCode, True)


#Region "3.2 Calculating Surcharge Loads"
        Dim Use_FavorableLoadFactor As Boolean = MyST.FlowNetIsCalculated

        'reactivate all supports if used in Multi-Anchored Wall with "Only at spring" Mode
        Call Activate_Springs(MyN, MyW, MyST, DS, Windex)
        ' Calculate SV supports that produce Pre-Tensioning
        SV_Springs(MyN, MyW)

        'Reset surcharges
        Call Reset_Surcharges(MyN, MyW)


        'Calculate Line Surcharge Loads
        Try
            ' Each surcharge type has its own Try. An exception in one type is logged as a "No
            ' ..." line and the remaining types still run. For example, GetUpperBound on an array
            ' that was never created throws, while an empty array gives -1 and the loop simply
            ' does nothing.
            MyScratch.WriteMSG(vbCrLf & vbTab & "3.2.A. Line Surcharges Calculations")

            ' Every surcharge routine in this stage receives the same trailing False and 1.0
            ' arguments, along with DriveIndex and the shared TEXTLOAD string.
            Call Calculate_LineSurcharges(MyN, MyW, MyST, Windex, DS, tempUserCode, Nothing, TEXTLOAD, DriveIndex, False, 1.0, MyST.UseElasticityRigidityEquations)
        Catch ex1 As Exception
            MyScratch.WriteMSG(vbTab & "No Line Loads")
        End Try

        'Calculate Strip Surcharge Loads
        Try
            MyScratch.WriteMSG(vbCrLf & vbTab & "3.2.B. Strip Surcharges Calculations")


            Call Calculate_StripSurcharges(MyN, MyW, MyST, Windex, DS, tempUserCode, Nothing, TEXTLOAD, DriveIndex, False, 1.0, True, False, MyST.UseElasticityRigidityEquations)

        Catch ex1 As Exception
            MyScratch.WriteMSG(vbTab & "No Strip Loads")
        End Try

        'Calculate Wall Surcharge Loads
        Try
            MyScratch.WriteMSG(vbCrLf & vbTab & "3.2.C. Wall Surcharges Calculations")


            Call Calculate_WallSurcharges(MyN, MyW, MyST, Windex, DS, tempUserCode, Nothing, TEXTLOAD, DriveIndex, False, 1.0)

        Catch ex1 As Exception
            MyScratch.WriteMSG(vbTab & "No Wall Surcharges")
        End Try

        'Calculate Footing Stresses
        Try 'try is needed for when no borings of DS is global variable
            MyScratch.WriteMSG(vbCrLf & vbTab & "3.2.D. Footing Stresses Calculations")
            Call Calculate_FootingStressesOnWall(Footings, MyW, MyST, MyN, DS, tempUserCode, UseCodeIndex, TEXTLOAD, DriveIndex, False, 1.0)
        Catch ex As Exception
            MyScratch.WriteMSG(vbTab & "No Footings are present")
        End Try

        'Calculate Building Stresses
        Dim Building_Load_Factor As Double = 1.0
        ' The outer Try encloses the whole loop. An exception from one building's load factor or
        ' surcharge stops all later buildings, while a relief-load failure only skips that
        ' building's relief load.
        Try
            MyScratch.WriteMSG(vbCrLf & vbTab & "3.2.D. Building Stresses Calculations")
            For i = 0 To Buildings.GetUpperBound(0)
                If Buildings(i).IsActive(MyN) = True Then
                    Building_Load_Factor = 1.0
                    ' The factor returned for this building scales its surcharge through
                    ' Calculate_BuildingSurchargeOnWall. The 1.0 assigned just before it is always
                    ' overwritten.
                    Building_Load_Factor = LoadFactor_Building(MyN, Buildings(i), i, DS, MyST, tempUserCode, UseCodeIndex, TEXTLOAD, DriveIndex, False, 1.0)
                    MyScratch.WriteMSG(vbCrLf & vbTab & "3.2.D." & CStr(i) & ". Building " & (CStr(i) & " Stresses"))
                    Call Calculate_BuildingSurchargeOnWall(MyN, Buildings(i), Buildings(i).Foot, MyW, MyB, MyST, DS, Building_Load_Factor)


                    Try
                        ' Relief load is added only for buildings that request it. Its inner Try
                        ' logs a failure and lets the building loop continue.
                        If Buildings(i).IncludeReliefLoad = True Then
                            Call CALC_BuildingReliefLoad(MyN, Buildings(i), MyW, MyST, MyB, MyGWT, MyI.UnitSystem, MySoils, DS)
                        End If
                    Catch ex As Exception
                        MyScratch.WriteMSG(vbCrLf & vbTab & "The building does not include Relief Load")
                    End Try
                End If
            Next
        Catch ex As Exception
            MyScratch.WriteMSG(vbTab & "No building stresses")
        End Try

        'Calculate Uniform surcharge loads: "Uniform Area Surcharges CLASS"
        MyScratch.WriteMSG(vbCrLf & vbTab & "3.2.E. Uniform Area Surcharges Calculations")
        'Calculate Uniform area surcharges on wall loads
        Try
            MyScratch.WriteMSG(vbCrLf & vbTab & "3.2.E.1 Uniform area surcharges on wall Calculations")

            ' The Try wraps the loop, so an exception on surcharge i skips every uniform surcharge
            ' after it for this stage.
            For i = 0 To UniformAreaSurcharges.GetUpperBound(0)
                Call UniformSurcharge_PlaceToWall(MyN, UniformAreaSurcharges(i), MyST, MyW, Windex, MyI.UnitSystem,
                                                  tempUserCode, UseCodeIndex,
                                                  i, DS, DriveIndex,
                                                  TEXTLOAD, False, 1.0)

            Next
        Catch ex1 As Exception
            MyScratch.WriteMSG(vbTab & "No Uniform area surcharges on wall")
        End Try

        'Calculate point-load loads
        Try
            MyScratch.WriteMSG(vbCrLf & vbTab & "3.2.E.2 Point loads on wall Calculations")
            ' The same rule applies here: an exception on one point load ends the loop for the
            ' point loads that follow.
            For i = 0 To PointLoads.GetUpperBound(0)
                Call PointLoad_PlaceToWall(MyN, PointLoads(i), MyST, MyW, Windex, MyI.UnitSystem,
                                           tempUserCode, UseCodeIndex,
                                           DS, DriveIndex, TEXTLOAD, i, False, 1.0)

            Next i
        Catch ex As Exception
            MyScratch.WriteMSG(vbTab & "No point loads on wall")
        End Try

        'Calculate Vehicle surcharge loads
        Try
            MyScratch.WriteMSG(vbCrLf & vbTab & "3.2.E.3 Vehicle surcharges Calculations")
            ' Vehicles follow the same pattern, with one Try around the whole list.
            For i = 0 To Vehicles.GetUpperBound(0)
                Call Vehicle_PlaceQxToWall(MyN, Vehicles(i), MyST, MyW, Windex, MyI.UnitSystem,
                                           tempUserCode, UseCodeIndex,
                                           DS, DriveIndex, TEXTLOAD, i, False, 1.0)

            Next i
        Catch ex As Exception
            MyScratch.WriteMSG(vbTab & "No Vehicle surcharges")
        End Try
#End Region

#Region "3.3 Add Water Pressures to loads"
        ' Hydraulic safety uses case 0 of the code after the stage factors are in place. It and
        ' SetUp_SPRpressures run after all surcharge routines and before Conventional_Method.
        Call Calculate_FShyd_SimpleFlow(MyN, MyST, MyW, MyGWT, tempUserCode.S(0), MyI)
        Call SetUp_SPRpressures(MyN, MyW, MyST)

#End Region

#Region "4 Calculate Sheetpile Wall"
        'Calculate pressure from  Wall
        If MyST.UseConventional = True Then
            ' The conventional method runs only when the stage asks for it. Its base wall moments
            ' are then distributed to the wall elements of wall Windex, and a failure in that
            ' distribution is ignored.
            Call Conventional_Method(MyN, MyW, MyST, MySP, MyGWT, MyB, MyI, Windex, MySoils, tempUserCode, DS, TXT_Up, ImpactFromWallIndex, DS_Index, UseCodeIndex, TEXTLOAD, UseCustomLineMode)
            Try
                Call DS.WallElements(0).DistributeBaseWallMomentsToElements(DS.MyWall(Windex), Windex, DS.WallElements, WallSections, MyN, DS.ProjectInfo, True, True)
            Catch ex As Exception

            End Try
        End If
#End Region

        Try
            BasalMsg = ""
            ' On the left or single-wall pass, MyST is passed as both stage arguments. On the
            ' right-wall pass, the design section's left-stage record is passed as the second one.
            ' FS_BasalIsCalculated is true only when the check was requested and raised no
            ' exception.
            If MyST.Calculate_BasalFS = True Then
                If Windex = 0 Then
                    MyST.FS_BasalStability = Calculate_BasalFSIndex(MyN, MyW, MyB, MyST, MyST, MyGWT, MyI,
                                                                    MySoils, tempUserCode, DS, AE_DS_Step, UseCustomLineMode, BasalMsg, LoadSpacer)
                End If
                If DS.UseRightWall = True And Windex = 1 Then
                    MyST.FS_BasalStability = Calculate_BasalFSIndex(MyN, MyW, MyB, MyST, DS.Stages(MyN), MyGWT, MyI,
                                                                    MySoils, tempUserCode, DS, AE_DS_Step, UseCustomLineMode, BasalMsg, LoadSpacer)
                End If
                MyST.FS_BasalIsCalculated = True
            Else
                MyST.FS_BasalIsCalculated = False
            End If
        Catch ex As Exception
            MyST.FS_BasalIsCalculated = False
        End Try
        ' BasalMsg holds any text produced by the basal check and is written to the log only when
        ' it is not empty.
        If Not BasalMsg = "" Then
            MyScratch.WriteMSG(BasalMsg)
        End If

        Try
            If DS.UseRightWall = False Then
                ' The completion message mirrors the start message: left or right wall is named
                ' only when two walls are used.
                Msg = "Completed Conventional analysis, Stage No. " & CStr(MyN) & ", name: " & MyST.Name & vbCrLf
            Else
                If Windex = 0 Then
                    Msg = "Completed Conventional analysis, Left wall, Stage No. " & CStr(MyN) & ", name: " & MyST.Name & vbCrLf
                ElseIf Windex = 1 Then
                    Msg = "Completed Conventional analysis, Right wall, Stage No. " & CStr(MyN) & ", name: " & MyST.Name & vbCrLf
                End If
            End If
            MyScratch.WriteMSG(vbCrLf & vbTab & Msg)
            MyScratch.WriteMSG("**********************************************************************" & vbCrLf)

            Update_TXTbox(TXT_MSG, Msg)
        Catch ex As Exception

        End Try
        'refrish prgress bar
        UpdateProgressBar(PBAR, PBARbase + MyN + 1)
        ' The bar was just set to PBARbase + MyN + 1; for example, PBARbase 10 and stage 2 give 12
        ' + 1 = 13. Refresh repaints it at once.
        PBAR.Refresh()
        ' The stage is marked calculated even when some of the steps above caught and logged an
        ' exception.
        MyST.IsCalculated = True

    End Sub
    ''' <summary>
    ''' Prepares springs for a stage. If the wall has no supports, or none is active in stage MyN,
    ''' cantilever springs are set up; otherwise nothing is done.
    ''' </summary>
    Public Sub IterateStage_1(ByVal MyN As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef MySP() As Support,
     ByRef MyGWT As GroundWater, ByRef MyB As Boring, ByRef MyI As ProjectInformation, ByRef DS As DesignSection)
        Dim i As Integer
        Dim IsFirstStage As Boolean = False
        ' Stage 1 is treated as the first stage when the cantilever springs are set up.
        If MyN = 1 Then IsFirstStage = True
        Dim Num_Springs As Integer
        ' GetUpperBound throws on an array that was never created, which is caught as -1. An empty
        ' array also returns -1, so both cases lead to the cantilever branch.
        Try
            Num_Springs = MySP.GetUpperBound(0)
        Catch ex As Exception
            Num_Springs = -1
        End Try

        'Check if springs
        If Num_Springs = -1 Then
            'Cantilver wall
            Call CantileverWall_Springs(MyN, MyW, IsFirstStage, MyST, MyI.UnitSystem, DS)
        Else
            For i = 0 To Num_Springs
                ' The first support active in this stage jumps past the cantilever call, so the
                ' routine ends without changing springs.
                If MySP(i).IsActive(MyN) = True Then GoTo NextSection
            Next
            ' This is reached only when the loop found no support active in stage MyN.
            Call CantileverWall_Springs(MyN, MyW, IsFirstStage, MyST, MyI.UnitSystem, DS)
            Exit Sub
NextSection:
        End If

    End Sub
#End Region


    ''' <summary>
    ''' Each message is put before the existing text, so the newest appears first. Refresh repaints
    ''' the box at once, and the message string itself is not changed.
    ''' </summary>
    Public Sub Update_TXTbox(ByRef TXTB As TextBox, ByRef TXT As String)

        TXTB.Text = TXT & TXTB.Text
        TXTB.Refresh()
    End Sub

End Module
