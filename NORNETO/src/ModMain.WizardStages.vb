' Builds a wall model from the wizard form's text boxes, check boxes and grid. Wizard_GetMyWall
' parses the wall and beam values and sets the wall's type class. WizardModelDimensions sets the
' unit system, the model window and the axis limits in DS. WizardStages then reads DS.MyWall(0),
' DS.Supports and the left and right extents in INF. From these it builds every stage's left and
' right ground surface, marks which supports are active in each stage and fills the per-stage
' groundwater in GWT. Numeric entries go through CDbl, which throws on empty or non-numeric text;
' only WizardStages catches such errors.
Partial Module ModMain

    ''' <summary>
    ''' Parses the wall entries into MyW1 and then assigns MyW1 to W. Nothing here catches a CDbl
    ''' failure, so bad text reaches the caller as an exception. The water-side value starts equal
    ''' to the active-side value.
    ''' </summary>
    Public Sub Wizard_GetMyWall(ByRef FRM As FRM_Wizard, ByRef W As Wall, ByRef MyW1 As Wall, ByRef MyI As MODprojectInfo.ProjectInformation)
        '
        ' SHEET PILE WALL
        '
        MyW1.S = CDbl(FRM.TXT_Swall.Text)
        MyW1.Sact = CDbl(FRM.TXT_Sact.Text)
        MyW1.Swater = MyW1.Sact
        MyW1.Spass = CDbl(FRM.TXT_Spas.Text)
        MyW1.Top = CDbl(FRM.TXT_Top.Text)
        MyW1.L = CDbl(FRM.TXT_Hwall.Text)
        '
        ' BEAM
        '
        Dim MyConv As Double = MyI.ConvLD

        ' Both beam dimensions get the same value, the wall's S scaled by the project's ConvLD
        ' factor. For example, S = 0.6 with a factor of 2 gives 1.2 for both Bf and Bw.
        MyW1.Diaphragm(0).Bf = MyW1.S * MyConv
        MyW1.Diaphragm(0).Bw = MyW1.S * MyConv
        '
        W = MyW1
        '
        Dim WTC As New WallTypeClass
        ' The class index is computed after the assignment to W, so it sees the values parsed
        ' above.
        W.WallTypeClassIndex = WTC.DetermineWallTypeClassInteger(W)
        '
        If W.WallType = 0 Then
            ' For WallType 0 the water-side value is replaced by Beam.bf converted with ConvDX and
            ' rounded to 3 decimals. Other wall types keep the Sact value set earlier.
            W.Swater = System.Math.Round(W.Beam.bf * MODprojectInfo.GeneralInfo.ConvDX, 3)
        End If
    End Sub
    ''' <summary>
    ''' Computes the model window from the wall top, the wall height and the width B. MyU = 1
    ''' selects feet labels and rounding to steps of 10. Any other value selects metre labels with
    ''' steps of 2 and 5.
    ''' </summary>
    Public Sub WizardModelDimensions(ByRef W As Wall, ByVal FRM As FRM_Wizard, ByRef DS As DesignSection, ByRef MyU As Integer)
        '
        Dim D1, D2, D3, D4 As Double
        '
        Dim Wall_Top As Double = CDbl(FRM.TXT_Top.Text)
        Dim Wall_Height As Double = CDbl(FRM.TXT_Hwall.Text)
        '
        If FRM.CHK_ModelHalf.Checked = True Then
            ' With the half-model box checked the right edge is half the width; otherwise it is
            ' the full width.
            D4 = CDbl(FRM.TXT_B.Text) / 2
        Else
            D4 = CDbl(FRM.TXT_B.Text)
        End If

        If MyU = 1 Then
            ' VB's Int rounds toward negative infinity, so negative values round further down.
            ' Example with height 30 and top 0: D3 = -Int(55/10)*10 = -50, D1 = 10*Int(20/10) =
            ' 20, and D2 = 10*Int(-60/10) = -60.
            D3 = -Int(((Wall_Height * 1.5) + 10.0) / 10.0) * 10.0
            D1 = 10.0 * Int((Wall_Top + 20.0) / 10.0)
            D2 = 10.0 * Int((Wall_Top - Wall_Height - 30.0) / 10.0)
            DS.MyInfo.UnitSystem = 1
            DS.ProjectInfo.UnitSystem = 1
            DS.GlobalXY.Xtitle = "X (ft)"
            DS.GlobalXY.Ytitle = "Y (ft)"
        Else
            ' Metric example with height 10 and top 0: D3 = -Int(17/2)*2 = -16, D1 = 5*Int(10/5)+5
            ' = 15, and D2 = 5*Int(-15/5)-5 = -20.
            D3 = -Int(((Wall_Height * 1.5) + 2.0) / 2.0) * 2.0
            D1 = 5.0 * Int(((Wall_Top + 10.0)) / 5.0) + 5.0
            D2 = 5.0 * Int((Wall_Top - Wall_Height - 5.0) / 5.0) - 5.0
            DS.MyInfo.UnitSystem = MyU
            DS.ProjectInfo.UnitSystem = MyU
            DS.GlobalXY.Xtitle = "X (m)"
            DS.GlobalXY.Ytitle = "Y (m)"
        End If

        ' The reset happens before the copy into MyInfo, so MyInfo takes the reset values. The
        ' extents are written afterwards, so the reset cannot overwrite them.
        MODprojectInfo.ResetProjectInfo(DS.ProjectInfo, MyU)

        DS.MyInfo = DS.ProjectInfo
        DS.MyInfo.Left = D3
        DS.MyInfo.Right = D4
        DS.MyInfo.Top = D1
        DS.MyInfo.Bottom = D2
        DS.ProjectInfo.Left = DS.MyInfo.Left
        DS.ProjectInfo.Right = DS.MyInfo.Right
        DS.ProjectInfo.Top = DS.MyInfo.Right
        DS.ProjectInfo.Bottom = DS.MyInfo.Bottom
        ' This whole-structure assignment leaves ProjectInfo holding MyInfo's values, including
        ' all four extents.
        DS.ProjectInfo = DS.MyInfo

        ' The axis limits repeat the same four edges: D3 on the left, D4 on the right, D1 at the
        ' top and D2 at the bottom.
        DS.GlobalXY.Xmax = D4
        DS.GlobalXY.Xmin = D3
        DS.GlobalXY.Ymax = D1
        DS.GlobalXY.Ymin = D2

    End Sub
    ''' <summary>
    ''' Resizes S to one entry per stage and builds each stage's ground surfaces. It then sets the
    ''' per-stage support activation and calls Update_Calc_CommandNewDS for each stage that has an
    ''' active support, and finally fills GWT. Errors inside the main block are shown in a message
    ''' box, and the right-wall water copy at the end still runs.
    ''' </summary>
    Public Sub WizardStages(ByRef FRM As FRM_Wizard, ByRef S() As Stage, ByRef INF As MODprojectInfo.ProjectInformation, ByRef GWT As MODwater.GroundWater, ByRef DS As DesignSection, ByRef UseConvB As Boolean, ByRef UseParatieB As Boolean)
        Dim TS As Integer
        Dim ACTIVE_SUPPORTS_PER_SUPPORT_ROW As Integer
        Const IS_CORE_STAGE As Integer = 0
        '
        Dim TF As Boolean = False
        Dim NoParatieStages As Integer
        '
        Dim L1 As Integer
        Dim L2 As Integer
        Dim LB As Integer
        '
        Dim E1 As Double
        '
        Dim V1 As Integer
        Dim V2 As Integer
        Dim K As Integer
        Dim J As Integer
        Dim N As Integer
        Dim UB_ACTIVE As Integer
        '
        Dim DX() As Double
        '
        Dim L_TOP As Double
        Dim L_BOT As Double
        Dim W_TOP As Double
        Dim W_BOT As Double
        Dim COL_WIDTH As Double
        Dim Ap As Double
        Dim WIDTH_TOP As Double
        Dim WIDTH_BOT As Double
        Dim MAXS As Double
        Dim ANG As Double

        Dim UseConv As Boolean = UseConvB
        Dim UseParatie As Boolean = UseParatieB
        '
        Select Case FRM.CBX_Classical.SelectedIndex
            Case = 0
                ' This count is passed to Update_Calc_CommandNewDS. An unmatched combo index
                ' leaves it at 0.
                ACTIVE_SUPPORTS_PER_SUPPORT_ROW = 6
            Case = 1
                ACTIVE_SUPPORTS_PER_SUPPORT_ROW = 3
            Case = 2
                ACTIVE_SUPPORTS_PER_SUPPORT_ROW = 2
            Case Else
        End Select
        '
        DS.Stages(IS_CORE_STAGE).UseSprings = UseParatie
        DS.Stages(IS_CORE_STAGE).UseConventional = UseConv
        '
        L_TOP = INF.Left
        W_TOP = INF.Right
        '
        L_BOT = DS.MyWall(IS_CORE_STAGE).Top
        WIDTH_TOP = DS.MyWall(IS_CORE_STAGE).X
        WIDTH_BOT = DS.MyWall(IS_CORE_STAGE).X + DS.MyWall(IS_CORE_STAGE).W

        ANG = CDbl(FRM.TXT_Angle.Text)
        ' Converted to radians because the raker slope uses Math.Tan.
        ANG = (ANG * System.Math.PI) / 180.0#
        '
        Try
            '
            '
            Try
                ' L1 is the highest stage index, not the stage count. If Supports is Nothing,
                ' GetUpperBound throws and L1 falls back to 0.
                L1 = DS.Supports.GetUpperBound(0) + 1
            Catch ERR_0 As System.Exception
                L1 = 0
            End Try
            If FRM.CHK_IncludeZeroLevel.Checked = True Then L1 = L1 + 1
            '
            If FRM.RB_Cantilever.Checked = False Then
                '
                ' IF AN ANCHOR EXISTS BUT NO SUPPORTS
                '
                If FRM.CHK_Springs.Checked And DS.Stages(IS_CORE_STAGE).UseSprings Then ' WHEN ANCHOR EXISTS
                    L1 = L1 + DS.Supports.GetUpperBound(0) + 1 ' ADD UP LIST OF SUPPORTS TO LIST OF STAGES
                    V1 = V1 + 1 ' INCREMENT UP NUMBER OF EXCAVATIONS, ADDS AN EXTRA STAGE TO EXCAVATION SEQUENCE
                    ' TF marks the mode in which each excavation stage is followed by a copy of
                    ' itself. Example: 3 supports with the zero level gives L1 = 3 + 1 + 3 = 7, so
                    ' there are eight stages.
                    TF = True
                    '
                End If
            End If

            ' The Preserve keeps S(0), or creates it when S is empty, so it can act as the
            ' template. The plain ReDim then refills every slot from it with its calculated flags
            ' cleared.
            ReDim Preserve S(L1)

            Dim TEMPLATE_STAGE As Stage = S(0)
            ReDim S(L1)
            For K = 0 To L1
                S(K) = TEMPLATE_STAGE
                S(K).IsCalculated = False
                S(K).SlopeStabIsCalculated = False
                S(K).CostIsCalculated = False
            Next
            '
            V2 = 0
            '
            If FRM.CHK_IncludeZeroLevel.Checked = True Then
                ' The zero-level stage has both sides flat at L_BOT with nothing excavated. V2
                ' then moves on to the first excavation stage.
                ReDim S(V2).SurfaceL(1)
                ReDim S(V2).SurfaceR(1)

                S(V2).SurfaceL(0).X = INF.Left
                S(V2).SurfaceL(0).Y = L_BOT

                S(V2).SurfaceL(1).X = WIDTH_TOP
                S(V2).SurfaceL(1).Y = L_BOT

                S(V2).SurfaceR(0).X = WIDTH_BOT
                S(V2).SurfaceR(0).Y = L_BOT

                S(V2).SurfaceR(1).X = W_TOP
                S(V2).SurfaceR(1).Y = S(V2).SurfaceR(0).Y
                V2 = V2 + 1
            End If
            '
            E1 = CDbl(FRM.TXT_CantD.Text) ' CANTILEVER DEPTH
            ' E1 is the first excavation depth below L_BOT. Grid cell (1,0) is used for the first
            ' support row, and the cantilever mode uses the total depth TXT_D.
            If FRM.RB_SUP_EL2.Checked Then E1 = CDbl(FRM.DGR(1, 0).Value)
            If FRM.RB_Cantilever.Checked Then E1 = CDbl(FRM.TXT_D.Text)

            '
            ' LEVELS HAVE ONLY ONE STAGE
            '
            If L1 = V2 Then ' IF THERE ONLY CANTILEVER STAGE
                ReDim Preserve S(V2).SurfaceL(1)
                ReDim Preserve S(V2).SurfaceR(1)
                S(V2).SurfaceL(0).X = INF.Left
                S(V2).SurfaceL(0).Y = L_BOT

                S(V2).SurfaceL(1).X = WIDTH_TOP
                S(V2).SurfaceL(1).Y = L_BOT

                S(V2).SurfaceR(0).X = WIDTH_BOT
                S(V2).SurfaceR(0).Y = L_BOT - E1

                S(V2).SurfaceR(1).X = W_TOP
                S(V2).SurfaceR(1).Y = S(V2).SurfaceR(0).Y
                '
            End If
            '
            If FRM.RB_Cantilever.Checked Then
                '
                ' FOR A CANTILEVER DO NOT DO THE REST
                '
            Else
                '
                ' MULTI LEVELS WITH MORE THAN ONE STAGE
                '
                If L1 > V2 Then
                    For K = V2 To L1
                        ' Raker stages get four right-surface points: wall face, berm end, slope
                        ' toe and right edge. Other stages get two points. Left surfaces always
                        ' have two points.
                        If DS.Supports(IS_CORE_STAGE).Type = SupportType.Raker Then
                            ReDim Preserve S(K).SurfaceR(3)
                        Else
                            ReDim Preserve S(K).SurfaceR(1)
                        End If
                        ReDim Preserve S(K).SurfaceL(1)
                    Next
                    '
                    ' UPDATE THE CANTILEVER STAGE
                    '
                    S(V2).SurfaceL(0).X = INF.Left
                    S(V2).SurfaceL(0).Y = L_BOT
                    S(V2).SurfaceL(1).X = WIDTH_TOP
                    S(V2).SurfaceL(1).Y = L_BOT
                    '
                    MAXS = E1
                    '
                    ' IF ONLY ONE LEVEL OF SUPPORTS EXISTS
                    '
                    If Not (DS.Supports(IS_CORE_STAGE).Type = SupportType.Raker) Then
                        S(V2).SurfaceR(0).X = WIDTH_BOT
                        S(V2).SurfaceR(0).Y = L_BOT - MAXS
                        S(V2).SurfaceR(1).X = W_TOP
                        S(V2).SurfaceR(1).Y = S(V2).SurfaceR(0).Y
                    End If
                    '
                    ' UPDATE THE BOTTOM CANTILEVER STAGE
                    '
                    K = V2

                    ' The raker berm runs Lb from the wall face. The slope then drops to depth
                    ' TXT_D at angle ANG. Example with ANG 45°, a first cut of 2 and TXT_D 8:
                    ' point 2 lies 6 to the right of point 1.
                    If DS.Supports(IS_CORE_STAGE).Type = SupportType.Raker Then
                        S(K).SurfaceR(0).X = WIDTH_BOT
                        S(K).SurfaceR(0).Y = L_BOT - MAXS
                        S(K).SurfaceR(1).X = WIDTH_BOT + CDbl(FRM.TXT_Lb.Text)
                        S(K).SurfaceR(1).Y = S(K).SurfaceR(0).Y
                        S(K).SurfaceR(2).Y = L_BOT - CDbl(FRM.TXT_D.Text)
                        S(K).SurfaceR(2).X = S(K).SurfaceR(1).X + (S(K).SurfaceR(0).Y - S(K).SurfaceR(2).Y) / System.Math.Abs(System.Math.Tan(ANG))
                        S(K).SurfaceR(3).Y = L_BOT - CDbl(FRM.TXT_D.Text)
                        S(K).SurfaceR(3).X = W_TOP

                        ' If the mirrored slope fits, the surface grows to six points with a
                        ' mirrored berm and slope at the right edge. Example: wall face 0.6, Lb 2
                        ' and toe at 8.6 give Ap = 8. With W_TOP = 30, point 3 is at 22, point 4
                        ' at 28 and point 5 at 30. If it does not fit, point 3 rises to the berm
                        ' level instead.
                        If FRM.CHK_UseRight.Checked = True Then
                            ' IF EXCAVATION TO EDOF
                            Ap = S(K).SurfaceR(2).X - S(K).SurfaceR(0).X
                            COL_WIDTH = W_TOP - S(K).SurfaceR(2).X
                            '
                            If Ap < COL_WIDTH Then
                                ReDim Preserve S(K).SurfaceR(5)
                                S(K).SurfaceR(5).X = W_TOP
                                S(K).SurfaceR(5).Y = S(K).SurfaceR(0).Y
                                S(K).SurfaceR(4).X = S(K).SurfaceR(5).X - CDbl(FRM.TXT_Lb.Text)
                                S(K).SurfaceR(4).Y = S(K).SurfaceR(5).Y
                                S(K).SurfaceR(3).X = S(K).SurfaceR(5).X - Ap
                            Else
                                S(K).SurfaceR(3).Y = S(K).SurfaceR(0).Y
                            End If
                        End If
                        '
                    End If

                    ' In TF mode the next stage receives a point-by-point copy of this stage's
                    ' surfaces. This matches the activation below, where support 0 first becomes
                    ' active in that copied stage.
                    If TF = True Then
                        LB = S(K).SurfaceL.GetUpperBound(0)
                        L2 = S(K).SurfaceR.GetUpperBound(0)
                        K = K + 1
                        ReDim Preserve S(K).SurfaceL(LB)
                        ReDim Preserve S(K).SurfaceR(L2)
                        For N = 0 To LB
                            S(K).SurfaceL(N).X = S(K - 1).SurfaceL(N).X
                            S(K).SurfaceL(N).Y = S(K - 1).SurfaceL(N).Y
                        Next
                        For N = 0 To L2
                            S(K).SurfaceR(N).X = S(K - 1).SurfaceR(N).X
                            S(K).SurfaceR(N).Y = S(K - 1).SurfaceR(N).Y
                        Next
                    End If
                    '
                    ' UPDATE THE NEXT STAGES EXCAVATION L.H.S FIXED AND R.H.S FIXED
                    '
                    NoParatieStages = 0
                    ' The loop starts past the copied stage when V1 = 1. It stops before L1
                    ' because the last stage is built separately.
                    For K = V2 + 1 + V1 To L1 - 1
                        S(K).SurfaceL(0).X = INF.Left
                        S(K).SurfaceL(0).Y = L_BOT
                        S(K).SurfaceL(1).X = WIDTH_TOP
                        S(K).SurfaceL(1).Y = L_BOT

                        If K > V2 + 1 + V1 Then
                            TS = 0
                        Else
                            TS = 1
                        End If
                        If TF = False Then
                            ' Without TF, V1 is 0, so this reduces to K - V2. Example: V2 = 1 and
                            ' K = 2 selects support or grid row 1.
                            NoParatieStages = K - V2 - (2 * V1) + (TS * V1)
                        Else
                            NoParatieStages = NoParatieStages + 1
                        End If
                        '
                        If DS.Supports(IS_CORE_STAGE).Type = SupportType.Raker Then
                        Else
                            S(K).SurfaceR(0).X = WIDTH_BOT
                            If FRM.RB_SUP_EL1.Checked Then
                                COL_WIDTH = CDbl(FRM.TXT_h2.Text) ' COLUMN HEIGHT
                                ' The excavation level sits COL_WIDTH below the elevation Z of the
                                ' support used for this stage.
                                S(K).SurfaceR(0).Y = DS.Supports(NoParatieStages).Z - COL_WIDTH
                            Else
                                If FRM.RB_SUP_EL2.Checked Then
                                    ' Grid column 1 holds the depth below L_BOT for the row given
                                    ' by NoParatieStages.
                                    S(K).SurfaceR(0).Y = L_BOT - FRM.DGR(1, NoParatieStages).Value
                                End If
                            End If
                            S(K).SurfaceR(1).X = W_TOP
                            S(K).SurfaceR(1).Y = S(K).SurfaceR(0).Y
                        End If
                        '
                        If DS.Supports(IS_CORE_STAGE).Type = SupportType.Raker Then
                            S(K).SurfaceR(0).X = WIDTH_BOT
                            COL_WIDTH = CDbl(FRM.TXT_h2.Text)
                            If FRM.RB_SUP_EL1.Checked Then
                                S(K).SurfaceR(0).Y = DS.Supports(NoParatieStages).Z - COL_WIDTH
                            Else
                                If FRM.RB_SUP_EL2.Checked Then
                                    S(K).SurfaceR(0).Y = L_BOT - FRM.DGR(1, NoParatieStages).Value
                                End If
                            End If

                            S(K).SurfaceR(1).X = WIDTH_BOT + CDbl(FRM.TXT_Lb.Text)
                            S(K).SurfaceR(1).Y = S(K).SurfaceR(0).Y
                            S(K).SurfaceR(2).Y = L_BOT - CDbl(FRM.TXT_D.Text)
                            If FRM.CHK_RakersToSamePoint.Checked = False Then
                                S(K).SurfaceR(2).X = S(K).SurfaceR(1).X + (S(K).SurfaceR(0).Y - S(K).SurfaceR(2).Y) / System.Math.Abs(System.Math.Tan(ANG))
                            Else
                                ' With the same-point option, every raker stage reuses the slope
                                ' toe X of the first excavation stage instead of recomputing it
                                ' from its own depth.
                                S(K).SurfaceR(2).X = S(V2).SurfaceR(2).X
                            End If
                            S(K).SurfaceR(3).Y = L_BOT - CDbl(FRM.TXT_D.Text)
                            S(K).SurfaceR(3).X = W_TOP

                            If FRM.CHK_UseRight.Checked = True Then
                                ' IF EXCAVATION TO EDOF
                                Ap = S(K).SurfaceR(2).X - S(K).SurfaceR(0).X
                                COL_WIDTH = W_TOP - S(K).SurfaceR(2).X
                                '
                                If Ap < COL_WIDTH Then
                                    ReDim Preserve S(K).SurfaceR(5)
                                    S(K).SurfaceR(5).X = W_TOP
                                    S(K).SurfaceR(5).Y = S(K).SurfaceR(0).Y
                                    S(K).SurfaceR(4).X = S(K).SurfaceR(5).X - CDbl(FRM.TXT_Lb.Text)
                                    S(K).SurfaceR(4).Y = S(K).SurfaceR(5).Y
                                    S(K).SurfaceR(3).X = S(K).SurfaceR(5).X - Ap
                                Else
                                    S(K).SurfaceR(3).Y = S(K).SurfaceR(0).Y
                                End If
                            End If
                            '
                        End If
                        '
                        If TF = True Then
                            LB = S(K).SurfaceL.GetUpperBound(0)
                            L2 = S(K).SurfaceR.GetUpperBound(0)
                            ' Incrementing K inside the For loop makes the loop's Next skip over
                            ' the copied stage. The next pass then handles the following
                            ' excavation.
                            K = K + 1
                            ReDim Preserve S(K).SurfaceL(LB)
                            ReDim Preserve S(K).SurfaceR(L2)
                            For N = 0 To LB
                                S(K).SurfaceL(N).X = S(K - 1).SurfaceL(N).X
                                S(K).SurfaceL(N).Y = S(K - 1).SurfaceL(N).Y
                            Next
                            For N = 0 To L2
                                S(K).SurfaceR(N).X = S(K - 1).SurfaceR(N).X
                                S(K).SurfaceR(N).Y = S(K - 1).SurfaceR(N).Y
                            Next
                        End If
                        '
                    Next
                    '
                    ' UPDATE THE BOTTOM CANTILEVER STAGE
                    '
                    K = L1
                    '
                    S(K).SurfaceL(0).X = INF.Left
                    S(K).SurfaceL(0).Y = L_BOT
                    S(K).SurfaceL(1).X = WIDTH_TOP
                    S(K).SurfaceL(1).Y = L_BOT
                    ' A plain ReDim gives the final stage a fresh two-point right surface at the
                    ' full depth TXT_D, even for rakers.
                    ReDim S(K).SurfaceR(1)  ' PLACED HERE INSTEAD OF IN COMMON CALCULATION
                    S(K).SurfaceR(0).X = WIDTH_BOT
                    S(K).SurfaceR(0).Y = L_BOT - CDbl(FRM.TXT_D.Text)
                    S(K).SurfaceR(1).X = W_TOP
                    S(K).SurfaceR(1).Y = S(K).SurfaceR(0).Y
                End If
                '
                Try
                    ' If support 0 has no IsActive array, the code skips both the activation step
                    ' and the per-stage updates.
                    UB_ACTIVE = DS.Supports(0).IsActive.GetUpperBound(0)
                Catch ERR_A As System.Exception
                    UB_ACTIVE = -1
                    GoTo WATER_STAGES
                End Try


                If TF = True Then
                    For K = 0 To L1
                        For J = 0 To DS.Supports.GetUpperBound(0)
                            DS.Supports(J).IsActive(K) = True
                        Next
                    Next
                    For J = 0 To DS.Supports.GetUpperBound(0)
                        ' Each IsActive array must reach index L1. Example with V2 = 1: support 0
                        ' is off in stages 0–1 and on from 2, and support 1 is off in stages 0–3
                        ' and on from 4. Each support therefore activates in the copy that follows
                        ' its excavation.
                        For K = V2 + 2 * J To 0 Step -1
                            DS.Supports(J).IsActive(K) = False
                        Next
                    Next
                Else
                    ' At stage K the first K - V2 supports are set active. Example with V2 = 1:
                    ' stage 2 activates support 0, and stage 3 activates supports 0 and 1.
                    For K = V2 + 1 To L1
                        For J = 0 To K - 1 - V2
                            DS.Supports(J).IsActive(K) = True
                        Next
                        For J = K To L1 - 1 - V2
                            DS.Supports(J).IsActive(K) = False
                        Next
                    Next
                End If
                '
                ' UPDATING ALL INSTALLED STAGES
                '
                For K = 0 To L1
                    Try
                        For J = 0 To DS.Supports.GetUpperBound(0)
                            If DS.Supports(J).IsActive(K) Then
                                ' Update runs once per stage that has any active support. Exit For
                                ' stops after the first one found. An error in one stage is
                                ' reported and the rest still update.
                                Update_Calc_CommandNewDS(DS, K, ACTIVE_SUPPORTS_PER_SUPPORT_ROW, True, 0, False, False, 0, 0)
                                Exit For
                            End If
                        Next
                    Catch ex As Exception
                        MsgBox(ex.ToString, , "DEEP: WIZARD ERROR")
                    End Try
                Next
            End If

WATER_STAGES:
            ' GWT is sized for L1 + 1 stages before any per-stage entry is written.
            Redim_WaterStages(GWT, L1)
            '
            For K = 0 To L1
                GWT.Z(K) = CDbl(FRM.TXT_GWT.Text)
                ' Every stage gets the same water level from TXT_GWT. Mode is 1, or 2 when springs
                ' are used.
                GWT.Mode(K) = 1
                GWT.Type(K) = WaterType.Hydrostatic
                GWT.Dexc(K) = 0
                GWT.UseLining(K) = False
                GWT.UpdatePressures(K) = True
                '
                DS.Stages(K).UseConventional = UseConv
                DS.Stages(K).UseSprings = UseParatie
                '
                If UseParatie Then GWT.Mode(K) = 2
            Next

            If FRM.RB_Cantilever.Checked Then
                For K = 0 To L1
                    ' The excavation water level is the lower of the first right-surface point and
                    ' the stage-0 water level.
                    GWT.Zexc(K) = System.Math.Min(DS.Stages(K).SurfaceR(0).Y, GWT.Z(0))
                Next
            Else
                If UB_ACTIVE >= 0 Then
                    If Not (DS.Supports(0).Type = SupportType.Raker) Then
                        ' V1 is reused here as a loop counter, so it no longer holds the anchor
                        ' offset after this point.
                        For V1 = 0 To L1
                            GWT.Zexc(V1) = System.Math.Min(DS.Stages(V1).SurfaceR(0).Y, GWT.Z(0)) ' DEF IS 0...
                        Next
                    Else
                        For V1 = 0 To L1
                            Try
                                ' Raker stages read the fourth right point. A stage with fewer
                                ' right points, such as one sized to two points, throws here, and
                                ' the catch falls back to point 1.
                                GWT.Zexc(V1) = System.Math.Min(DS.Stages(V1).SurfaceR(3).Y, GWT.Z(0)) ' DEF IS 0...

                            Catch er As Exception ' THIS IS FOR SUPPORT RAKERS BUT NO WALLDIAPHRAGM TO EDOF
                                GWT.Zexc(V1) = System.Math.Min(DS.Stages(V1).SurfaceR(1).Y, GWT.Z(0)) ' DEF IS 0...
                            End Try

                        Next
                    End If
                End If
            End If
            '
        Catch ex As Exception
            ' The exception text is shown, and execution continues to the right-wall water copy
            ' below.
            MsgBox(ex.ToString, , "DEEP: WIZARD ERROR")
        End Try

        If DS.UseRightWall Then

            CopyWater(GWT, DS.Water(1), True, False)
            For V1 = 0 To L1
                ' The right-wall water is a copy of GWT with Zexc and Z exchanged for each stage.
                SwapValues(DS.Water(1).Zexc(V1), DS.Water(1).Z(V1))
            Next
        End If
    End Sub

End Module
