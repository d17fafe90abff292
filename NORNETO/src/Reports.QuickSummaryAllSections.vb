' Builds two DevExpress reports for the design sections held in DesignSections. quickSummaryAllDS
' scans every section's stages, supports and walls to collect per-section minima and maxima,
' writes them into a string grid of two header rows plus one row per section, and passes the grid
' to an XtraReportBuilder as a titled table. quickSummaryScreen draws one stage of one section
' onto a bitmap and puts that image into a report. Both functions return Nothing if any step
' throws.
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting

Partial Module Reports

    Partial Public Class SubReport


        ''' <summary>
        ''' Builds the all-sections summary table; any exception inside the outer Try makes it
        ''' return Nothing instead of a partial report.
        ''' </summary>
        Public Shared Function quickSummaryAllDS() As XtraReport
            Dim ret As XtraReport
            Dim rb As XtraReportBuilder = New XtraReportBuilder

            Try
                Dim i, j As Integer
                Dim mnP(), mnFsPas(), mnR(), mnW() As Double
                Dim useRot(), useWater(), useEmbed(), usePas() As Boolean
                Dim fsEarth(), fsWater(), fsEmbed() As String
                Dim ta() As Double
                Dim noSupp() As Integer
                Dim MRmax(), MRmin(), Rfref(), fp(), fpW(), mnA(), mnE(), maxP(), maxN() As Double
                Dim x1, x2, dummy As Integer
                Dim Tall() As Double

                Dim reportTitle As String

                i = 0
                ' j is the last section index, so every per-section array below is sized to hold
                ' exactly one slot per section.
                j = DesignSections.GetUpperBound(0)
                Dim numsupports As Integer
                ' numsupports stays -1 when the first section has no Supports array, because
                ' GetUpperBound on Nothing throws and the catch keeps the sentinel.
                Try
                    numsupports = -1
                    numsupports = DesignSections(0).Supports.GetUpperBound(0)
                Catch bb As Exception
                    numsupports = -1
                End Try

                ' Takes the largest support upper bound across all sections; a section that
                ' throws, for example one with no supports, is skipped and does not lower the
                ' running maximum.
                For dummy = 0 To j
                    Try
                        x1 = DesignSections(dummy).Supports.GetUpperBound(0)
                        numsupports = Math.Max(x1, numsupports)
                    Catch bb As Exception

                    End Try
                Next

                x1 = j
                ReDim Preserve mnP(x1), mnFsPas(x1), mnR(x1)
                ReDim Preserve useRot(x1), useWater(x1), useEmbed(x1)
                ReDim Preserve fsEarth(x1), fsWater(x1), fsEmbed(x1)
                ReDim Preserve usePas(x1), ta(x1), noSupp(x1), Tall(x1), mnW(x1)
                ReDim Preserve fp(x1), fpW(x1), mnA(x1), mnE(x1), maxP(x1)
                ReDim Preserve maxN(x1), Rfref(x1)
                ' The support arrays are sized only when some section has supports; otherwise they
                ' stay Nothing and the support loop further down throws into its own catch.
                If numsupports >= 0 Then
                    ReDim Preserve MRmin(numsupports), MRmax(numsupports)
                End If

                x2 = 0
                fsEarth(x2) = "No Calc"
                fsWater(x2) = "No Calc"
                useRot(x2) = False
                useWater(x2) = False

                ' Per section, the minima start at 1000 so the first stage value always replaces
                ' them, and each flag records whether any stage contributed to that column.
                For x1 = 0 To j
                    mnP(x1) = 1000
                    mnR(x1) = 1000
                    mnW(x1) = 1000
                    mnFsPas(x1) = 1000
                    usePas(x1) = False
                    useRot(x1) = False
                    useEmbed(x1) = False
                    ' The right wall's StagesR is read with the same index x2, so when
                    ' UseRightWall is set it needs at least as many entries as Stages.
                    For x2 = 0 To DesignSections(x1).Stages.GetUpperBound(0)
                        ' For wall type 7 all three flags are forced on and the passive, rotation
                        ' and bearing minima are taken from every stage without checking its
                        ' Use_FS flags; embedment is not collected for this type.
                        If DesignSections(x1).MyWall(0).WallType = 7 Then
                            usePas(x1) = True
                            useRot(x1) = True
                            useWater(x1) = True
                            mnFsPas(x1) = Math.Min(DesignSections(x1).Stages(x2).ToeFSpas, mnFsPas(x1))
                            mnP(x1) = Math.Min(DesignSections(x1).Stages(x2).ToeFSrot, mnP(x1))
                            mnW(x1) = Math.Min(DesignSections(x1).Stages(x2).FS_Bearing, mnW(x1))
                        Else
                            ' For other wall types each factor is included only when the stage's
                            ' own Use_FS flag for it is set.
                            If DesignSections(x1).Stages(x2).Use_FS_PAS Then
                                useWater(x1) = True
                                mnFsPas(x1) = Math.Min(DesignSections(x1).Stages(x2).ToeFSpas, mnFsPas(x1))
                            End If
                            If DesignSections(x1).Stages(x2).Use_FS_ROT Then
                                useRot(x1) = True
                                mnP(x1) = Math.Min(DesignSections(x1).Stages(x2).ToeFSrot, mnP(x1))
                            End If
                            If DesignSections(x1).Stages(x2).Use_FS_Embed Then
                                useEmbed(x1) = True
                                mnR(x1) = Math.Min(DesignSections(x1).Stages(x2).ToeFSembed, mnR(x1))
                            End If
                        End If
                        ' The right wall uses the same rules, so the section minimum is taken over
                        ' both walls; for example a left rotation factor of 1.8 and a right one of
                        ' 1.4 give 1.4.
                        If DesignSections(x1).UseRightWall Then
                            If DesignSections(x1).MyWall(1).WallType = 7 Then
                                usePas(x1) = True
                                useRot(x1) = True
                                useWater(x1) = True
                                mnFsPas(x1) = Math.Min(DesignSections(x1).StagesR(x2).ToeFSpas, mnFsPas(x1))
                                mnP(x1) = Math.Min(DesignSections(x1).StagesR(x2).ToeFSrot, mnP(x1))
                                mnW(x1) = Math.Min(DesignSections(x1).StagesR(x2).FS_Bearing, mnW(x1))
                            Else
                                If DesignSections(x1).StagesR(x2).Use_FS_PAS Then
                                    useWater(x1) = True
                                    mnFsPas(x1) = Math.Min(DesignSections(x1).StagesR(x2).ToeFSpas, mnFsPas(x1))
                                End If
                                If DesignSections(x1).StagesR(x2).Use_FS_ROT Then
                                    useRot(x1) = True
                                    mnP(x1) = Math.Min(DesignSections(x1).StagesR(x2).ToeFSrot, mnP(x1))
                                End If
                                If DesignSections(x1).StagesR(x2).Use_FS_Embed Then
                                    useEmbed(x1) = True
                                    mnR(x1) = Math.Min(DesignSections(x1).StagesR(x2).ToeFSembed, mnR(x1))
                                End If
                            End If
                        End If
                    Next x2

                    ' Support reactions are divided by S; Rfref keeps the largest absolute value
                    ' of Rmin/S or Rmax/S. For example, Rmin -30, Rmax 20 and S 2 give 15 and 10,
                    ' so Rfref becomes 15.
                    Try
                        For x2 = 0 To DesignSections(x1).Supports.GetUpperBound(0)
                            MRmin(x2) = Math.Min(DesignSections(x1).Supports(x2).Rmin / DesignSections(x1).Supports(x2).S, MRmin(x2))
                            MRmax(x2) = Math.Max(DesignSections(x1).Supports(x2).Rmax / DesignSections(x1).Supports(x2).S, MRmax(x2))
                            Rfref(x1) = Math.Max(Math.Abs(DesignSections(x1).Supports(x2).Rmin / DesignSections(x1).Supports(x2).S), Rfref(x1))
                            Rfref(x1) = Math.Max(Math.Abs(DesignSections(x1).Supports(x2).Rmax / DesignSections(x1).Supports(x2).S), Rfref(x1))
                        Next
                    Catch ex As Exception

                    End Try

                    ' Wall moments are divided by S, made positive and rounded to 2 decimals; a
                    ' right wall replaces the value only if its own result is larger.
                    maxP(x1) = Math.Round(Math.Abs(DesignSections(x1).MyWall(0).MmaxP / DesignSections(x1).MyWall(0).S), 2)
                    maxN(x1) = Math.Round(Math.Abs(DesignSections(x1).MyWall(0).MmaxN / DesignSections(x1).MyWall(0).S), 2)
                    If DesignSections(x1).UseRightWall Then
                        maxP(x1) = Math.Max(Math.Round(Math.Abs(DesignSections(x1).MyWall(1).MmaxP / DesignSections(x1).MyWall(1).S), 2), maxP(x1))
                        maxN(x1) = Math.Max(Math.Round(Math.Abs(DesignSections(x1).MyWall(1).MmaxN / DesignSections(x1).MyWall(1).S), 2), maxN(x1))
                    End If
                Next

                ' Nine column widths, one per first-index slot of dataG.
                Dim wid() As Integer = New Integer() {80, 80, 80, 80, 80, 80, 80, 80, 80}

                ' The first index is the column (0 to 8) and the second is the row; rows 0 and 1
                ' hold the header text and units, so with 3 sections the grid is dataG(8, 4) and
                ' data fills rows 2 to 4.
                Dim dataG(8, DesignSections.GetUpperBound(0) + 2) As String

                dataG(0, 0) = "#"
                dataG(0, 1) = ""
                dataG(1, 0) = "Design Section"
                dataG(1, 1) = "Name"
                dataG(2, 0) = "Max. Pos. M"
                ' The moment columns show the project's moment unit per length unit, matching the
                ' division of moments by S above.
                dataG(2, 1) = MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL
                dataG(3, 0) = "Max. Neg. M"
                dataG(3, 1) = MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL
                dataG(4, 0) = "FS Toe"
                dataG(4, 1) = "Passive"
                dataG(5, 0) = "FS Toe"
                dataG(5, 1) = "Rotation"
                dataG(6, 0) = "FS Toe"
                dataG(6, 1) = "Embedment"
                dataG(7, 0) = "FS Toe"
                dataG(7, 1) = "Bearing"
                dataG(8, 0) = "Max Support R"
                dataG(8, 1) = MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL

                ' Each section fills row i + 2; a factor column shows "-" when no stage
                ' contributed, so the 1000 starting value is never printed.
                For i = 0 To DesignSections.GetUpperBound(0)
                    dataG(0, i + 2) = i.ToString
                    dataG(1, i + 2) = DesignSections(i).Name
                    dataG(2, i + 2) = Math.Round(maxP(i), 2).ToString
                    dataG(3, i + 2) = Math.Round(maxN(i), 2).ToString
                    ' The passive column is gated by useWater and the bearing column by usePas,
                    ' following the flags set in the scan above.
                    If useWater(i) Then
                        dataG(4, i + 2) = Math.Round(mnFsPas(i), 3).ToString
                    Else
                        dataG(4, i + 2) = "-"
                    End If
                    If useRot(i) Then
                        dataG(5, i + 2) = Math.Round(mnP(i), 3).ToString
                    Else
                        dataG(5, i + 2) = "-"
                    End If
                    If useEmbed(i) Then
                        dataG(6, i + 2) = Math.Round(mnR(i), 3).ToString
                    Else
                        dataG(6, i + 2) = "-"
                    End If
                    If usePas(i) Then
                        dataG(7, i + 2) = Math.Round(mnW(i), 3).ToString
                    Else
                        dataG(7, i + 2) = "-"
                    End If
                    ' The support column is always filled; a section with no supports shows 0
                    ' because Rfref starts at zero after ReDim.
                    dataG(8, i + 2) = Math.Round(Rfref(i), 3).ToString
                Next

                reportTitle = lstr(21)
                ' The title label gets a 2-wide bottom border and a small gap before the table,
                ' which has borders on all four sides.
                Dim titleLabel As XRLabel = rb.addLine(SECTION_TITLE_LEFT, 600, reportTitle, SECTION_TITLE_FONT)
                titleLabel.Borders = BorderSide.Bottom
                titleLabel.BorderWidth = 2
                rb.addSpace(4)

                rb.addTable(0, wid, dataG, BorderSide.Left + BorderSide.Right + BorderSide.Top + BorderSide.Bottom, TABLE_FONT, 2, True)

                ret = rb.getReport()

            Catch ex As Exception
                ret = Nothing
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Renders stage stIndex of section dsIndex as an image report; an out-of-range index or a
        ''' drawing error is caught and gives Nothing.
        ''' </summary>
        Public Shared Function quickSummaryScreen(ByVal dsIndex As Integer, ByVal stIndex As Integer) As XtraReport

            Dim ret As XtraReport
            Dim rb As XtraReportBuilder = New XtraReportBuilder
            Try
                ' The bitmap is 622 by 780 while the drawing call is given a width of 570, leaving
                ' a strip at the right of the image.
                Dim bmp As Bitmap = New Bitmap(Width:=622, Height:=780)
                Dim filename As String = MyProjectFilename

                ' Long project paths are shortened to the first 5 characters, "..", and the last
                ' 60; a 100-character path becomes 67 characters.
                If filename.Length > 60 Then
                    filename = MyProjectFilename.Substring(0, 5) & ".." & MyProjectFilename.Substring(filename.Length - 60)
                End If

                ' The Using block disposes the Graphics before the bitmap is passed to the
                ' builder, so all drawing is finished by then.
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    ' The sketch origin uses XoGen and ZoGen shifted by 50, together with the
                    ' global report display flags.
                    UpdateExcavationStages(DesignSections(dsIndex), g, 570, 780, DesignSections(dsIndex).Stages(stIndex), DesignSections(dsIndex).MyInfo, DesignSections(dsIndex).GlobalXY, stIndex, XoGen, ZoGen - 50, ShowInfoOnSideInReports, ShowAssumptionsOnBottomReports, True, DrawMyResults, dsIndex)
                End Using

                ' When useInfoRectInSketches is set, the image passed on is the one returned by
                ' Utils.insertInfoRectangle, given the stage name, engineer, company, the
                ' shortened file name and today's short date.
                If useInfoRectInSketches Then
                    rb.addImage(0, Utils.insertInfoRectangle(bmp, DesignSections(dsIndex).Stages(stIndex).Name, GeneralInfo.Engineer, GeneralInfo.Company, Utils.infoRectOwner(), Utils.infoRectVersion(), filename, Date.Now.ToShortDateString()))
                Else
                    rb.addImage(0, bmp)
                End If

                ret = rb.getReport()
            Catch ex As Exception
                ret = Nothing
            End Try
            Return ret
        End Function

    End Class

End Module
