' Sorts a Wall into one integer class from its type code and its reinforcement, concrete and
' beam-shape flags. It also declares the DesignSection value type, which holds a section's
' settings, loads, stages, walls and results in one record. DetermineWallTypeClassInteger keeps no
' state and only reads the wall given to it, so its result depends on nothing but that wall's
' fields.
Imports NORNETO.ModMain
Partial Module MOD_DesignSections

#Region "INTERNAL ONLY CLASSES"
    Partial Public Class WallTypeClass
        ''' <summary>
        ''' Branches on WallType first, then UseReinforcement, then Beam.IsPipe, then
        ''' Beam.IsChannel, so an earlier test masks the later ones: a reinforced type 0 wall yields
        ''' 6 or 0 whatever its beam is. MyW is passed ByRef but is only read here.
        ''' </summary>
        Public Function DetermineWallTypeClassInteger(ByRef MyW As Wall) As Integer
            Select Case MyW.WallType
                Case 0
                    If MyW.UseReinforcement Then
                        If MyW.UsePlainConcrete Then
                            Return (6)
                        Else
                            Return (0)
                        End If
                    Else
                        ' A beam flagged as both pipe and channel counts as a pipe, because IsPipe
                        ' is tested first. FillWConcrete is consulted only for type 0, so types 2
                        ' and 3 give one pipe result either way.
                        If MyW.Beam.IsPipe = True Then
                            If MyW.FillWConcrete = True Then
                                Return (3)
                            Else
                                Return (2)
                            End If

                        Else
                            If MyW.Beam.IsChannel = False Then
                                Return (1)
                            Else
                                'channel
                                If MyW.UseDoubleChannel = True Then
                                    Return (4)
                                Else
                                    Return (5)
                                End If

                            End If
                        End If

                    End If

                ' Types 1, 4 and 6 return a fixed class without looking at any flag.
                Case 1
                    Return (7)
                Case 2
                    ' Example: WallType 2, no reinforcement, not a pipe, a single channel goes
                    ' false here, false at 51, false at 54, false at 58 and returns 13.
                    If MyW.UseReinforcement Then
                        If MyW.UsePlainConcrete Then
                            Return (11)
                        Else
                            Return (8)
                        End If
                    Else

                        If MyW.Beam.IsPipe = True Then
                            Return (10)
                        Else
                            If MyW.Beam.IsChannel = False Then
                                Return (9) 'normal case
                            Else
                                'channel
                                If MyW.UseDoubleChannel = True Then
                                    Return (12)
                                Else
                                    Return (13)
                                End If

                            End If
                        End If

                    End If


                ' Type 3 repeats the type 2 decision order with its own values, 14 to 19.
                Case 3
                    If MyW.UseReinforcement Then
                        If MyW.UsePlainConcrete Then
                            Return (18)
                        Else
                            Return (14)
                        End If
                    Else
                        If MyW.Beam.IsPipe = True Then
                            Return (16)
                        Else
                            If MyW.Beam.IsChannel = False Then
                                Return (15) 'normal case
                            Else
                                'channel
                                If MyW.UseDoubleChannel = True Then
                                    Return (17)
                                Else
                                    Return (19)
                                End If

                            End If
                        End If

                    End If
                Case 4
                    Return (20)
                ' Type 5 skips the reinforcement test entirely, so UseReinforcement and
                ' UsePlainConcrete have no effect on its result of 21 to 24.
                Case 5
                    If MyW.Beam.IsPipe = True Then
                        Return (22)
                    Else
                        If MyW.Beam.IsChannel = False Then
                            Return (21) 'normal case
                        Else
                            'channel
                            If MyW.UseDoubleChannel = True Then
                                Return (23)
                            Else
                                Return (24)
                            End If

                        End If
                    End If
                Case 6
                    Return (25)
                Case 7
            End Select
        End Function
    End Class
#End Region
#Region "DESIGN SECTION STRUCTURE"
    ''' <summary>
    ''' A value type: assigning one DesignSection to another copies its scalar fields, but every
    ''' array field and TabContainer is a reference, so both copies share those contents unless they
    ''' are cloned. A new instance starts with numbers at 0, Booleans False, strings and arrays
    ''' Nothing.
    ''' </summary>
    Structure DesignSection
        Public Name As String
        Public AngleFromY As Double
        Public Nstages As Integer
        Public StageCur As Integer
        Public CalculationState As Integer
        Public ProjectInfo As MODprojectInfo.ProjectInformation
        Public MyInfo As MODprojectInfo.ProjectInformation
        Public GlobalXY As MODgraphs.GraphSetting
        Public SurfaceSettings() As MODgraphs.DataSeriesSettings
        Public WaterSettings() As MODgraphs.DataSeriesSettings
        Public LayerLineSettings() As MODgraphs.DataSeriesSettings
        ''' <summary>
        ''' MyWall, MyWallIndex, MyRT_WallIndex and UseRT_Wall are separate arrays, and nothing in
        ''' this structure keeps their lengths equal, so code that pairs them by index has to size
        ''' them together.
        ''' </summary>
        Public MyWall() As Wall
        Public MyWallIndex() As Integer
        Public MyRT_WallIndex() As Integer
        Public UseRT_Wall() As Boolean
        ''' <summary>
        ''' Stages and StagesR share the Stage type but are independent arrays with their own
        ''' bounds.
        ''' </summary>
        Public Stages() As Stage
        Public StagesR() As Stage
        Public UseRightWall As Boolean
        Public Water() As MODwater.GroundWater
        Public LineLoads() As LineLoad
        Public MomentLoads() As MOD_PARATIE.MomentLoad
        Public PrescribedLoads() As MOD_PrescribedConditions.PrescribedLoad
        Public Surcharges() As Surcharge
        Public SlopeSR() As MOD_SlopeStabl.SlopeSearch
        Public Surfaces() As ModBorings.Surface
        Public Supports() As Support
        Public WaleBeams() As MOD_WaleBeams.WaleBeam
        Public RT_Wal() As MOD_RT_WALL.RT_Wall

        Public ReqWall() As Wall
        ''' <summary>
        ''' Declared with the type-suffix form Boolean(), which is the same one-dimensional Boolean
        ''' array as the other array fields; it and ReqWall are not tied in length here.
        ''' </summary>
        Public ReqWall_IsDetermined As Boolean()
        Public DEEP_RED() As MOD_Redesign.DEEP_Redesign

        ''' <summary>
        ''' The code and index fields in this group are plain Integers with no range enforced by the
        ''' structure.
        ''' </summary>
        Public MySteelCode As Integer
        Public MySupportSteelCodeALL As Integer
        Public MySupportSteelCodeULT As Integer
        Public UseServiceConcreteCodeIfApplicable As Boolean

        ''' <summary>
        ''' BuildingUsed and FootingUsed are two-dimensional, so they need a ReDim with both bounds
        ''' before any element is read or set.
        ''' </summary>
        Public BuildingUsed(,) As Boolean
        Public FootingUsed(,) As Boolean
        Public SteelCodeIndex As Integer
        Public ConcCodeIndex As Integer
        Public MySupportConcCodeALL As Integer
        Public MySupportConcCodeULT As Integer
        Public BoringIndex As Integer
        Public Auto_Redesign_Supports As Boolean
        Public Auto_Redesign_Wall As Boolean
        Public Auto_Redesign_Toe As Boolean
        Public Auto_SoilKp As Boolean
        Public Auto_SoilKp_Caquot As Boolean
        Public Auto_SoikKo_Paratie As Boolean
        Public PARATIE_Mesh As Double
        Public PARATIE_Iterations As Integer
        Public STAT_nITER As Integer
        Public STAT_Confidence As Double
        Public STAT_Use As Boolean
        Public STAT_AutoSTRconfidence As Boolean
        Public Soil_Changes() As MOD_PARATIE.SOIL_CHANGE
        Public IsCalculated As Boolean
        Public UseSlopeFSforClough As Boolean
        Public STRmax As Double
        Public ControlESP As Boolean
        Public UseSoilBonds As Boolean
        ''' <summary>
        ''' Holds a live Windows Forms TabPage, so every copy of the structure refers to the same
        ''' control.
        ''' </summary>
        Public TabContainer As System.Windows.Forms.TabPage
        Public SizeStandard As Integer
        Public CopyParatieDirectory As Boolean
        Public MAT_Changes() As MOD_Materials.MaterialChange
        Public AutoTiebackMethod As Integer
        Public AutoTiebackZuser As Double
        Public UseActualKpEquationsInParatie As Boolean
        Public MyWarnings() As MOD_Warnings.Warning
        Public UpdateBitmapsNow As Boolean
        Public UpdateDetectionPathsNow As Boolean
        Public StackDiagramsTypeL As Integer
        Public StackDiagramsTypeR As Integer
        Public LinkToDesignSection As Boolean
        Public LinkIndex As Integer
        Public IncludeInReport As Boolean
        Public UseLoadCombination As Boolean
        Public LoadCombinationIndex As Integer
        Public OptionSolveUntilStage As Boolean
        ''' <summary>
        ''' Nothing in this structure ties this number to OptionSolveUntilStage or to the length of
        ''' Stages.
        ''' </summary>
        Public OptionSolveUntilStageNumber As Integer

        Public DoNotPerformStructuralDesign As Boolean
        Public ExamineHighSeismicReinfRequire As Boolean
        Public Crack_AllowWidth_ShortTerm As Double
        Public Crack_AllowWidth_LongTerm As Double
        Public SoilNails() As MOD_SlopeStabl.SoilNail
        Public AllowMultipleWallBeams() As Boolean
        Public WallElements() As MOD_WallElements.WallElement
        Public UseCustomLineMode As Boolean
        Public LayerLines() As ModBorings.SurfaceLine
        Public PorePressureLines() As ModBorings.SurfaceLine
        Public UserDrivingSide As Boolean
        Public ProblemType As Integer
        Public OptionNoTension As Boolean
        Public CustomSoilLineTablePosition As Integer
        Public UseCustomResultAxisElevation As Boolean
        Public CustomAxisElevationDifference As Double
        ''' <summary>
        ''' Mmax, Rmax and FSslope are plain Doubles that start at 0 until assigned.
        ''' </summary>
        Public Mmax As Double
        Public Rmax As Double
        Public FSslope As Double
        Public MSEwalls() As MOD_MSE.MSEwall
        Public SoilReinforcements() As MOD_SoilReinforcement.SoilReinforcement
        Public SoilNailFacings() As MOD_SlopeStabl.SoilNailFacing
    End Structure
#End Region
End Module
