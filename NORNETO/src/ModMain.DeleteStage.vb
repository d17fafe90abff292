' Removes one construction stage from a design section. Del_Stage moves every later stage down one
' slot and shrinks the stage array, then DeleteStage asks each stage-indexed collection of the
' section (wall, supports, nails, loads, water, soil and material changes) to drop the same index.
' Each collection has its own Try block, so one failure does not stop the rest. Only the
' stage-array and wall steps report errors; the others are ignored. Footings and buildings, held
' outside the section, are trimmed only when their per-stage arrays are longer than every design
' section's stage list.
Imports System.Windows.Forms
Imports DEEPEX, CBIOS4NET
Imports XCAD4NET
Imports DeepExCloud
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI
Imports NORNETO.MOD_Footings
Imports NORNETO.MOD_DesignSections

Partial Module ModMain
    ''' <summary>
    ''' Does nothing when ST holds a single stage (upper bound 0), so a section always keeps at
    ''' least one stage.
    ''' </summary>
    Public Sub DeleteStage(ByRef ST() As Stage, ByVal MyN As Integer, ByRef DS As DesignSection)

        Dim Num_stages As Integer
        ' Read before Del_Stage shrinks ST, so the helpers below get the old last index: with
        ' stages 0..4 they receive 4 while ST ends at 0..3.
        Num_stages = ST.GetUpperBound(0)


        Dim i As Integer, b As Integer, UB As Integer, m As Integer, Z As Integer, e As Integer, W As Integer
        Dim NrFt As Integer, q As Integer


        If ST.GetUpperBound(0) > 0 Then


            Try
                Del_Stage(ST, MyN, True)

            Catch ex As Exception
                MsgBox(ex.ToString, , "DEEP: Error deleting stage for stage options")
            End Try



            Try
                ' TEAM is a module-level collection rather than part of DS, and errors here are
                ' ignored.
                Delete_StageForCrews(TEAM, MyN)
            Catch ex As Exception

            End Try

            Try
                Del_Stage_Wall(DS.MyWall(0), MyN, Num_stages)
            Catch ex As Exception
                MsgBox(ex.ToString, , "DEEP: Error deleting stage for wall")
            End Try
            Try
                ' Called on the first element but given the whole array, so it works on every wall
                ' element; the same pattern is used for wale beams and nail facings.
                DS.WallElements(0).DeleteStage(MyN, DS.WallElements)

            Catch ex As Exception

            End Try
            Try
                DS.WaleBeams(0).DeleteStage(MyN, False, DS.WaleBeams)
            Catch ex As Exception

            End Try
            Try
                ' The Try wraps the whole loop, so if one line throws, the lines after it keep
                ' their entry for the deleted stage.
                W = DS.LayerLines.GetUpperBound(0)
                For b = 0 To W
                    DS.LayerLines(b).RemoveStage(MyN)
                Next b

            Catch ex As Exception

            End Try
            Try
                W = DS.PorePressureLines.GetUpperBound(0)
                For b = 0 To W
                    DS.PorePressureLines(b).RemoveStage(MyN)
                Next b


            Catch ex As Exception

            End Try
            Try
                NrFt = DS.Supports.GetUpperBound(0)

                Del_Stage_Supports(DS.Supports, MyN, Num_stages)
            Catch ex As Exception

            End Try
            Try
                Z = DS.SoilNails.GetUpperBound(0)
                For b = 0 To Z
                    DS.SoilNails(b).DeleteStage(MyN)
                Next
            Catch ex As Exception

            End Try
            Try
                Z = DS.SoilReinforcements.GetUpperBound(0)
                For b = 0 To Z
                    DS.SoilReinforcements(b).DeleteStage(MyN)
                Next
            Catch ex As Exception

            End Try
            Try
                DS.SoilNailFacings(0).DeleteStage(MyN, DS.SoilNailFacings)

            Catch ex As Exception

            End Try


            Try
                NrFt = DS.LineLoads.GetUpperBound(0)

                ' Surface line loads are adjusted in the next block, after their stage entries
                ' have been removed here.
                Del_Stage_LineLoads(DS.LineLoads, MyN, Num_stages)
            Catch ex As Exception

            End Try

            Try
                NrFt = DS.LineLoads.GetUpperBound(0)
                For b = 0 To NrFt
                    If DS.LineLoads(b).IsSurface Then
                        ' Loads flagged IsSurface are recomputed from the section's current stages
                        ' and wall, so this must follow Del_Stage_LineLoads.
                        AdjustSurfaceLineLoad(DS.LineLoads(b), DS.Stages, DS.StagesR, DS.MyWall, DS)
                    End If
                Next
            Catch ex As Exception

            End Try


            Try
                NrFt = DS.Surcharges.GetUpperBound(0)

                Del_Stage_Surcharges(DS.Surcharges, MyN, Num_stages)
            Catch ex As Exception

            End Try



            Try
                NrFt = DS.Surcharges.GetUpperBound(0)
                For b = 0 To NrFt
                    If DS.Surcharges(b).IsSurface Then
                        ' Same refit as for surface line loads, done after Del_Stage_Surcharges.
                        AdjustSurfaceSurcharge(DS.Surcharges(b), DS.Stages, DS.StagesR, DS.MyWall, DS)
                    End If
                Next
            Catch ex As Exception

            End Try

            ' Stays 0 if the scan below fails; footings and buildings are then trimmed whenever
            ' they hold more than one stage entry.
            Dim maxStage As Integer = 0

            Try
                'prevent items for number in design sections
                Dim UBS As Integer = DesignSections.GetUpperBound(0)
                For i = 0 To UBS
                    ' Takes the largest stage upper bound over all design sections, including this
                    ' one after its stage was removed.
                    maxStage = Math.Max(maxStage, DesignSections(i).Stages.GetUpperBound(0))
                Next

            Catch ex As Exception

            End Try

            Try
                'footings
                Dim numStagesWithFTresults = Footings(0).IsActive.GetUpperBound(0)

                ' Footings are shared across sections, so entries go only when they reach past
                ' every section's stages. With section bounds 3 and 4 and an IsActive bound of 5,
                ' 5 > 4 and they are trimmed; with a bound of 4 they are kept.
                If numStagesWithFTresults > maxStage Then

                    Dim nftg = Footings.GetUpperBound(0)
                    For i = 0 To nftg
                        Erase_Stage_For_Footing(Footings(i), MyN, DS.Stages, DS.MyWall(0))
                    Next


                End If

            Catch ex As Exception

            End Try

            Try
                Del_Stage_Water(DS.Water(0), MyN, Num_stages)
                ' Recomputes the groundwater level only after the water stage data has been
                ' shifted, and is passed the same old stage count.
                Set_GroundWaterEL(DS.Water(0), MyN, Num_stages, DS)

            Catch ex As Exception

            End Try

            Try
                Num_stages = ST.GetUpperBound(0)

                Dim numStagesWithFTresults = Buildings(0).IsActive.GetUpperBound(0)

                ' Applies the footing rule to buildings, using the same maxStage.
                If numStagesWithFTresults > maxStage Then
                    Dim nftg = Buildings.GetUpperBound(0)
                    For i = 0 To nftg
                        DeleteStage_ForBuilding(Buildings(i), MyN, DS.Stages, DS.MyWall(0))
                    Next

                End If


            Catch ex As Exception

            End Try

            Try

                DeleteStage_PrescribedLoads(DS.PrescribedLoads, MyN)
            Catch ex As Exception

            End Try

            Try
                Dim ubml = DS.MomentLoads.GetUpperBound(0)
                For i = 0 To ubml
                    ' Each moment load drops its entry; a failure stops the loop for the later
                    ' loads.
                    DS.MomentLoads(i).DeleteStage(MyN)

                Next
            Catch ex As Exception

            End Try

            Try

                Delete_Stage_ForSoilChange(DS.Soil_Changes, MyN)
            Catch ex As Exception

            End Try

            Try

                Dim U As Integer = DS.MAT_Changes.GetUpperBound(0)

                For i = 0 To U

                    ' Material changes are handled one by one in the same way as moment loads.
                    DS.MAT_Changes(i).DeleteStage(MyN)

                Next i
            Catch ex As Exception

            End Try
        End If


    End Sub




    ''' <summary>
    ''' Deletes stage MyN by copying each later stage onto the slot before it, then cutting the last
    ''' slot. With stages 0..3 and MyN = 1, stage 2 goes to 1, stage 3 goes to 2, and ST ends as
    ''' 0..2.
    ''' </summary>
    Public Sub Del_Stage(ByRef ST() As Stage, ByVal MyN As Integer, ByRef IncludeCustomSlopes As Boolean)

        ' delete surcharges
        Dim Num_stages As Integer
        Num_stages = ST.GetUpperBound(0)
        Dim i As Integer
        Dim StartStage As Integer
        Dim NewStage As Integer, NrLsrc As Integer, NrRsrc As Integer, NrGsrc As Integer, NrDR As Integer
        If MyN < Num_stages Then
            For StartStage = MyN To Num_stages - 1
                NewStage = StartStage + 1
                NrLsrc = ST(NewStage).SurfaceL.GetUpperBound(0)
                NrRsrc = ST(NewStage).SurfaceR.GetUpperBound(0)
                ST(StartStage).Name = ST(NewStage).Name
                ' The surface and pressure arrays below are resized to the source's length before
                ' copying, so the target ends with exactly the next stage's points, whether it had
                ' more or fewer.
                CopyStage_Methods(ST(NewStage), ST(StartStage), True, True, IncludeCustomSlopes)
                ST(StartStage).IncludeInReport = ST(NewStage).IncludeInReport
                ReDim Preserve ST(StartStage).SurfaceL(NrLsrc)
                ReDim Preserve ST(StartStage).SurfaceR(NrRsrc)

                For i = 0 To NrLsrc
                    ST(StartStage).SurfaceL(i).Y = ST(NewStage).SurfaceL(i).Y
                    ST(StartStage).SurfaceL(i).X = ST(NewStage).SurfaceL(i).X
                Next i
                For i = 0 To NrRsrc
                    ST(StartStage).SurfaceR(i).Y = ST(NewStage).SurfaceR(i).Y
                    ST(StartStage).SurfaceR(i).X = ST(NewStage).SurfaceR(i).X
                Next i
                NrDR = ST(NewStage).DR_PRESS.Y.GetUpperBound(0)
                ReDim Preserve ST(StartStage).DR_PRESS.Y(NrDR)
                ReDim Preserve ST(StartStage).DR_PRESS.P(NrDR)

                For i = 0 To NrDR
                    ST(StartStage).DR_PRESS.Y(i) = ST(NewStage).DR_PRESS.Y(i)
                    ST(StartStage).DR_PRESS.P(i) = ST(NewStage).DR_PRESS.P(i)
                Next i

                ' The left and right pressure copies are wrapped separately. If one throws, the
                ' target keeps its own values for that side and the shift goes on.
                Try


                    NrDR = ST(NewStage).UPRESSL.Y.GetUpperBound(0)
                    ReDim Preserve ST(StartStage).UPRESSL.Y(NrDR)
                    ReDim Preserve ST(StartStage).UPRESSL.P(NrDR)

                    For i = 0 To NrDR
                        ST(StartStage).UPRESSL.Y(i) = ST(NewStage).UPRESSL.Y(i)
                        ST(StartStage).UPRESSL.P(i) = ST(NewStage).UPRESSL.P(i)
                    Next i

                Catch ex As Exception

                End Try
                Try
                    NrDR = ST(NewStage).UPRESSR.Y.GetUpperBound(0)
                    ReDim Preserve ST(StartStage).UPRESSR.Y(NrDR)
                    ReDim Preserve ST(StartStage).UPRESSR.P(NrDR)

                    For i = 0 To NrDR
                        ST(StartStage).UPRESSR.Y(i) = ST(NewStage).UPRESSR.Y(i)
                        ST(StartStage).UPRESSR.P(i) = ST(NewStage).UPRESSR.P(i)
                    Next i
                Catch ex As Exception

                End Try

            Next StartStage

            ' The last slot now duplicates the one before it, so it is dropped.
            ReDim Preserve ST(Num_stages - 1)
        Else
            ' MyN is the last index, so nothing needs shifting and the array is only shortened.
            ReDim Preserve ST(Num_stages - 1)
        End If


    End Sub



End Module
