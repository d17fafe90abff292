' Adds a right-hand support wall to a design section for an outside-slope analysis and builds a
' mirrored set of history stages for it. The last wall is cloned and placed at the last
' right-surface point of the first stage. Each stage in ST then yields a stage in STR whose left
' ground is the original right ground and whose right ground is a flat two-point line at the new
' wall's top. Pressures, stage methods, layer-line points and the water profile are then copied
' for the right side, and the section's right extent is reset. Each phase has its own Try block,
' so a failure does not stop later phases, and only the wall phase reports its error.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Math

Partial Module ModMain


    Public Sub ADD_RIGHTWALL(ByRef MyW() As Wall, ByRef ST() As Stage, ByRef STR() As Stage, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef DS As MOD_DesignSections.DesignSection)

        'This subroutine adds a right support wall for an outside slope analysis
        Dim i As Integer, j As Integer, Nr As Integer, Ni As Integer
        Dim offset As Double

        Dim UseConventional As Boolean
        Dim UseSprings As Boolean

        ' Spring and conventional flags come from the first design stage only and are applied to
        ' every mirrored stage below.
        UseSprings = DS.Stages(0).UseSprings
        UseConventional = DS.Stages(0).UseConventional

        Try
            'if user did not specify a right wall than make it equivalent to the original DEEP type right wall(no passive soil due to retaing wall)
            Ni = MyW.GetUpperBound(0)
            ' An empty wall array has upper bound -1, so nothing is appended in that case.
            If Ni >= 0 Then
                ReDim Preserve MyW(Ni + 1)
                ReDim Preserve DS.RT_Wal(Ni + 1)
                ReDim Preserve DS.MyWallIndex(Ni + 1)
                ReDim Preserve DS.MyRT_WallIndex(Ni + 1)
                ReDim Preserve DS.UseRT_Wall(Ni + 1)
                ' The new index and usage entries take the values of the last existing wall, not
                ' defaults.
                DS.MyRT_WallIndex(Ni + 1) = DS.MyRT_WallIndex(Ni)
                DS.MyWallIndex(Ni + 1) = DS.MyWallIndex(Ni)
                DS.UseRT_Wall(Ni + 1) = DS.UseRT_Wall(Ni)
                ' The lines after this call set the new wall's top, X, length, name and Nd from
                ' the source wall and the first stage's surface.
                Call CopyWall(MyW(Ni), MyW(Ni + 1), 0, False, False, False, False, False, DS, False, 0, True, True, True, Ni + 1, True)
                Call Copy_RT_Wall(DS.RT_Wal(0), DS.RT_Wal(1)) 'copy rotated wall 1st to 2nd
                MyW(Ni + 1).Top = MyW(Ni).Top
                ' The wall stands at the X of the last point of stage 0's right ground surface,
                ' which is the right end of the original profile.
                Nr = ST(0).SurfaceR.GetUpperBound(0)
                MyW(Ni + 1).X = ST(0).SurfaceR(Nr).X
                MyW(Ni + 1).L = MyW(Ni).L 'length
                MyW(Ni + 1).Name = "Right wall" 'name
                MyW(Ni + 1).Nd = MyW(Ni).Nd
                ' A failure here is ignored, so the wall is still added even without a coordinate
                ' path.
                Try
                    Set_RT_WallPath(DS.RT_Wal(1), DS.MyWall(1), DS.ProjectInfo) 'HERE TRY TO SET RT. WALL CO-ORDINATE PATHS
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: ERROR GENERATING RIGHT WALL")
        End Try

        Try
            'for each history stage make duplicate right wall where nodes are reflected
            Ni = ST.GetUpperBound(0) 'last stage before excavation
            ' ReDim without Preserve discards anything already in STR, giving one mirrored stage
            ' per original stage.
            ReDim STR(Ni) 'history stages for all history stages
            For i = 0 To Ni
                Nr = ST(i).SurfaceR.GetUpperBound(0)
                ReDim Preserve STR(i).SurfaceL(Nr)
                For j = 0 To Nr
                    ' The original right ground surface becomes the left surface of the mirrored
                    ' stage.
                    STR(i).SurfaceL(j).X = ST(i).SurfaceR(j).X
                    STR(i).SurfaceL(j).Y = ST(i).SurfaceR(j).Y
                    STR(i).UseConventional = UseConventional
                    STR(i).UseSprings = UseSprings
                Next j
                ' offset is the distance from the first wall to the left end of the original
                ' ground, and reusing it puts the mirrored right boundary that far beyond the new
                ' wall. Example: wall X 50 and surface start 0 give offset 50, so a right wall at
                ' X 120 with W 2 gives right-surface X values 122 and 170.
                offset = MyW(0).X - ST(i).SurfaceL(0).X
                ReDim Preserve STR(i).SurfaceR(1)
                STR(i).SurfaceR(0).X = MyW(1).X + MyW(1).W
                STR(i).SurfaceR(1).X = MyW(1).X + offset
                ' Both right-surface points take the wall top, so the ground beyond the right wall
                ' is flat.
                STR(i).SurfaceR(0).Y = MyW(1).Top
                STR(i).SurfaceR(1).Y = MyW(1).Top

                'transfer pressures
                Nr = ST(i).DR_PRESS.P.GetUpperBound(0)
                ReDim Preserve STR(i).DR_PRESS.P(Nr)
                ReDim Preserve STR(i).DR_PRESS.Y(Nr)
                For j = 0 To Nr
                    STR(i).DR_PRESS.Y(j) = ST(i).DR_PRESS.Y(j)
                    ' Only these pressures change sign, which reverses their direction for the
                    ' mirrored side. The left and right pore-pressure profiles below are copied
                    ' unchanged.
                    STR(i).DR_PRESS.P(j) = -ST(i).DR_PRESS.P(j)
                Next j

                Nr = ST(i).UPRESSL.P.GetUpperBound(0)
                ReDim Preserve STR(i).UPRESSL.P(Nr)
                ReDim Preserve STR(i).UPRESSL.Y(Nr)
                For j = 0 To Nr
                    STR(i).UPRESSL.Y(j) = ST(i).UPRESSL.Y(j)
                    STR(i).UPRESSL.P(j) = ST(i).UPRESSL.P(j)
                Next j

                Nr = ST(i).UPRESSR.P.GetUpperBound(0)
                ReDim Preserve STR(i).UPRESSR.P(Nr)
                ReDim Preserve STR(i).UPRESSR.Y(Nr)
                For j = 0 To Nr
                    STR(i).UPRESSR.Y(j) = ST(i).UPRESSR.Y(j)
                    STR(i).UPRESSR.P(j) = ST(i).UPRESSR.P(j)
                Next j
            Next i

            For i = 0 To Ni
                Call CopyStage_Methods(DS.Stages(i), DS.StagesR(i), True, True, False)
            Next i
            ' The far right point of mirrored stage 0 becomes the new right limit of the project,
            ' the section info and the global plotting range.
            DS.ProjectInfo.Right = STR(0).SurfaceR(1).X
            DS.MyInfo.Right = STR(0).SurfaceR(1).X
            DS.GlobalXY.Xmax = STR(0).SurfaceR(1).X
        Catch ex As Exception

        End Try
        'for each layer line add points between X-Y 

        'NOT CORRECT IF EXCAVATION OR PRESSURE LINES USE THE RIGHT WALL'.

        Try
            ' Errors while adding layer points are swallowed, leaving the layer lines as they
            ' were.
            Call DS.LayerLines(0).AddPointsFor2ndWall(DS)
        Catch ex As Exception
        End Try

        'EVERY STAGE GETS ANOTHER IDENTICAL WATER PROFILE BUT ON THE RIGHT WALL SIDE
        '****************************************************************************************
        Try
            If True Then
                ' Index 0 is kept and a second profile is added, and ReDim Preserve keeps existing
                ' per-stage arrays if index 1 already existed.
                ReDim Preserve DS.Water(1) 'INITIAL and FINAL(left and right)
                Ni = ST.GetUpperBound(0)
                ReDim Preserve DS.Water(1).Dexc(Ni)
                ReDim Preserve DS.Water(1).Z(Ni)
                ReDim Preserve DS.Water(1).Zexc(Ni)
                ReDim Preserve DS.Water(1).Type(Ni)
                ReDim Preserve DS.Water(1).Mode(Ni)
                ReDim Preserve DS.Water(1).UseLining(Ni)
                ReDim Preserve DS.Water(1).UseCustomSurface(Ni)
                ReDim Preserve DS.Water(1).CustomSurface(Ni)
                ReDim Preserve DS.Water(1).ConstantHead(Ni)
                ReDim Preserve DS.Water(1).UsePorePressureLines(Ni)
                ReDim Preserve DS.Water(1).UpdatePressures(Ni)
                DS.Water(1).g = DS.Water(0).g
                For i = 0 To Ni
                    DS.Water(1).Dexc(i) = DS.Water(0).Dexc(i)
                    DS.Water(1).Type(i) = DS.Water(0).Type(i)
                    DS.Water(1).Mode(i) = DS.Water(0).Mode(i)
                    ' Z and Zexc swap places, so each of the right side's two levels takes the
                    ' other level of the left side.
                    DS.Water(1).Z(i) = DS.Water(0).Zexc(i)  'drop/rise done with right surcharges
                    DS.Water(1).Zexc(i) = DS.Water(0).Z(i)
                    DS.Water(1).UseLining(i) = DS.Water(0).UseLining(i)
                    DS.Water(1).UseCustomSurface(i) = DS.Water(0).UseCustomSurface(i)
                    ' A failed surface copy leaves a new SurfaceLine for that stage, and the loop
                    ' continues.
                    Try
                        DS.Water(1).CustomSurface(i) = New ModBorings.SurfaceLine
                        DS.Water(1).CustomSurface(i).Copy(DS.Water(0).CustomSurface(i), DS.Water(1).CustomSurface(i))
                    Catch ex As Exception
                    End Try
                    DS.Water(1).ConstantHead(i) = DS.Water(0).ConstantHead(i)
                    DS.Water(1).UsePorePressureLines(i) = DS.Water(0).UsePorePressureLines(i)
                    DS.Water(1).UpdatePressures(i) = DS.Water(0).UpdatePressures(i)
                Next i
            End If
        Catch ex As Exception
        End Try

    End Sub

End Module
