' Rebuilds the on-screen hit-test outline (a DetectionPath) for every drawable object of one
' design section at one stage, so that later mouse hits can be matched to the right wall, load,
' surface, water table or boring. Each object group is handled in turn. The object's existing path
' is regenerated in place. If that throws, a fresh DetectionPath(nDES) is assigned and generation
' is tried once more. Every group has its own Try, so a failing group does not stop later groups.
' The order only matters where two passes write to the same path object, as with layer lines.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports Microsoft.Office.Interop
Imports System.Drawing.Drawing2D
Imports DevExpress.XtraEditors
Imports DevExpress.XtraReports.UI
Imports System.IO
Imports System.Management
Imports System.Drawing.Printing
Imports Elegant.Ui
Partial Module MOD_NewDrawingFunctions

    ''' <summary>
    ''' nDES is passed into every DetectionPath created here. MyN selects the stage in Stages,
    ''' StagesR, water surfaces and the per-stage object data. Xo and Yo are the screen origin that
    ''' every generator offsets from. SCLload goes to supports, surcharges, prescribed, moment and
    ''' uniform loads. SCLlineLoad goes only to line and point loads, and limYmin/limYmax only to
    ''' point loads and vehicles. The fonts are used only for the boring section.
    ''' </summary>
    Public Sub UpdateDetectionPaths(ByRef DS As DesignSection, ByRef nDES As Integer, ByRef MyG As [GraphSetting], ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyN As Integer, ByRef g As Graphics, ByRef SCLload As Double,
                                        ByRef limYmin As Double, ByRef limYmax As Double, ByRef MyFont As Font, ByRef MyFontC As Font,
                                        ByRef SCLlineLoad As Double, ByRef MyViewInfo As ProjectInformation)


        'WALL PATHS: 
        Dim i As Integer
        Dim w As Integer
        Try


            ' GetUpperBound throws when the array is Nothing, and the outer Catch then skips the
            ' whole group. It also catches a failed retry, so that failure ends the group and
            ' leaves the remaining walls with their old paths.
            w = DS.MyWall.GetUpperBound(0)
            For i = 0 To w
                ' Walls of type 7 build their outline from the RT_Wal entry at the same index i,
                ' not from the wall itself. That entry must exist for every type-7 wall index.
                If DS.MyWall(i).WallType <> 7 Then
                    Try
                        ' The path regenerates into itself, because it is passed both as the
                        ' target and as the last argument. A Nothing path throws
                        ' NullReferenceException here, which sends control to the Catch that
                        ' creates a new one.
                        DS.MyWall(i).DetectPath.GenerateFromWall(DS.MyWall(i), MyG, DS.MyWall(i).DetectPath, Xo, Yo)
                    Catch ex As Exception
                        DS.MyWall(i).DetectPath = New DetectionPath(nDES)
                        DS.MyWall(i).DetectPath.GenerateFromWall(DS.MyWall(i), MyG, DS.MyWall(i).DetectPath, Xo, Yo)
                    End Try

                Else
                    Try
                        DS.MyWall(i).DetectPath.GenerateFromRTWall(DS.RT_Wal(i), MyG, DS.MyWall(i).DetectPath, Xo, Yo)

                    Catch ex As Exception
                        DS.MyWall(i).DetectPath = New DetectionPath(nDES)
                        DS.MyWall(i).DetectPath.GenerateFromRTWall(DS.RT_Wal(i), MyG, DS.MyWall(i).DetectPath, Xo, Yo)
                    End Try
                End If
            Next
        Catch ex As Exception

        End Try

        'Wall Elements PATHS: 
        Try
            w = DS.WallElements.GetUpperBound(0)
            For i = 0 To w
                Try
                    ' The wall section is looked up in ModMain.WallSections by the element's
                    ' WallProperty for the current stage MyN. A bad index throws twice and ends
                    ' the group.
                    DS.WallElements(i).DetectPath.GenerateFromWallElement(DS.WallElements(i), ModMain.WallSections(DS.WallElements(i).WallProperty(MyN)), MyG, DS.WallElements(i).DetectPath, Xo, Yo)

                Catch ex As Exception
                    DS.WallElements(i).DetectPath = New DetectionPath(nDES)
                    DS.WallElements(i).DetectPath.GenerateFromWallElement(DS.WallElements(i), ModMain.WallSections(DS.WallElements(i).WallProperty(MyN)), MyG, DS.WallElements(i).DetectPath, Xo, Yo)
                End Try
            Next

        Catch ex As Exception

        End Try

        Dim X As Double
        Dim Y As Double

        ' Left surface ACTIVE 
        'Left:
        Try
            ' Only the surfaces of the current stage MyN get paths. Left and right points both use
            ' SurfaceSettings(0) as their drawing settings.
            w = DS.Stages(MyN).SurfaceL.GetUpperBound(0)
            For i = 0 To w
                ' The point coordinates are copied to locals first because GenerateFromPoint takes
                ' them as separate values, alongside the path it writes to.
                X = DS.Stages(MyN).SurfaceL(i).X
                Y = DS.Stages(MyN).SurfaceL(i).Y
                Try
                    DS.Stages(MyN).SurfaceL(i).DetectPath.GenerateFromPoint(g, DS.SurfaceSettings(0), MyG, X, Y, Xo, Yo, DS.Stages(MyN).SurfaceL(i).DetectPath)
                Catch ex As Exception
                    DS.Stages(MyN).SurfaceL(i).DetectPath = New DetectionPath(nDES)
                    DS.Stages(MyN).SurfaceL(i).DetectPath.GenerateFromPoint(g, DS.SurfaceSettings(0), MyG, X, Y, Xo, Yo, DS.Stages(MyN).SurfaceL(i).DetectPath)
                End Try
            Next

        Catch ex As Exception
        End Try

        'Right:
        Try
            w = DS.Stages(MyN).SurfaceR.GetUpperBound(0)
            For i = 0 To w
                X = DS.Stages(MyN).SurfaceR(i).X
                Y = DS.Stages(MyN).SurfaceR(i).Y
                Try
                    DS.Stages(MyN).SurfaceR(i).DetectPath.GenerateFromPoint(g, DS.SurfaceSettings(0), MyG, X, Y, Xo, Yo, DS.Stages(MyN).SurfaceR(i).DetectPath)
                Catch ex As Exception
                    DS.Stages(MyN).SurfaceR(i).DetectPath = New DetectionPath(nDES)
                    DS.Stages(MyN).SurfaceR(i).DetectPath.GenerateFromPoint(g, DS.SurfaceSettings(0), MyG, X, Y, Xo, Yo, DS.Stages(MyN).SurfaceR(i).DetectPath)
                End Try
            Next
        Catch ex As Exception
        End Try

        ' The right-hand wall's stage data is used only when UseRightWall is set. Only its
        ' SurfaceR side is processed, and its left surface gets no paths here.
        If DS.UseRightWall Then
            Try
                w = DS.StagesR(MyN).SurfaceR.GetUpperBound(0)
                For i = 0 To w

                    X = DS.StagesR(MyN).SurfaceR(i).X
                    Y = DS.StagesR(MyN).SurfaceR(i).Y
                    Try
                        DS.StagesR(MyN).SurfaceR(i).DetectPath.GenerateFromPoint(g, DS.SurfaceSettings(0), MyG, X, Y, Xo, Yo, DS.StagesR(MyN).SurfaceR(i).DetectPath)
                    Catch ex As Exception
                        DS.StagesR(MyN).SurfaceR(i).DetectPath = New DetectionPath(nDES)
                        DS.StagesR(MyN).SurfaceR(i).DetectPath.GenerateFromPoint(g, DS.SurfaceSettings(0), MyG, X, Y, Xo, Yo, DS.StagesR(MyN).SurfaceR(i).DetectPath)
                    End Try

                Next
            Catch ex As Exception
            End Try

        End If

        'New Supports
        Try
            w = DS.Supports.GetUpperBound(0)
            For i = 0 To w
                Try
                    ' Supports receive the whole design section DS as well as the stage index, so
                    ' the generator can read other section data.
                    DS.Supports(i).DetectPath.GenerateFromSupport(DS.Supports(i), MyN, MyG, MyViewInfo, DS.Supports(i).DetectPath, Xo, Yo, SCLload, DS)
                Catch ex As Exception
                    DS.Supports(i).DetectPath = New DetectionPath(nDES)
                    DS.Supports(i).DetectPath.GenerateFromSupport(DS.Supports(i), MyN, MyG, MyViewInfo, DS.Supports(i).DetectPath, Xo, Yo, SCLload, DS)
                End Try
            Next
        Catch ex As Exception
        End Try

        'Wale Beams
        Try
            w = DS.WaleBeams.GetUpperBound(0)

            For i = 0 To w
                ' Wale beams have no retry. A missing path is created up front, and any exception
                ' from the generator ends the wale beam group. The sections come from the
                ' module-level WaleSections, not from DS.
                If DS.WaleBeams(i).DetectPath Is Nothing Then
                    DS.WaleBeams(i).DetectPath = New DetectionPath(nDES)
                End If
                DS.WaleBeams(i).DetectPath.GenerateFromWaleBeam(g, DS.WaleBeams(i), WaleSections, MyN, MyG, MyViewInfo, Xo, Yo)
            Next
        Catch ex As Exception
        End Try

        'LayerLines

        Try
            ' This is the first of two passes over the layer lines in custom line mode. It builds
            ' the path through the line's own GenerateDetectionPaths with LayerLineSettings(0).
            ' New paths here carry the extra arguments 0 and i, so the line index is stored in
            ' them.
            If DS.UseCustomLineMode = True Then
                w = DS.LayerLines.GetUpperBound(0)

                For i = 0 To w
                    If DS.LayerLines(i).DetectPath Is Nothing Then
                        DS.LayerLines(i).DetectPath = New DetectionPath(nDES, 0, i)
                    End If
                    DS.LayerLines(i).GenerateDetectionPaths(Xo, Yo, MyG, DS.LayerLines(i).DetectPath, DS.LayerLineSettings(0), nDES, g)
                Next

            End If

        Catch ex As Exception
        End Try


        'PorePressureLines
        Try
            ' Exit Try leaves the block quietly when no pore pressure lines exist, rather than
            ' relying on the exception from GetUpperBound.
            If DS.PorePressureLines Is Nothing Then Exit Try
            w = DS.PorePressureLines.GetUpperBound(0)

            For i = 0 To w
                If DS.PorePressureLines(i).DetectPath Is Nothing Then
                    DS.PorePressureLines(i).DetectPath = New DetectionPath(nDES, 0, i)
                End If
                ' Pore pressure lines reuse LayerLineSettings(0) for their outline, the same
                ' settings as layer lines.
                DS.PorePressureLines(i).GenerateDetectionPaths(Xo, Yo, MyG, DS.PorePressureLines(i).DetectPath, DS.LayerLineSettings(0), nDES, g)
            Next


        Catch ex As Exception
        End Try

        'SOIL NAILS
        Try
            w = DS.SoilNails.GetUpperBound(0)
            For i = 0 To w
                Try
                    ' Each nail draws with the tieback chosen by its own TiebackIndex. An
                    ' out-of-range index fails on both tries and ends the group.
                    DS.SoilNails(i).DetectPath.GenerateFromNail(DS.SoilNails(i), Tiebacks(DS.SoilNails(i).TiebackIndex), MyN, MyG, MyViewInfo, DS.SoilNails(i).DetectPath, Xo, Yo)
                Catch ex As Exception
                    DS.SoilNails(i).DetectPath = New DetectionPath(nDES)
                    DS.SoilNails(i).DetectPath.GenerateFromNail(DS.SoilNails(i), Tiebacks(DS.SoilNails(i).TiebackIndex), MyN, MyG, MyViewInfo, DS.SoilNails(i).DetectPath, Xo, Yo)
                End Try
            Next
        Catch ex As Exception
        End Try

        'SOIL Reinforcements
        Try
            w = DS.SoilReinforcements.GetUpperBound(0)
            For i = 0 To w
                Try
                    ' Every soil reinforcement uses Tiebacks(0), whatever reinforcement it is.
                    DS.SoilReinforcements(i).DetectPath.GenerateFromSoilReinforcement(DS.SoilReinforcements(i), Tiebacks(0), MyN, MyG, MyViewInfo, DS.SoilReinforcements(i).DetectPath, Xo, Yo)
                Catch ex As Exception
                    DS.SoilReinforcements(i).DetectPath = New DetectionPath(nDES)
                    DS.SoilReinforcements(i).DetectPath.GenerateFromSoilReinforcement(DS.SoilReinforcements(i), Tiebacks(0), MyN, MyG, MyViewInfo, DS.SoilReinforcements(i).DetectPath, Xo, Yo)
                End Try
            Next
        Catch ex As Exception
        End Try

        'FACINGS
        Try
            w = DS.SoilNailFacings.GetUpperBound(0)
            For i = 0 To w
                Try
                    DS.SoilNailFacings(i).DetectPath.GenerateFromSoilNailFacing(DS.SoilNailFacings(i), MyN, MyG, MyViewInfo, DS.SoilNailFacings(i).DetectPath, Xo, Yo)
                Catch ex As Exception
                    DS.SoilNailFacings(i).DetectPath = New DetectionPath(nDES)
                    DS.SoilNailFacings(i).DetectPath.GenerateFromSoilNailFacing(DS.SoilNailFacings(i), MyN, MyG, MyViewInfo, DS.SoilNailFacings(i).DetectPath, Xo, Yo)
                End Try
            Next
        Catch ex As Exception
        End Try

        'SURCHARGES
        'PATH:
        Try
            w = DS.Surcharges.GetUpperBound(0)
            For i = 0 To w
                Try
                    ' Surcharges get the full DS.Stages array plus MyN rather than a single stage.
                    DS.Surcharges(i).DetectPath.GenerateFromSurcharge(DS.Surcharges(i), DS.Stages, MyN, MyG, MyViewInfo, SCLload, Xo, Yo, DS.Surcharges(i).DetectPath)
                Catch ex As Exception
                    DS.Surcharges(i).DetectPath = New DetectionPath(nDES)
                    DS.Surcharges(i).DetectPath.GenerateFromSurcharge(DS.Surcharges(i), DS.Stages, MyN, MyG, MyViewInfo, SCLload, Xo, Yo, DS.Surcharges(i).DetectPath)
                End Try
            Next
        Catch ex As Exception
        End Try

        'LINES
        Try
            w = DS.LineLoads.GetUpperBound(0)
            For i = 0 To w
                Try
                    DS.LineLoads(i).DetectPath.GenerateFromLineLoad(g, DS.LineLoads(i), MyN, MyG, MyViewInfo, SCLlineLoad, Xo, Yo, DS.LineLoads(i).DetectPath)
                Catch ex As Exception
                    DS.LineLoads(i).DetectPath = New DetectionPath(nDES)
                    DS.LineLoads(i).DetectPath.GenerateFromLineLoad(g, DS.LineLoads(i), MyN, MyG, MyViewInfo, SCLlineLoad, Xo, Yo, DS.LineLoads(i).DetectPath)
                End Try
            Next

        Catch ex As Exception
        End Try

        'FOOTINGS
        Try
            ' Footings, like the uniform surcharges, point loads, vehicles, buildings and borings
            ' further down, come from module-level collections, not from DS. Footings pass ScaleX
            ' and ScaleY separately along with MyG and two fixed True flags.
            w = Footings.GetUpperBound(0)
            For i = 0 To w
                Try
                    Footings(i).DetectPath.GenerateFromFooting(g, MyG.ScaleX, MyG.ScaleY, Footings(i), MyG, MyN, MyViewInfo, True, True, Xo, Yo, Footings(i).DetectPath)
                Catch ex As Exception
                    Footings(i).DetectPath = New DetectionPath(nDES)
                    Footings(i).DetectPath.GenerateFromFooting(g, MyG.ScaleX, MyG.ScaleY, Footings(i), MyG, MyN, MyViewInfo, True, True, Xo, Yo, Footings(i).DetectPath)
                End Try
            Next

        Catch ex As Exception
        End Try

        'Ground Water Tables
        Try
            ' Without a custom water surface for this stage, the table is built as separate left
            ' and right paths from computed X limits. Otherwise the single custom surface path
            ' below is used.
            If Not DS.Water(0).UseCustomSurface(MyN) Then

                Dim X0 As Double
                Dim xi As Double
                ' By default the right-hand water path ends at the X of the last right-surface
                ' point of stage MyN.
                X0 = DS.Stages(MyN).SurfaceR(DS.Stages(MyN).SurfaceR.GetUpperBound(0)).X
                If DS.UseRightWall Then
                    xi = DS.Stages(MyN).SurfaceR(0).X
                    If DS.StagesR(MyN).UseDifferentCenterWaterEL Then
                        ' With a different centre water level between two walls, the span between
                        ' the first and last right-surface points is split. For first X 10 and
                        ' last X 60, the span is 50, so X0 = 10 + 0.4*50 = 30 ends the first
                        ' table's right path and xi = 10 + 0.6*50 = 40 starts the second table's
                        ' left path.
                        X0 = DS.Stages(MyN).SurfaceR(0).X + 0.4 * (DS.Stages(MyN).SurfaceR(DS.Stages(MyN).SurfaceR.GetUpperBound(0)).X - DS.Stages(MyN).SurfaceR(0).X)
                        xi = DS.Stages(MyN).SurfaceR(0).X + 0.6 * (DS.Stages(MyN).SurfaceR(DS.Stages(MyN).SurfaceR.GetUpperBound(0)).X - DS.Stages(MyN).SurfaceR(0).X)
                    End If
                End If

                'Left Path:
                Try

                    ' The left path runs from the first left-surface X of stage 0, not stage MyN,
                    ' to the X of wall 0. The False argument marks it as the left side, and 0 is
                    ' the water table index.
                    DS.Water(0).DetectPathL.GenerateFromGroundWaterTable(g, DS.Water(0), DS.Stages(MyN), MyN, MyG, MyViewInfo, DS.MyWall(0), True, DS.Stages(0).SurfaceL(0).X, DS.MyWall(0).X, Xo, Yo, DS.Water(0).DetectPathL, False, 0, DS)
                Catch ex As Exception
                    DS.Water(0).DetectPathL = New DetectionPath(nDES)
                    DS.Water(0).DetectPathL.GenerateFromGroundWaterTable(g, DS.Water(0), DS.Stages(MyN), MyN, MyG, MyViewInfo, DS.MyWall(0), True, DS.Stages(0).SurfaceL(0).X, DS.MyWall(0).X, Xo, Yo, DS.Water(0).DetectPathL, False, 0, DS)

                End Try

                'Right Path:
                Try

                    ' The right path starts at the first right-surface X of stage MyN and ends at
                    ' X0, so it stops at 40% of the span when the centre level differs.
                    DS.Water(0).DetectPathR.GenerateFromGroundWaterTable(g, DS.Water(0), DS.Stages(MyN), MyN, MyG, MyViewInfo, DS.MyWall(0), True, DS.Stages(MyN).SurfaceR(0).X, X0, Xo, Yo, DS.Water(0).DetectPathR, True, 0, DS)
                Catch ex As Exception

                    DS.Water(0).DetectPathR = New DetectionPath(nDES)
                    DS.Water(0).DetectPathR.GenerateFromGroundWaterTable(g, DS.Water(0), DS.Stages(MyN), MyN, MyG, MyViewInfo, DS.MyWall(0), True, DS.Stages(MyN).SurfaceR(0).X, X0, Xo, Yo, DS.Water(0).DetectPathR, True, 0, DS)

                End Try

                ' Water(1) gets a left path only when the centre level differs. Its right path is
                ' built whenever the right wall is used.
                If DS.UseRightWall Then
                    If Not DS.StagesR(MyN).UseDifferentCenterWaterEL Then
                        'no need for second water table
                    Else

                        'Left Path:
                        Try

                            DS.Water(1).DetectPathL.GenerateFromGroundWaterTable(g, DS.Water(1), DS.StagesR(MyN), MyN, MyG, MyViewInfo, DS.MyWall(1), True, xi, DS.MyWall(1).X, Xo, Yo, DS.Water(1).DetectPathL, False, 1, DS)
                        Catch ex As Exception
                            DS.Water(1).DetectPathL = New DetectionPath(nDES)
                            DS.Water(1).DetectPathL.GenerateFromGroundWaterTable(g, DS.Water(1), DS.StagesR(MyN), MyN, MyG, MyViewInfo, DS.MyWall(1), True, xi, DS.MyWall(1).X, Xo, Yo, DS.Water(1).DetectPathL, False, 1, DS)

                        End Try
                    End If
                    'Right Path:
                    Try

                        ' The second table's right path runs from the right wall stage's first
                        ' right-surface X to the project's right boundary.
                        DS.Water(1).DetectPathR.GenerateFromGroundWaterTable(g, DS.Water(1), DS.StagesR(MyN), MyN, MyG, MyViewInfo, DS.MyWall(1), True, DS.StagesR(MyN).SurfaceR(0).X, DS.ProjectInfo.Right, Xo, Yo, DS.Water(1).DetectPathR, True, 1, DS)
                    Catch ex As Exception
                        DS.Water(1).DetectPathR = New DetectionPath(nDES)
                        DS.Water(1).DetectPathR.GenerateFromGroundWaterTable(g, DS.Water(1), DS.StagesR(MyN), MyN, MyG, MyViewInfo, DS.MyWall(1), True, DS.StagesR(MyN).SurfaceR(0).X, DS.ProjectInfo.Right, Xo, Yo, DS.Water(1).DetectPathR, True, 1, DS)
                    End Try


                End If

            Else
                ' The custom surface path is created with MyN as its last argument, so each
                ' stage's surface keeps its own path.
                If DS.Water(0).CustomSurface(MyN).DetectPath Is Nothing Then
                    DS.Water(0).CustomSurface(MyN).DetectPath = New DetectionPath(nDES, , , MyN)
                End If
                DS.Water(0).CustomSurface(MyN).DetectPath.GenerateFromGroundWaterSurface(g, DS.Water(0), MyN, MyG, MyViewInfo, Xo, Yo, DS.Water(0).CustomSurface(MyN).DetectPath, nDES)

            End If
        Catch ex As Exception
        End Try

        ' The second pass over layer lines writes surface-line outlines into the same DetectPath
        ' objects the first pass filled, using SurfaceSettings(0). The Nothing check here only
        ' matters for lines the first pass did not reach.
        If DS.UseCustomLineMode = True Then
            Try

                w = DS.LayerLines.GetUpperBound(0)

                For i = 0 To w
                    If DS.LayerLines(i).DetectPath Is Nothing Then
                        DS.LayerLines(i).DetectPath = New DetectionPath(nDES)
                    End If
                    DS.LayerLines(i).DetectPath.GenerateFromSurfaceLine(g, DS.LayerLines(i), MyN, MyG, MyViewInfo, Xo, Yo, DS.LayerLines(i).DetectPath, nDES, DS.SurfaceSettings(0))
                Next

            Catch ex As Exception
            End Try
        End If

        Try
            ' Custom slope surfaces of the current stage get surface-line paths with no retry. A
            ' throw ends this group.
            w = DS.Stages(MyN).CustomSlopeSurface.GetUpperBound(0)

            For i = 0 To w
                If DS.Stages(MyN).CustomSlopeSurface(i).DetectPath Is Nothing Then
                    DS.Stages(MyN).CustomSlopeSurface(i).DetectPath = New DetectionPath(nDES)
                End If
                DS.Stages(MyN).CustomSlopeSurface(i).DetectPath.GenerateFromSurfaceLine(g, DS.Stages(MyN).CustomSlopeSurface(i), MyN, MyG, MyViewInfo, Xo, Yo, DS.Stages(MyN).CustomSlopeSurface(i).DetectPath, nDES, DS.SurfaceSettings(0))
            Next

        Catch ex As Exception
        End Try


        'PRESCRIBED CONDITIONS
        'PATH:
        Try
            w = DS.PrescribedLoads.GetUpperBound(0)
            For i = 0 To w
                Try
                    ' Prescribed and moment loads take the X and Y scales directly instead of
                    ' reading them from MyG inside the generator.
                    DS.PrescribedLoads(i).DetectPath.GenerateFromPrescribed(g, DS.PrescribedLoads(i), MyN, MyG.ScaleX, MyG.ScaleY, Xo, Yo,
                                                                            MyViewInfo, SCLload, DS.PrescribedLoads(i).DetectPath)
                Catch ex As Exception
                    DS.PrescribedLoads(i).DetectPath = New DetectionPath(nDES)
                    DS.PrescribedLoads(i).DetectPath.GenerateFromPrescribed(g, DS.PrescribedLoads(i), MyN, MyG.ScaleX, MyG.ScaleY, Xo, Yo,
                                                                            MyViewInfo, SCLload, DS.PrescribedLoads(i).DetectPath)
                End Try
            Next

        Catch ex As Exception
        End Try

        'NEW MOMENT LINES
        'PATH:
        Try
            w = DS.MomentLoads.GetUpperBound(0)
            For i = 0 To w
                Try
                    DS.MomentLoads(i).DetectPath.GenerateFromMoment(g, DS.MomentLoads(i), MyN, MyG.ScaleX, MyG.ScaleY, Xo, Yo,
                                                                            MyViewInfo, SCLload, DS.MomentLoads(i).DetectPath)
                Catch ex As Exception
                    DS.MomentLoads(i).DetectPath = New DetectionPath(nDES)
                    DS.MomentLoads(i).DetectPath.GenerateFromMoment(g, DS.MomentLoads(i), MyN, MyG.ScaleX, MyG.ScaleY, Xo, Yo,
                                                                            MyViewInfo, SCLload, DS.MomentLoads(i).DetectPath)
                End Try
            Next

        Catch ex As Exception
        End Try


        'UNIFORM AREA SURCHARGES / end anchor loads
        'PATH:
        Try
            w = UniformAreaSurcharges.GetUpperBound(0)
            For i = 0 To w
                Try
                    ' Uniform area surcharges and buildings are positioned relative to the Y of
                    ' wall 0, which is passed in as a reference level.
                    UniformAreaSurcharges(i).DetectPath.GenerateFromUniformSurcharge(MyN, UniformAreaSurcharges(i), DS.MyWall(0).Y, Xo, Yo, MyG,
                                                                                        MyViewInfo, SCLload, UniformAreaSurcharges(i).DetectPath)
                Catch ex As Exception
                    UniformAreaSurcharges(i).DetectPath = New DetectionPath(nDES)
                    UniformAreaSurcharges(i).DetectPath.GenerateFromUniformSurcharge(MyN, UniformAreaSurcharges(i), DS.MyWall(0).Y, Xo, Yo, MyG,
                                                                                        MyViewInfo, SCLload, UniformAreaSurcharges(i).DetectPath)

                End Try
            Next

        Catch ex As Exception
        End Try

        'POINT LOADS (LINE)
        'PATH:
        Try
            w = PointLoads.GetUpperBound(0)
            For i = 0 To w
                Try
                    ' Point loads and vehicles receive limYmin and limYmax, the vertical limits
                    ' the caller supplies for their drawing.
                    PointLoads(i).DetectPath.GenerateFromPointLoad2D(g, PointLoads(i), MyN, Xo, Yo, MyG, SCLlineLoad, limYmin, limYmax, PointLoads(i).DetectPath)
                Catch ex As Exception
                    PointLoads(i).DetectPath = New DetectionPath(nDES)
                    PointLoads(i).DetectPath.GenerateFromPointLoad2D(g, PointLoads(i), MyN, Xo, Yo, MyG, SCLlineLoad, limYmin, limYmax, PointLoads(i).DetectPath)
                End Try
            Next
        Catch ex As Exception
        End Try

        'VEHICLE LOADS
        'PATH:
        Try
            w = Vehicles.GetUpperBound(0)
            For i = 0 To w
                Try
                    Vehicles(i).DetectPath.GenerateFromVehicle(g, Vehicles(i), MyN, MyG, Xo, Yo, MyViewInfo, Vehicles(i).DetectPath, limYmin, limYmax)
                Catch ex As Exception
                    Vehicles(i).DetectPath = New DetectionPath(nDES)
                    Vehicles(i).DetectPath.GenerateFromVehicle(g, Vehicles(i), MyN, MyG, Xo, Yo, MyViewInfo, Vehicles(i).DetectPath, limYmin, limYmax)
                End Try
            Next
        Catch ex As Exception
        End Try

        'BUILDINGS
        'PATH:
        Try
            w = Buildings.GetUpperBound(0)
            For i = 0 To w
                Try
                    Buildings(i).DetectPath.GenerateFromBuilding(Buildings(i), MyN, DS.MyWall(0).Y, Xo, Yo, MyG, Buildings(i).DetectPath)
                Catch ex As Exception
                    Buildings(i).DetectPath = New DetectionPath(nDES)
                    Buildings(i).DetectPath.GenerateFromBuilding(Buildings(i), MyN, DS.MyWall(0).Y, Xo, Yo, MyG, Buildings(i).DetectPath)
                End Try
            Next
        Catch ex As Exception
        End Try

        'MSE WALLS

        Try
            w = DS.MSEwalls.GetUpperBound(0)

            For i = 0 To w
                Try
                    ' MSE walls catch each item separately, so one failing wall is skipped and the
                    ' rest are still processed. There is no retry with a fresh path.
                    If DS.MSEwalls(i).DetectPath Is Nothing Then
                        DS.MSEwalls(i).DetectPath = New DetectionPath(nDES)
                    End If
                    DS.MSEwalls(i).DetectPath.GenerateFromMSEwall(DS.MSEwalls(i), MyN, MyG, Xo, Yo)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception

        End Try


        'now labels for slope stability

        Try

            ' Slice result paths are built only when the stage has both slope stability and
            ' general results calculated, result option 18 or 19 is on, and slice results are
            ' shown.
            If DS.Stages(MyN).SlopeStabIsCalculated And DS.Stages(MyN).IsCalculated Then
                If DrawMyResults(18) Or DrawMyResults(19) Then

                    If Show_SliceResults Then
                        ' The slice outline goes into a local DetectionPath created with 0 rather
                        ' than nDES, and is not assigned to any stored object in this method.
                        Dim sl As New DetectionPath(0)
                        Try
                            sl.GenerateFromSlopeSurface(DS.Stages(MyN).SlopeSur, MyN, Xo, Yo, MyG, nDES)
                        Catch ex As Exception
                            'just ignore.
                            i = i
                        End Try
                    End If

                End If
            End If

        Catch ex As Exception

        End Try

        'Slope search grid and radius limits
        If Show_Assumptions And DS.Stages(MyN).AnalyzeSlopeStability Then
            ' While the "PushAddSlopeRect" command is active, the grid and radius paths are not
            ' rebuilt.
            If DeepCommandManager.IsActive("PushAddSlopeRect") Then
            Else

                'need search grid
                Try
                    ' This section and the boring section below have no outer Try. A failure on
                    ' the retry is not caught here and reaches the caller.
                    DS.SlopeSR(0).DetectPath.GenerateFromSlopeGrid(g, DS.SlopeSR(0), MyG, MyViewInfo, Xo, Yo, DS, 0)
                Catch ex As Exception
                    DS.SlopeSR(0).DetectPath = New DetectionPath(nDES)
                    DS.SlopeSR(0).DetectPath.GenerateFromSlopeGrid(g, DS.SlopeSR(0), MyG, MyViewInfo, Xo, Yo, DS, 0)
                End Try
                'and the radius limits
                Try
                    ' Radius limits use the second path field, DetectPathR, of the same search
                    ' record, so the grid and the radius limits are hit-tested separately.
                    DS.SlopeSR(0).DetectPathR.GenerateFromSlopeRadiusLimits(g, DS.SlopeSR(0), MyN, MyG, MyViewInfo, Xo, Yo, DS, 0)
                Catch ex As Exception
                    DS.SlopeSR(0).DetectPathR = New DetectionPath(nDES)
                    DS.SlopeSR(0).DetectPathR.GenerateFromSlopeRadiusLimits(g, DS.SlopeSR(0), MyN, MyG, MyViewInfo, Xo, Yo, DS, 0)
                End Try

            End If
        End If

        Dim ShowCustomS As Boolean
        Dim XoBoring As Integer

        ShowCustomS = False
        ' The boring is drawn at the normal origin unless the surface check below moves it to the
        ' right.
        XoBoring = Xo

        If Not DS.UseRightWall Then
            ' Without a right wall, the boring is moved when the left ground surface (its last
            ' point) lies below the right ground surface (its first point).
            If DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).Y <
                DS.Stages(MyN).SurfaceR(0).Y Then
                ' The new origin is the screen X of stage 0's last right-surface point. For Xo 50,
                ' point X 80, Xmin 0 and ScaleX 2, XoBoring = 50 + 80*2 = 210.
                XoBoring = Xo + (DS.Stages(0).SurfaceR(DS.Stages(0).SurfaceR.GetUpperBound(0)).X - MyG.Xmin) * MyG.ScaleX
                ShowCustomS = True
            End If
        Else
            Dim yL As Double, yR As Double
            ' With a right wall, yL is the lower of the two surface levels at the left wall and yR
            ' the lower at the right wall. The boring moves to the far right edge of the right
            ' wall stage when the left wall's level is lower.
            yL = Min(DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).Y, DS.Stages(MyN).SurfaceR(0).Y)
            yR = Min(DS.StagesR(MyN).SurfaceL(DS.StagesR(MyN).SurfaceL.GetUpperBound(0)).Y, DS.StagesR(MyN).SurfaceR(0).Y)
            If yL < yR Then
                XoBoring = Xo + (DS.StagesR(0).SurfaceR(DS.StagesR(0).SurfaceR.GetUpperBound(0)).X - MyG.Xmin) * MyG.ScaleX
                ShowCustomS = True

            End If
        End If

        Try

            ' No boring path is built when the boring is shown on the side in custom line mode.
            ' The Catch repeats this test so the retry obeys the same rule.
            If ShowBoringOnSide And DS.UseCustomLineMode Then
            Else

                ' The boring is chosen by DS.BoringIndex. ShowCustomS tells the generator whether
                ' the origin was moved to the right.
                Borings(DS.BoringIndex).DetectPath.GenerateFromBoringSection(g, Borings(DS.BoringIndex), MyG, MyN, DS, XoBoring, Yo, Borings(DS.BoringIndex).DetectPath, MyFont, MyFontC, ShowBoringOnSide, ShowCustomS)
            End If
        Catch ex As Exception
            If ShowBoringOnSide And DS.UseCustomLineMode Then
            Else
                Borings(DS.BoringIndex).DetectPath = New DetectionPath(nDES)
                Borings(DS.BoringIndex).DetectPath.GenerateFromBoringSection(g, Borings(DS.BoringIndex), MyG, MyN, DS, XoBoring, Yo, Borings(DS.BoringIndex).DetectPath, MyFont, MyFontC, ShowBoringOnSide, ShowCustomS)
            End If
        End Try

    End Sub


End Module
