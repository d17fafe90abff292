' Maintains the design sections held in the DS arrays and structures. It swaps two sections while
' keeping their cross-links consistent, recomputes toe safety factors for a single anchor tying
' the left and right walls, and records each stage's active wall extent. It also finds linked
' sections that share a soil code, draws custom layer and pore-pressure lines, and writes and
' reads those lines as text. Each writer and its matching reader must agree line by line, because
' the readers advance a shared character cursor n through one large string. The code reads the
' module-level Borings, Soils and Show_XY.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D

Partial Module MOD_DesignSections
    ''' <summary>
    ''' Swaps the sections at IndexInitial and IndexNew; it does not shift the sections in between.
    ''' It does nothing when the array has one element, the indexes are equal, or either index is
    ''' out of range.
    ''' </summary>
    Function MoveDesignSection(ByRef DS() As DesignSection, ByRef IndexInitial As Integer, ByRef IndexNew As Integer)

        Dim MyTempDS As DesignSection
        Dim MyBoundsI As Integer
        Dim a, n, OldLink As Integer
        Dim MyNewLinks() As Integer
        Dim MyNewTFlags() As Boolean

        ' a is the upper bound, so a = 0 means there is only one section and nothing to swap.
        a = DS.GetUpperBound(0)
        If a = 0 Then
            Exit Function
        End If

        If IndexNew = IndexInitial Then
            Exit Function
        End If
        If IndexNew < 0 Or IndexNew > a Then
            Exit Function
        End If

        If IndexInitial < 0 Or IndexInitial > a Then
            Exit Function
        End If

        ' Takes a copy of every section's link target and link flag before the swap. The two
        ' swapped sections need their own original links back after the full copies.
        ReDim MyNewLinks(a)
        ReDim MyNewTFlags(a)

        For n = 0 To a
            MyNewLinks(n) = DS(n).LinkIndex
            MyNewTFlags(n) = DS(n).LinkToDesignSection
        Next n

        ' Three-way swap through MyTempDS: the contents of IndexNew and IndexInitial trade places,
        ' using the same ten flags on every copy.
        Copy_DesignSection(DS(IndexNew), MyTempDS, True, True, True, True, True, True, True, True, True, True)
        Copy_DesignSection(DS(IndexInitial), DS(IndexNew), True, True, True, True, True, True, True, True, True, True)
        Copy_DesignSection(MyTempDS, DS(IndexInitial), True, True, True, True, True, True, True, True, True, True)
        ' Remaps the saved link targets so they follow the moved sections. Example: swapping 0 and
        ' 2 when section 2 linked to 0 turns its saved link 0 into 2.
        For n = 0 To a
            If MyNewLinks(n) = IndexInitial Then
                MyNewLinks(n) = IndexNew
            ElseIf MyNewLinks(n) = IndexNew Then
                MyNewLinks(n) = IndexInitial
            End If
        Next n
        ' After the swap, each slot holds the other section, so the saved link data is swapped
        ' too. Continuing the example, slot 0 now gets link 2, which points back to the old
        ' section 0 at its new position.
        Call SwapValues(MyNewLinks(IndexNew), MyNewLinks(IndexInitial))
        Call SwapValues(MyNewTFlags(IndexNew), MyNewTFlags(IndexInitial))
        DS(IndexNew).LinkIndex = MyNewLinks(IndexNew)
        DS(IndexNew).LinkToDesignSection = MyNewTFlags(IndexNew)

        DS(IndexInitial).LinkIndex = MyNewLinks(IndexInitial)
        DS(IndexInitial).LinkToDesignSection = MyNewTFlags(IndexInitial)


        ' The other sections are remapped directly in DS, so any link to either swapped index
        ' keeps pointing at the same section.
        For n = 0 To DS.GetUpperBound(0)
            If n <> IndexNew And n <> IndexInitial Then
                If DS(n).LinkIndex = IndexInitial Then
                    DS(n).LinkIndex = IndexNew
                ElseIf DS(n).LinkIndex = IndexNew Then
                    DS(n).LinkIndex = IndexInitial
                Else

                End If
            Else

            End If
        Next n
    End Function
    ''' <summary>
    ''' Runs the two-wall anchor adjustment once per stage. Each stage's soil-code factors are built
    ''' into Tcode first, the standard factor is off (1), and stage 0's UseSprings flag selects the
    ''' results source for every stage.
    ''' </summary>
    Sub ExamineDeadManWallSafetyFactors(ByRef DS As DesignSection, ByVal OptionAdjustMomentsB As Boolean, ByRef MyB As Boring, ByRef SoilCodeIndex1 As Integer, ByRef SoilCodeCase1 As Integer, ByRef EchoString As String, ByRef MySpaceS As String)
        Dim i As Integer, j As Integer
        Dim StandardFactorB As Boolean = False
        Dim StandardFactor As Double = 1
        Dim Tcode As General_SoilCode
        ReDim Tcode.S(0)
        For j = 0 To DS.Stages.GetUpperBound(0)
            Return_TempUserCode(j, DS, SoilCodeIndex1, Tcode)
            Call DeadManWallAdjust(j, DS, OptionAdjustMomentsB, MyB, Tcode, SoilCodeCase1, StandardFactorB, StandardFactor, EchoString, DS.Stages(0).UseSprings, MySpaceS)
        Next j
    End Sub
    ''' <summary>
    ''' Recomputes toe safety factors for stage MyN when one anchor runs between the two walls. It
    ''' exits early unless the right wall is used, exactly one such support is active, both walls
    ''' share the same left surface elevation, and the anchor is not above it. Any exception is
    ''' swallowed and leaves the stage values partly updated.
    ''' </summary>
    Sub DeadManWallAdjust(ByRef MyN As Integer, ByRef DS As DesignSection, ByVal OptionAdjustMomentsB As Boolean, ByRef MyB As Boring, ByRef TempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef EchoString As String, ByRef UseParatieResultsB As Boolean, ByRef MySpaceS As String)
        Dim VresidualRight As Double
        Dim VdeadmanWall As Integer
        Dim MyAnchoreQs() As Double
        Dim MyVB As Integer, j As Integer
        Dim EQ As Double
        Dim tempchars As String = "  "


        Dim SLl As Double
        Dim SLR As Double
        Dim SRl As Double
        Dim SRR As Double
        Const NotInterested As Double = -1000000
        Dim FikL As Double
        Dim FikR As Double
        Dim MyImpactB As Boolean
        Dim MyImpactDDiff As Double
        Dim MyKList() As Integer
        Dim MyKCount As Integer
        Dim MyaK As Integer

        If DS.UseRightWall = False Then
            Exit Sub
        End If

        Try


            ' Collects the supports active at this stage whose start and end walls are both set
            ' and differ, so the support spans the two walls.
            MyKCount = -1

            MyVB = DS.Supports.GetUpperBound(0)
            For MyaK = 0 To MyVB
                If DS.Supports(MyaK).IsActive(MyN) Then
                    If DS.Supports(MyaK).WallIndex >= 0 And DS.Supports(MyaK).WallIndexEnd >= 0 Then
                        If DS.Supports(MyaK).WallIndex <> DS.Supports(MyaK).WallIndexEnd Then
                            MyKCount = MyKCount + 1
                            ReDim Preserve MyKList(MyKCount)
                            MyKList(MyKCount) = MyaK
                        End If
                    End If
                End If
            Next MyaK
            ' MyKCount counts from -1, so 0 means exactly one spanning support. With none or
            ' several, nothing is changed.
            If MyKCount <> 0 Then
                Exit Sub
            End If

            ' SLl and SRl are the last point of each wall's left surface for this stage, and they
            ' must match further down.
            SLl = DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).Y
            SLR = DS.Stages(MyN).SurfaceR(0).Y
            SRl = DS.StagesR(MyN).SurfaceL(DS.StagesR(MyN).SurfaceL.GetUpperBound(0)).Y
            SRR = DS.StagesR(MyN).SurfaceR(0).Y


            MyImpactB = True
            ' MyImpactB is passed in as True. Its value after the call picks the wall to recheck:
            ' True works on the left wall (index 0, Stages), False on the right wall (index 1,
            ' StagesR).
            MyImpactDDiff = SteppedWalls_ImpactFactor(MyN, DS.MyWall(0), DS.MyWall(1), DS.Stages(MyN), DS.StagesR(MyN), MyImpactB, EchoString, MySpaceS)
            If MyImpactB = True Then
                If SLl <> SRl Then
                    Exit Sub
                End If

                ' An anchor whose Z lies above the shared surface elevation leaves this stage
                ' unchanged.
                If DS.Supports(MyKList(0)).Z > SLl Then

                    Exit Sub
                End If
                ' When UseParatieResultsB is False, the forces come from a passive-toe calculation
                ' run here. Otherwise they are read from values already stored on the stage.
                If UseParatieResultsB = False Then

                    ' For an anchor that starts on the left wall, its start and working forces for
                    ' this stage are set to the end force.
                    If DS.Supports(MyKList(0)).WallIndex = 0 Then
                        DS.Supports(MyKList(0)).FxST(MyN) = DS.Supports(MyKList(0)).FxEND(MyN)
                        DS.Supports(MyKList(0)).Fx(MyN) = DS.Supports(MyKList(0)).FxEND(MyN)
                    End If
                    DS.Stages(MyN).ToeFSrot = 100
                    DS.Stages(MyN).Use_FS_PAS = True

                    ' MyAnchoreQs holds one load entry per wall element. Place_LineLoadQ fills it,
                    ' and FS_Toe_MULTI_PAS_TOTAL then reads it.
                    ReDim MyAnchoreQs(DS.MyWall(0).EL.GetUpperBound(0))
                    Call Place_LineLoadQ(MyN, MyAnchoreQs, DS.MyWall(0), DS.Stages(MyN), DS.Water(0), MyB, SLl, -1, 0, DS, TempUserCode, SoilCase1, UseStandardFactorB, StandardFactor, EchoString, MySpaceS)
                    EQ = FS_Toe_MULTI_PAS_TOTAL(MyN, DS.MyWall(0), DS.Stages(MyN), -1, MyKList(MyKCount), MyAnchoreQs, SLl, 0, VresidualRight, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, DS.Stages(MyN).UseNetWaterForceMethod, DS.Stages(MyN).ToeFSpas_Fdr, DS.Stages(MyN).ToeFSpas_Fres, EchoString, MySpaceS)

                    ' Driving force plus the anchor force scaled from anchor spacing to wall
                    ' spacing. Example: wall S 1, anchor S 2, Fx 100 adds 50. The resisting force
                    ' is used unchanged.
                    FikL = DS.Stages(MyN).ToeFSpas_Fdr + ((DS.MyWall(0).S * DS.Supports(MyKList(0)).Fx(MyN)) / DS.Supports(MyKList(0)).S)
                    FikR = DS.Stages(MyN).ToeFSpas_Fres
                Else

                    FikL = DS.Stages(MyN).FS_Active_Theory + ((DS.MyWall(0).S * DS.Supports(MyKList(0)).Fx(MyN)) / DS.Supports(MyKList(0)).S)
                    FikR = DS.Stages(MyN).ToeFSmob_Fres
                End If
                ' The factor is resisting over driving. If the division raises, the Catch records
                ' 0.
                Try
                    EQ = FikR / FikL
                Catch ex As Exception
                    EQ = 0
                End Try
                DS.Stages(MyN).ToeFSpas_Fdr = FikL
                DS.Stages(MyN).ToeFSpas = EQ

                ' One ratio replaces every toe factor on the stage. ReqToe takes VresidualRight,
                ' which keeps its default 0 on the stored-results path.
                DS.Stages(MyN).ToeFSrot = EQ
                DS.Stages(MyN).ToeFSembed = EQ
                DS.Stages(MyN).ToeFS = EQ
                DS.Stages(MyN).ReqToe = VresidualRight
            Else
                If SLl <> SRl Then
                    Exit Sub
                End If

                If DS.Supports(MyKList(0)).Z > SLl Then
                    Exit Sub
                End If
                If UseParatieResultsB = False Then

                    If DS.Supports(MyKList(0)).WallIndex = 0 Then
                        DS.Supports(MyKList(0)).FxST(MyN) = DS.Supports(MyKList(0)).FxEND(MyN)
                        DS.Supports(MyKList(0)).Fx(MyN) = DS.Supports(MyKList(0)).FxEND(MyN)
                    End If
                    DS.StagesR(MyN).ToeFSrot = 100
                    DS.StagesR(MyN).Use_FS_PAS = True

                    ReDim MyAnchoreQs(DS.MyWall(1).EL.GetUpperBound(0))
                    Call Place_LineLoadQ(MyN, MyAnchoreQs, DS.MyWall(1), DS.StagesR(MyN), DS.Water(1), MyB, SLl, -1, 1, DS, TempUserCode, SoilCase1, UseStandardFactorB, StandardFactor, EchoString, MySpaceS)
                    EQ = FS_Toe_MULTI_PAS_TOTAL(MyN, DS.MyWall(1), DS.StagesR(MyN), -1, MyKList(MyKCount), MyAnchoreQs, SLl, 0, VresidualRight, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, DS.StagesR(MyN).UseNetWaterForceMethod, DS.StagesR(MyN).ToeFSpas_Fdr, DS.StagesR(MyN).ToeFSpas_Fres, EchoString, MySpaceS)

                    FikL = DS.StagesR(MyN).ToeFSpas_Fdr + ((DS.MyWall(1).S * DS.Supports(MyKList(0)).Fx(MyN)) / DS.Supports(MyKList(0)).S)
                    FikR = DS.StagesR(MyN).ToeFSpas_Fres
                Else
                    FikL = DS.StagesR(MyN).FS_Active_Theory + ((DS.MyWall(1).S * DS.Supports(MyKList(0)).Fx(MyN)) / DS.Supports(MyKList(0)).S)
                    FikR = DS.StagesR(MyN).ToeFSmob_Fres
                End If
                Try
                    EQ = FikR / FikL
                Catch ex As Exception
                    EQ = 0
                End Try
                DS.StagesR(MyN).ToeFSpas_Fdr = FikL
                DS.StagesR(MyN).ToeFSpas = EQ

                DS.StagesR(MyN).ToeFSrot = EQ
                DS.StagesR(MyN).ToeFSembed = EQ
                DS.StagesR(MyN).ToeFS = EQ
                DS.StagesR(MyN).ReqToe = VresidualRight
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Marks, for every stage, whether each wall has any active part and, if so, its active top and
    ''' bottom elevations. Inactive stages get 100 for all toe and basal factors, so they never show
    ''' as failing.
    ''' </summary>
    Sub SetStageWallActivations(ByRef DS As DesignSection)
        Dim aK As Integer
        Dim TestB As Boolean
        Dim Bound As Integer
        Bound = DS.Stages.GetUpperBound(0)
        ' The left wall is always processed. The right wall uses the same stage bound, so StagesR
        ' needs at least as many entries as Stages.
        For aK = 0 To Bound

            DS.Stages(aK).WallIsActive = WallIsActive(aK, DS, 0)
            If DS.Stages(aK).WallIsActive Then
                DS.Stages(aK).WallBottomActive = ReturnActiveWallBottom(DS.MyWall(0), aK, DS, 0, TestB)
                DS.Stages(aK).WallTopActive = ReturnActiveWallTop(DS.MyWall(0), aK, DS, 0, TestB)

            Else
                DS.Stages(aK).ToeFS = 100
                DS.Stages(aK).ToeFS_Mob = 100
                DS.Stages(aK).ToeFSembed = 100
                DS.Stages(aK).ToeFSpas = 100
                DS.Stages(aK).ToeFSrot = 100
                DS.Stages(aK).FS_BasalStability = 100
            End If
        Next aK
        If DS.UseRightWall = True Then
            For aK = 0 To Bound

                DS.StagesR(aK).WallIsActive = WallIsActive(aK, DS, 1)
                If DS.StagesR(aK).WallIsActive Then
                    DS.StagesR(aK).WallBottomActive = ReturnActiveWallBottom(DS.MyWall(1), aK, DS, 1, TestB)
                    DS.StagesR(aK).WallTopActive = ReturnActiveWallTop(DS.MyWall(1), aK, DS, 1, TestB)
                Else
                    DS.StagesR(aK).ToeFS = 100
                    DS.StagesR(aK).ToeFS_Mob = 100
                    DS.StagesR(aK).ToeFSembed = 100
                    DS.StagesR(aK).ToeFSpas = 100
                    DS.StagesR(aK).ToeFSrot = 100
                    DS.StagesR(aK).FS_BasalStability = 100
                End If
            Next aK
            ' Tie-backs and ground anchors that start on the right wall and end on the left are
            ' reversed. They then start at the left wall's X, end on wall 1 and point at angle
            ' 180. Errors here are ignored.
            Try
                Bound = DS.Supports.GetUpperBound(0)
                For aK = 0 To Bound
                    If DS.Supports(aK).Type = SupportType.TieBack Or DS.Supports(aK).Type = SupportType.GroundAnchor Or DS.Supports(aK).Type = SupportType.ActiveGroundAnchor Then
                        If DS.Supports(aK).WallIndex = 1 Then
                            If DS.Supports(aK).WallIndexEnd = 0 Then
                                DS.Supports(aK).WallIndex = 0
                                DS.Supports(aK).X = DS.MyWall(0).X
                                DS.Supports(aK).WallIndexEnd = 1
                                DS.Supports(aK).Angle = 180


                            End If


                        End If


                    End If
                Next aK


            Catch ex As Exception

            End Try
        End If

    End Sub
    ''' <summary>
    ''' True when the wall itself is active at stage MyN, or when any wall element assigned to that
    ''' wall index is. An exception returns whatever value was set so far.
    ''' </summary>
    Function WallIsActive(ByRef MyN As Integer, ByRef DS As DesignSection, ByVal Windex As Integer) As Boolean
        WallIsActive = False
        Dim K As Integer
        Dim MyVB As Integer, j As Integer
        Try
            WallIsActive = DS.MyWall(Windex).IsActive(MyN)
            If WallIsActive Then Exit Function
            For K = 0 To DS.WallElements.GetUpperBound(0)
                If DS.WallElements(K).WallIndex = Windex Then
                    If DS.WallElements(K).IsActive(MyN) Then
                        WallIsActive = True
                        Exit Function
                    End If
                End If
            Next K
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Lowest active bottom over all stages, starting from the 10^9 sentinel and keeping only
    ''' stages that report something active. Example: bottoms -12 and -15 give -15.
    ''' </summary>
    Function ReturnActiveWallBottom(ByRef DS As DesignSection, ByRef Windex As Integer) As Double
        ReturnActiveWallBottom = 10 ^ 9
        Dim MyTop As Double
        Dim TempB As Boolean
        Dim K As Integer
        For K = 0 To DS.Stages.GetUpperBound(0)
            TempB = False
            MyTop = ReturnActiveWallBottom(DS.MyWall(Windex), K, DS, Windex, TempB)
            If TempB Then
                ReturnActiveWallBottom = Math.Min((MyTop), ReturnActiveWallBottom)
            End If

        Next K
        ' No stage had anything active, so the full wall bottom, Top minus L, is used.
        If ReturnActiveWallBottom = 10 ^ 9 Then
            ReturnActiveWallBottom = DS.MyWall(Windex).Top - DS.MyWall(Windex).L
        End If

    End Function
    ''' <summary>
    ''' Active bottom at stage MyN: Top minus L when the wall is active, lowered to any active
    ''' element bottom on the same wall. Example: Top 0, L 10 and an element bottom of -14 give -14.
    ''' With nothing active it returns 10^9 and tempOK False.
    ''' </summary>
    Function ReturnActiveWallBottom(ByRef MyW As ModMain.Wall, ByRef MyN As Integer, ByRef DS As DesignSection, ByRef Windex As Integer, ByRef tempOK As Boolean) As Double
        tempOK = False
        ReturnActiveWallBottom = 10 ^ 9
        Dim K As Integer
        Dim MyVB As Integer, j As Integer

        Try
            If MyW.IsActive(MyN) Then
                ReturnActiveWallBottom = MyW.Top - MyW.L
                tempOK = True
            End If

        Catch ex As Exception

            ' If asking MyW fails, activity is taken from DS.MyWall(Windex) instead, but the
            ' elevation still comes from MyW.
            If DS.MyWall(Windex).IsActive(MyN) Then
                ReturnActiveWallBottom = MyW.Top - MyW.L
                tempOK = True
            End If

        End Try

        ' Element bottoms only lower the result, through Math.Min. Elements assigned to another
        ' wall index are skipped.
        Try
            For K = 0 To DS.WallElements.GetUpperBound(0)
                If DS.WallElements(K).IsActive(MyN) And DS.WallElements(K).WallIndex = Windex Then
                    ReturnActiveWallBottom = Math.Min((DS.WallElements(K).Bottom), ReturnActiveWallBottom)
                    tempOK = True
                End If


            Next K
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Active top at stage MyN, mirroring the bottom search with Math.Max and a -10^9 sentinel.
    ''' Here ^ binds before the minus sign, so the sentinel is -1e9.
    ''' </summary>
    Function ReturnActiveWallTop(ByRef MyW As ModMain.Wall, ByRef MyN As Integer, ByRef DS As DesignSection, ByRef Windex As Integer, ByRef tempOK As Boolean) As Double
        tempOK = False
        ReturnActiveWallTop = -10 ^ 9
        Dim K As Integer
        Dim MyVB As Integer, j As Integer

        Try
            If MyW.IsActive(MyN) Then
                ReturnActiveWallTop = MyW.Top
                tempOK = True
            End If

        Catch ex As Exception
            If DS.MyWall(Windex).IsActive(MyN) Then
                ReturnActiveWallTop = MyW.Top
                tempOK = True
            End If
        End Try

        Try
            For K = 0 To DS.WallElements.GetUpperBound(0)
                If DS.WallElements(K).IsActive(MyN) And DS.WallElements(K).WallIndex = Windex Then
                    ReturnActiveWallTop = Math.Max((DS.WallElements(K).Top), ReturnActiveWallTop)
                    tempOK = True
                End If


            Next K
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns the first other section that links to iBase and uses the given soil code index and
    ''' case on every stage, or -1. A base that is itself linked always returns -1.
    ''' </summary>
    Function ReturnLinkedDSindexWithSameSoilCode(ByRef DS() As DesignSection, ByRef iBase As Integer, ByRef CodeIndex As Integer, ByRef CodeCase As Integer) As Integer
        Dim aK, b As Integer
        Dim iReturn As Integer = -1
        Dim MyC As Integer
        Dim TestArray(-1) As Integer
        Dim MyVB As Integer = DS.GetUpperBound(0)

        If DS(iBase).LinkToDesignSection = True Then
            Return iReturn
        End If


        b = DS.GetUpperBound(0)
        For aK = 0 To b
            If aK <> iBase Then
                If DS(aK).LinkToDesignSection = True And DS(aK).LinkIndex = iBase Then
                    ' Only sections whose first stage is not set to multiple codes are checked.
                    If DS(aK).Stages(0).UseMultipleCodes = False Then


                        ' A single stage without the code enabled, or with a different index or
                        ' case, jumps to SkipThis. That skips the assignment and moves on to the
                        ' next section.
                        For MyC = 0 To DS(aK).Stages.GetUpperBound(0)
                            If DS(aK).Stages(MyC).SoilCode_Use = True Then
                                If DS(aK).Stages(MyC).SoilCode_Index = CodeIndex Then
                                    If DS(aK).Stages(MyC).SoilCode_Case = CodeCase Then

                                    Else
                                        GoTo SkipThis
                                    End If
                                Else
                                    GoTo SkipThis
                                End If


                            Else
                                GoTo SkipThis
                            End If

                        Next MyC
                        iReturn = aK
                        Exit For
SkipThis:

                    Else

                    End If


                Else

                End If
            Else

            End If
        Next aK
        Return iReturn

    End Function
    ''' <summary>
    ''' Builds surface lines from the section's boring. On Error Resume Next ignores any failure,
    ''' such as a bad BoringIndex, and the SurfaceLine instance is discarded after the call.
    ''' </summary>
    Sub GenerateSurfaceLines(ByRef DS As DesignSection, Optional ByRef Angle As Double = 0.0)
        On Error Resume Next
        Call New SurfaceLine().GenerateFromDSAndBorings(Borings(DS.BoringIndex), DS, 0, Angle, True)
    End Sub
    ''' <summary>
    ''' Applies the global Show_XY setting to the first layer-line setting, which every line is then
    ''' drawn with. An exception stops the drawing of the remaining lines silently.
    ''' </summary>
    Sub DrawCustomLayerLines(ByRef g As System.Drawing.Graphics, ByRef DS As DesignSection, ByRef MyG As GraphSetting, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyFont As Font)
        Try
            Dim i As Integer, Bound As Integer
            Bound = DS.LayerLines.GetUpperBound(0)

            DS.LayerLineSettings(0).ShowXvalues = Show_XY
            DS.LayerLineSettings(0).ShowYvalues = Show_XY
            For i = 0 To Bound
                DS.LayerLines(i).Draw(g, Xo, Yo, DS.MyInfo, DS.LayerLineSettings(0), MyG, MyFont)


            Next i
        Catch Ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Drawing is passed to a temporary SurfaceLine together with the global Soils list. Failures
    ''' are ignored.
    ''' </summary>
    Sub DrawCustomSoilLayers(ByRef g As Graphics, ByRef MyG As GraphSetting, ByRef MyN As Integer, ByRef DS As DesignSection, ByRef Xo As Double, ByRef Zo As Double, ByRef ShowTranLevelB As Boolean, ByRef TranLevel As Integer)
        Dim CustomCaseI As Integer
        Dim K As Integer, DUM As Integer
        Dim Dum1 As Double, dum2 As Double
        Dim Bound As Integer
        Dim X1 As Double = 0, Y1 As Double = 0
        Dim X2 As Double = 0, Y2 As Double = 0
        Dim MyXL As Integer


        Dim Ml As Double, Mr As Double
        Dim tempX1 As Double, tempX2 As Double


        'try to draw from custom boring logs
        Dim TempSl As New SurfaceLine
        Try
            Call TempSl.DrawRegionsFromLayers(g, MyN, MyG, Xo, Zo, DS, Soils, ShowTranLevelB, TranLevel)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Draws every pore-pressure line with one blue dashed pen, which the Using block disposes of
    ''' afterwards. An error ends the drawing quietly.
    ''' </summary>
    Sub DrawPorePressureLines(ByRef g As System.Drawing.Graphics, ByRef DS As DesignSection, ByRef MyG As GraphSetting, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyFont As Font, ByRef MyN As Integer)

        If DS.PorePressureLines Is Nothing Then Exit Sub

        Try
            Dim i As Integer, Bound As Integer
            Bound = DS.PorePressureLines.GetUpperBound(0)
            Using Museum As New Pen(Color.Blue)
                Museum.DashStyle = DashStyle.Dash

                For i = 0 To Bound
                    DS.PorePressureLines(i).Draw(g, Xo, Yo, MyG, Museum)


                Next i
            End Using
        Catch Ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Output layout: a header line; a line with UseCustomLineMode, DIVS and the upper bound (-1
    ''' when there are no lines); then, for each line, a "* LAYER SURFACE LINE i" marker and that
    ''' line's own text; then an end marker. StringToCustomSurfaceLines reads this layout back.
    ''' </summary>
    Function CustomSurfaceLinesToString(ByRef DS As DesignSection, ByRef DIVS As String, ByRef MyVER As Double) As String
        CustomSurfaceLinesToString = ""
        CustomSurfaceLinesToString += "* " & "CUSTOM SURFACE LINE DATA" & vbCrLf
        Dim i As Integer, Imax As Integer
        Dim tempstring As String
        If DS.LayerLines Is Nothing Then
            Imax = -1
        Else
            Imax = DS.LayerLines.GetUpperBound(0)

        End If
        CustomSurfaceLinesToString += CStr(DS.UseCustomLineMode) & DIVS & CStr(Imax) & vbCrLf
        If Imax >= 0 Then
            For i = 0 To Imax
                CustomSurfaceLinesToString += ("* LAYER SURFACE LINE " & CStr(i) & vbCrLf)
                tempstring = CStr(DS.LayerLines(i).ToString(DIVS, MyVER))
                CustomSurfaceLinesToString += tempstring

            Next i
        End If
        CustomSurfaceLinesToString += "*" & "END CUSTOM SURFACE LINE DATA" & vbCrLf
    End Function
    ''' <summary>
    ''' Reads the block written by CustomSurfaceLinesToString, starting with n at its header line.
    ''' On return, n sits after the end marker.
    ''' </summary>
    Sub StringToCustomSurfaceLines(ByRef e As String, ByRef n As Integer, ByRef DS As DesignSection, ByRef DIVS As String, ByRef MyVER As Double)

        Dim aK As Integer, MyDivIndex As Integer
        Dim MyEndb As Integer
        Dim tempstr As String
        Dim dum1 As Integer
        Dim MyB As Boolean
        'UseCustomLineMode
        MyDivIndex = e.IndexOf(vbCrLf, n)
        ' Skips the header line; the + 2 steps over the CRLF.
        tempstr = e.Substring(n, MyDivIndex - n)
        n = n + tempstr.Length + 2
        ' Reads the mode flag up to the first DIVS. The + 1 step assumes DIVS is one character
        ' long.
        MyDivIndex = e.IndexOf(DIVS, n)
        tempstr = e.Substring(n, MyDivIndex - n)
        MyB = CBool(tempstr)
        DS.UseCustomLineMode = MyB
        n = n + tempstr.Length + 1

        ' The count is an upper bound, so 0 means one line and -1 means none.
        MyDivIndex = e.IndexOf(vbCrLf, n)
        tempstr = e.Substring(n, MyDivIndex - n)
        dum1 = CInt(tempstr)
        n = n + tempstr.Length + 2
        If dum1 >= 0 Then
            ReDim DS.LayerLines(dum1)
            For aK = 0 To dum1
                DS.LayerLines(aK) = New SurfaceLine

                ' Skips the per-line marker before handing the same string and cursor to the
                ' line's own parser. The loop expects n to be past that line's data when
                ' FromString returns.
                MyDivIndex = e.IndexOf(vbCrLf, n)
                tempstr = e.Substring(n, MyDivIndex - n)
                n = n + tempstr.Length + 2
                DS.LayerLines(aK).FromString(e, DIVS, n, MyVER)
            Next aK
        Else
            ' With no lines, custom line mode is switched off even if the flag read as True.
            DS.LayerLines = Nothing
            DS.UseCustomLineMode = False
        End If
        ' Skips the end marker line.
        MyDivIndex = e.IndexOf(vbCrLf, n)
        tempstr = e.Substring(n, MyDivIndex - n)
        n = n + tempstr.Length + 2
    End Sub

    ''' <summary>
    ''' Same layout as the surface-line writer but without a mode flag, so the upper bound follows
    ''' the header directly.
    ''' </summary>
    Function CustomPorePressureLinesToString(ByRef DS As DesignSection, ByRef DIVS As String, ByRef MyVER As Double) As String
        CustomPorePressureLinesToString = ""
        CustomPorePressureLinesToString += "* " & "CUSTOM PORE PRESSURE LINE DATA" & vbCrLf
        Dim i As Integer, Imax As Integer
        Dim tempstring As String
        If DS.PorePressureLines Is Nothing Then
            Imax = -1
        Else
            Imax = DS.PorePressureLines.GetUpperBound(0)

        End If
        CustomPorePressureLinesToString += CStr(Imax) & vbCrLf
        If Imax >= 0 Then
            For i = 0 To Imax
                CustomPorePressureLinesToString += ("* PORE PRESSURE LINE " & CStr(i) & vbCrLf)
                tempstring = CStr(DS.PorePressureLines(i).ToString(DIVS, MyVER))
                CustomPorePressureLinesToString += tempstring

            Next i
        End If
        CustomPorePressureLinesToString += "*" & "END CUSTOM PORE PRESSURE LINE DATA" & vbCrLf
    End Function
    ''' <summary>
    ''' Reads the block written by CustomPorePressureLinesToString. For a MyVER below 8.177 it
    ''' returns at once, leaving n and PorePressureLines untouched.
    ''' </summary>
    Sub StringToCustomPorePressureLines(ByRef e As String, ByRef n As Integer, ByRef DS As DesignSection, ByRef DIVS As String, ByRef MyVER As Double)
        If MyVER < 8.177 Then
            Exit Sub
        End If
        Dim aK As Integer, MyDivIndex As Integer
        Dim MyEndb As Integer
        Dim tempstr As String
        Dim dum1 As Integer

        ' Skips the header line.
        MyDivIndex = e.IndexOf(vbCrLf, n)
        tempstr = e.Substring(n, MyDivIndex - n)
        n = n + tempstr.Length + 2

        MyDivIndex = e.IndexOf(vbCrLf, n)
        tempstr = e.Substring(n, MyDivIndex - n)
        dum1 = CInt(tempstr)
        n = n + tempstr.Length + 2
        ' A count of -1 clears the list. Otherwise each line's marker is skipped and FromString
        ' parses it from n.
        If dum1 >= 0 Then
            ReDim DS.PorePressureLines(dum1)
            For aK = 0 To dum1
                DS.PorePressureLines(aK) = New SurfaceLine

                MyDivIndex = e.IndexOf(vbCrLf, n)
                tempstr = e.Substring(n, MyDivIndex - n)
                n = n + tempstr.Length + 2
                DS.PorePressureLines(aK).FromString(e, DIVS, n, MyVER)
            Next aK
        Else
            DS.PorePressureLines = Nothing
        End If
        ' Steps past the end marker so the next reader starts on the following line.
        MyDivIndex = e.IndexOf(vbCrLf, n)
        tempstr = e.Substring(n, MyDivIndex - n)
        n = n + tempstr.Length + 2

    End Sub

End Module
