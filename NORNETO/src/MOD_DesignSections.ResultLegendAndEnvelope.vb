' Prepares and combines wall-analysis results for display. It sets the long and short titles of
' the result series in Italian or English, builds the series mask that the design-section result
' legend draws, and writes soil design-code choices into the stages of a design section. It also
' builds global envelopes: a section's own moment, shear, displacement, support and element
' envelopes are copied into the "global" fields, then widened with those of the calculated
' sections linked to it. Shared state is the `DesignSections`/`DS` arrays and module flags such as
' `Show_CapacityM`. Most failures are swallowed by empty `Catch` blocks, leaving partial results
' in place.
Imports System.Math
Imports NORNETO.ModSettings
Imports NORNETO.ModNum
Imports Elegant.Ui
Imports Microsoft.VisualBasic.ApplicationServices

Partial Module MOD_DesignSections

    ''' <summary>
    ''' Lnumber = 1 writes Italian labels; any other value writes English ones. Only indices 0–4,
    ''' 6–10, 23, 24 and 26–34 are written, the same set in both branches, so series keep their
    ''' meaning by index whatever the language. Other entries keep their previous titles. MyDS needs
    ''' an upper bound of at least 34; a shorter array throws part way through, and the empty Catch
    ''' leaves the earlier entries renamed and the later ones unchanged.
    ''' </summary>
    Public Function ResetResultDataSeriesSettingsLanguage(ByRef MyDS() As MODgraphs.DataSeriesSettings, ByRef Lnumber As Integer) As Object
        Dim i As Integer
        Try
            If Lnumber <> 1 Then
                i = 0
                MyDS(i).Title = "Effective hor. soil pressures"
                MyDS(i).ShortTitle = "Soil sh'"
                i = 1
                MyDS(i).Title = "Total vertical soil pressures"
                MyDS(i).ShortTitle = "Soil svt"
                i = 2
                MyDS(i).Title = "Effective vertical soil pressures"
                MyDS(i).ShortTitle = "Soil sv'"
                i = 3
                MyDS(i).Title = "Net total wall pressures (factored)"
                MyDS(i).ShortTitle = "Net hor. WL"
                i = 4
                MyDS(i).Title = "Net Factored Water Pressures"
                MyDS(i).ShortTitle = "Water uNet"
                i = 6
                MyDS(i).Title = "Water Pressures"
                MyDS(i).ShortTitle = "Water u"
                i = 7
                MyDS(i).Title = "Surcharge"
                MyDS(i).ShortTitle = "Sur. q"
                i = 8
                MyDS(i).Title = "Wall Bending"
                MyDS(i).ShortTitle = "Moment"
                i = 9
                MyDS(i).Title = "Wall Shear"
                MyDS(i).ShortTitle = "Shear"
                i = 10
                MyDS(i).Title = "Wall Displacement"
                MyDS(i).ShortTitle = "Wall Dx"
                i = 23
                MyDS(i).Title = "Seismic pressures"
                MyDS(i).ShortTitle = "EQ."
                i = 24
                MyDS(i).Title = "Surface Settlement"
                MyDS(i).ShortTitle = "Settlement Dz"
                i = 26
                MyDS(i).Title = "Moment capacity"
                MyDS(i).ShortTitle = "Wall Mcap"
                i = 27
                MyDS(i).Title = "Shear capacity"
                MyDS(i).ShortTitle = "Wall Vcap"
                i = 28
                MyDS(i).Title = "Axial wall force (+comp)"
                MyDS(i).ShortTitle = "Axial force (+comp.)"
                i = 29
                MyDS(i).Title = "Hydraulic Gradient"
                MyDS(i).ShortTitle = "iHYD"
                i = 30
                MyDS(i).Title = "Combined wall check ratio"
                MyDS(i).ShortTitle = "Wall comb."
                i = 31
                MyDS(i).Title = "Moment wall check ratio"
                MyDS(i).ShortTitle = "Moment RAT."
                i = 32
                MyDS(i).Title = "Shear wall check ratio"
                MyDS(i).ShortTitle = "Shear RAT."
                i = 33
                MyDS(i).Title = "Ultimate cumulative axial geotech capacity (comp)"
                MyDS(i).ShortTitle = "Cap.geo.ULT (+Comp)"
                i = 34
                MyDS(i).Title = "Design cumulative axial geotech capacity (comp)"
                MyDS(i).ShortTitle = "Cap.geo.DES (+Comp)"
            Else
                i = 0
                MyDS(i).Title = "Sforzi efficaci orizzontali"
                MyDS(i).ShortTitle = "Terreno sh'"
                i = 1
                MyDS(i).Title = "Sforzi totali verticali"
                MyDS(i).ShortTitle = "Terreno svt"
                i = 2
                MyDS(i).Title = "Sforzi efficaci verticali"
                MyDS(i).ShortTitle = "Terreno sv'"
                i = 3
                MyDS(i).Title = "Sforzi totali netti (fattorizzati)"
                MyDS(i).ShortTitle = "Netti or. WL"
                i = 4
                MyDS(i).Title = "Pressioni dell'acqua nette fatorrizzate"
                MyDS(i).ShortTitle = "Acqua uNet"
                i = 6
                MyDS(i).Title = "Pressioni dell'acqua"
                MyDS(i).ShortTitle = "Acqua u"
                i = 7
                MyDS(i).Title = "Sovraccarico"
                MyDS(i).ShortTitle = "Sovr. q"
                i = 8
                MyDS(i).Title = "Momenti flettenti"
                MyDS(i).ShortTitle = "Momento"
                i = 9
                MyDS(i).Title = "Azioni taglianti"
                MyDS(i).ShortTitle = "Taglio"
                i = 10
                MyDS(i).Title = "Spostamenti"
                MyDS(i).ShortTitle = "Paratia Dx"
                i = 23
                MyDS(i).Title = "Pressioni sismiche"
                MyDS(i).ShortTitle = "Sisma"
                i = 24
                MyDS(i).Title = "Cedimenti"
                MyDS(i).ShortTitle = "Cedimento Dz"
                i = 26
                MyDS(i).Title = "Momento resistente"
                MyDS(i).ShortTitle = "Paratia Mcap"
                i = 27
                MyDS(i).Title = "Capacita' a taglio"
                MyDS(i).ShortTitle = "Paratia Vcap"
                i = 28
                MyDS(i).Title = "Azione assiale (+comp.)"
                MyDS(i).ShortTitle = "Assiale (+comp.)"
                i = 29
                MyDS(i).Title = "Gradiente idraulico"
                MyDS(i).ShortTitle = "iHYD"
                i = 30
                MyDS(i).Title = "Tasso di sfruttamento combinato"
                MyDS(i).ShortTitle = "Paratia comb."
                i = 31
                MyDS(i).Title = "Tasso di sfruttamento momento"
                MyDS(i).ShortTitle = "Momento RAT."
                i = 32
                MyDS(i).Title = "Tasso di sfruttamento taglio"
                MyDS(i).ShortTitle = "Taglio RAT."
                i = 33
                ' Entries 33 and 34 get the same text here as in the other branch.
                MyDS(i).Title = "Ultimate cumulative axial geotech capacity (comp)"
                MyDS(i).ShortTitle = "Cap.geo.ULT (+Comp)"
                i = 34
                MyDS(i).Title = "Design cumulative axial geotech capacity (comp)"
                MyDS(i).ShortTitle = "Cap.geo.DES (+Comp)"
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Turns the per-series display flags in DRB into a DrawSeries mask of the same size, then
    ''' draws the legend only if at least one series is selected. DRB must reach index 36. With a
    ''' shorter array, the read at 35 or 36 throws, and the Catch skips drawing the legend entirely.
    ''' Indices 5, 11–22 and 25 are never put in the mask.
    ''' </summary>
    Public Sub DrawDesignSectionResultLegend(ByRef g As Graphics, ByRef MyG As MODgraphs.GraphSetting, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyWidth As Integer, ByRef DRB() As Boolean, ByRef MyDS() As MODgraphs.DataSeriesSettings, ByRef AllignToBottom As Boolean, ByRef MyFont As Font, ByRef DoNotDrawOnRightB As Boolean)
        Dim n As Integer = DRB.GetUpperBound(0)
        Dim HasSeries As Boolean
        Dim DrawSeries(n) As Boolean
        Try
            If DRB(0) Then
                DrawSeries(0) = True
                HasSeries = True
            End If
            If DRB(1) Then
                DrawSeries(1) = True
                HasSeries = True
            End If
            If DRB(2) Then
                DrawSeries(2) = True
                HasSeries = True
            End If
            If DRB(3) Then
                DrawSeries(3) = True
                HasSeries = True
            End If
            If DRB(4) Then
                DrawSeries(4) = True
                HasSeries = True
            End If
            If DRB(6) Then
                DrawSeries(6) = True
                HasSeries = True
            End If
            If DRB(7) Then
                DrawSeries(7) = True
                HasSeries = True
            End If
            ' DRB(26) and DRB(27) are overwritten, not read as input. The moment-capacity series
            ' is shown only together with bending (8) while Show_CapacityM is on. The same pattern
            ' applies below to shear capacity (27) with shear (9) and Show_CapacityV. Because DRB
            ' is an array, the caller sees these changed flags.
            DRB(26) = False
            If DRB(8) Then
                If Show_CapacityM Then DRB(26) = True
                DrawSeries(8) = True
                DrawSeries(26) = DRB(26)
                HasSeries = True
            End If
            DRB(27) = False
            If DRB(9) Then
                DrawSeries(9) = True
                If Show_CapacityV Then DRB(27) = True
                DrawSeries(27) = DRB(27)
                HasSeries = True
            End If
            If DRB(10) Then
                DrawSeries(10) = True
                HasSeries = True
            End If
            If DRB(23) Then
                DrawSeries(23) = True
                HasSeries = True
            End If
            If DRB(24) Then
                DrawSeries(24) = True
                HasSeries = True
            End If
            If DRB(28) Then
                DrawSeries(28) = True
                ' The pile geotechnical capacity series 33 and 34 can appear only alongside axial
                ' force (28), and only when piles are enabled. They never set HasSeries by
                ' themselves.
                If MOD_Piles.EnablePiles Then DrawSeries(33) = True
                If MOD_Piles.EnablePiles Then DrawSeries(34) = True
                HasSeries = True
            End If
            If DRB(29) Then
                DrawSeries(29) = True
                HasSeries = True
            End If
            ' The check-ratio series 30–32 are honoured only when Show_WallRatiosAsDiagrams is on;
            ' otherwise their DRB flags are ignored.
            If Show_WallRatiosAsDiagrams Then
                If DRB(30) Then
                    DrawSeries(30) = True
                    HasSeries = True
                End If
                If DRB(31) Then
                    DrawSeries(31) = True
                    HasSeries = True
                End If
                If DRB(32) Then
                    DrawSeries(32) = True
                    HasSeries = True
                End If
            End If
            If DRB(35) Then
                DrawSeries(35) = True
                HasSeries = True
            End If
            If DRB(36) Then
                DrawSeries(36) = True
                HasSeries = True
            End If

            ' By default the legend starts 20 px below the top of the plot. With AllignToBottom, Y
            ' is the plot's bottom edge minus 10. For example, Yo = 50, ScaleY = 2 and Ymax − Ymin
            ' = 100 give Y = 50 + 200 − 10 = 240.
            Dim Y As Integer = Yo + 20
            If HasSeries Then
                If AllignToBottom Then Y = CInt(Yo + MyG.ScaleY * (MyG.Ymax - MyG.Ymin) - 10)
                ' The two calls differ only in the anchor X and the Boolean after False. One
                ' anchors 20 px inside the plot's right edge, Xo + ScaleX·(Xmax − Xmin) − 20,
                ' passing True. The other anchors 20 px inside the left edge, passing False.
                If Not DoNotDrawOnRightB Then
                    MODgraphs.DrawLegendAtXY_Custom(g, Xo, Yo, MyG, MyDS, CInt(Xo + MyG.ScaleX * (MyG.Xmax - MyG.Xmin) - 20), Y, DrawSeries, False, True, AllignToBottom, MyFont)
                Else
                    MODgraphs.DrawLegendAtXY_Custom(g, Xo, Yo, MyG, MyDS, Xo + 20, Y, DrawSeries, False, False, AllignToBottom, MyFont)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes the soil design code into the stages of DesignSections(nDES). n1 = 6 targets every
    ''' stage; any other n1 targets only StageCur. For example, StageCur = 3 and n1 = 2 affect stage
    ''' 3 only. The first loop sets UseMultipleCodes on all stages, whatever n1 is, and clears
    ''' SoilCode_Use everywhere when multiple codes are on. The second loop then sets SoilCode_Use =
    ''' useCodeB in the target range, so it overrides that clearing for those stages. Index and case
    ''' are written only when useCodeB is True, so turning the code off keeps the old choice.
    ''' </summary>
    Public Sub AnalisysCodeSelection(ByVal code1 As Integer, ByVal codeCase1 As Integer, ByVal n1 As Integer, ByVal useCodeB As Boolean, ByVal useCodeMultB As Boolean, ByRef nDES As Integer)
        Dim i As Integer, iStart As Integer, iEnd As Integer
        iStart = DesignSections(nDES).StageCur
        iEnd = iStart
        If n1 = 6 Then
            iStart = 0
            iEnd = DesignSections(nDES).Stages.GetUpperBound(0)
        End If
        Try
            For i = 0 To DesignSections(nDES).Stages.GetUpperBound(0)
                DesignSections(nDES).Stages(i).UseMultipleCodes = useCodeMultB
                If useCodeMultB Then DesignSections(nDES).Stages(i).SoilCode_Use = False
                ' Right-wall stages mirror the left ones by index. An error in this first loop
                ' aborts the whole method.
                If DesignSections(nDES).UseRightWall Then
                    DesignSections(nDES).StagesR(i).UseMultipleCodes = useCodeMultB
                    If useCodeMultB Then DesignSections(nDES).StagesR(i).SoilCode_Use = False
                End If
            Next
            For i = iStart To iEnd
                DesignSections(nDES).Stages(i).SoilCode_Use = useCodeB
                If useCodeB Then
                    DesignSections(nDES).Stages(i).SoilCode_Index = code1
                    DesignSections(nDES).Stages(i).SoilCode_Case = codeCase1
                End If
                ' The inner Try lets a failing StagesR(i) skip only the right-wall update; the
                ' loop goes on to the remaining stages.
                Try
                    If DesignSections(nDES).UseRightWall Then
                        DesignSections(nDES).StagesR(i).SoilCode_Use = useCodeB
                        If useCodeB Then
                            DesignSections(nDES).StagesR(i).SoilCode_Index = code1
                            DesignSections(nDES).StagesR(i).SoilCode_Case = codeCase1
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Performs the same stage updates as the index-based overload, directly on a DesignSection
    ''' passed ByRef. The caller's variable therefore receives the changes. The same n1 = 6 rule and
    ''' the same loop order apply.
    ''' </summary>
    Public Sub AnalisysCodeSelection(ByVal code1 As Integer, ByVal codeCase1 As Integer, ByVal n1 As Integer, ByVal useCodeB As Boolean, ByVal useCodeMultB As Boolean, ByRef DS As DesignSection)
        Dim i As Integer, iStart As Integer, iEnd As Integer
        iStart = DS.StageCur
        iEnd = iStart
        If n1 = 6 Then
            iStart = 0
            iEnd = DS.Stages.GetUpperBound(0)
        End If
        Try
            For i = 0 To DS.Stages.GetUpperBound(0)
                DS.Stages(i).UseMultipleCodes = useCodeMultB
                If useCodeMultB Then DS.Stages(i).SoilCode_Use = False
                If DS.UseRightWall Then
                    DS.StagesR(i).UseMultipleCodes = useCodeMultB
                    If useCodeMultB Then DS.StagesR(i).SoilCode_Use = False
                End If
            Next
            For i = iStart To iEnd
                DS.Stages(i).SoilCode_Use = useCodeB
                If useCodeB Then
                    DS.Stages(i).SoilCode_Index = code1
                    DS.Stages(i).SoilCode_Case = codeCase1
                End If
                Try
                    If DS.UseRightWall Then
                        DS.StagesR(i).SoilCode_Use = useCodeB
                        If useCodeB Then
                            DS.StagesR(i).SoilCode_Index = code1
                            DS.StagesR(i).SoilCode_Case = codeCase1
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
    End Sub

#Region "Global Envelope"

    ''' <summary>
    ''' Calculate the global envelopes including other linked design sections
    ''' </summary>
    Public Sub Calculate_MenvelopeGlobal(ByRef DSindex As Integer, ByRef DS() As DesignSection, ByVal nW As Integer)
        Try
            Dim j As Integer, i As Integer, ns As Integer, nj As Integer
            Dim iDS As Integer, nCases As Integer = 1
            Dim StagesNumber As Integer = DS(DSindex).Stages.GetUpperBound(0)
            ' Leaves every global field untouched unless the section and its first stage are both
            ' calculated.
            If Not DS(DSindex).IsCalculated Or Not DS(DSindex).Stages(0).IsCalculated Then Exit Sub

            ' Every global array is sized from MenvP. The other per-point envelopes (MenvN,
            ' VIenvP, DXenvN, …) must hold at least ns + 1 entries, or the copy below throws and
            ' the outer Catch ends the method.
            ns = DS(DSindex).MyWall(nW).MenvP.GetUpperBound(0)
            ReDim DS(DSindex).MyWall(nW).MenvPglobal(ns)
            ReDim DS(DSindex).MyWall(nW).MenvNglobal(ns)
            ReDim DS(DSindex).MyWall(nW).VJenvGlobalP(ns)
            ReDim DS(DSindex).MyWall(nW).VIenvGlobalP(ns)
            ReDim DS(DSindex).MyWall(nW).VJenvGlobalN(ns)
            ReDim DS(DSindex).MyWall(nW).VIenvGlobalN(ns)
            ReDim DS(DSindex).MyWall(nW).DXenvPglobal(ns)
            ReDim DS(DSindex).MyWall(nW).DXenvNglobal(ns)
            ' The section-wide Mmax, Rmax and FSslope are reset only for wall 0, so a later call
            ' with nW > 0 adds onto the wall-0 values. FSslope = −1 marks "no slope factor yet".
            If nW <> 0 Then
            Else
                DS(DSindex).Mmax = 0
                DS(DSindex).Rmax = 0
                DS(DSindex).FSslope = -1
            End If
            ' Seeding the globals with this section's own envelopes means they are already the
            ' correct result when no linked section is merged below.
            For j = 0 To ns
                DS(DSindex).MyWall(nW).MenvPglobal(j) = DS(DSindex).MyWall(nW).MenvP(j)
                DS(DSindex).MyWall(nW).MenvNglobal(j) = DS(DSindex).MyWall(nW).MenvN(j)
                DS(DSindex).MyWall(nW).VIenvGlobalP(j) = DS(DSindex).MyWall(nW).VIenvP(j)
                DS(DSindex).MyWall(nW).VIenvGlobalN(j) = DS(DSindex).MyWall(nW).VIenvN(j)
                DS(DSindex).MyWall(nW).VJenvGlobalP(j) = DS(DSindex).MyWall(nW).VJenvP(j)
                DS(DSindex).MyWall(nW).VJenvGlobalN(j) = DS(DSindex).MyWall(nW).VJenvN(j)
                DS(DSindex).MyWall(nW).DXenvNglobal(j) = DS(DSindex).MyWall(nW).DXenvN(j)
                DS(DSindex).MyWall(nW).DXenvPglobal(j) = DS(DSindex).MyWall(nW).DXenvP(j)
            Next

            DS(DSindex).MyWall(nW).MmaxNglobal = DS(DSindex).MyWall(nW).MmaxN
            DS(DSindex).MyWall(nW).MmaxPglobal = DS(DSindex).MyWall(nW).MmaxP

            ' Mmax is the largest |moment| / S. For example, MmaxP = 120, MmaxN = −200 and S = 2
            ' give max(0, 60) = 60, then max(60, 100) = 100.
            DS(DSindex).Mmax = Math.Max(DS(DSindex).Mmax, Math.Abs(DS(DSindex).MyWall(nW).MmaxP / DS(DSindex).MyWall(nW).S))
            DS(DSindex).Mmax = Math.Max(DS(DSindex).Mmax, Math.Abs(DS(DSindex).MyWall(nW).MmaxN / DS(DSindex).MyWall(nW).S))

            DS(DSindex).MyWall(nW).VmaxGlobal = DS(DSindex).MyWall(nW).VmaxP
            DS(DSindex).MyWall(nW).VminGlobal = DS(DSindex).MyWall(nW).VmaxN


            ' FSslope becomes the smallest FSrot over the stages whose slope stability was
            ' calculated; the first one found replaces the −1. It stays −1 if no stage has one,
            ' and linked sections never change it.
            For j = 0 To DS(DSindex).Stages.GetUpperBound(0)
                If DS(DSindex).Stages(j).SlopeStabIsCalculated Then
                    If DS(DSindex).FSslope < 0 Then
                        DS(DSindex).FSslope = DS(DSindex).Stages(j).SLPcrit.FSrot
                    Else
                        DS(DSindex).FSslope = Min(DS(DSindex).FSslope, DS(DSindex).Stages(j).SLPcrit.FSrot)
                    End If
                End If
            Next

            DS(DSindex).MyWall(nW).RAT_PileTensionGlobal = DS(DSindex).MyWall(nW).RAT_PileTensionENV
            DS(DSindex).MyWall(nW).RAT_PileCompGlobal = DS(DSindex).MyWall(nW).RAT_PileCompENV

            ' Each wall element widens Mmax with its own moments divided by S of the WallSections
            ' entry named by its first WallProperty. An empty or missing element list only skips
            ' this step.
            Try
                DS(DSindex).WallElements(0).SetInitialGlobalEnvelope(DS(DSindex).WallElements)
                For i = 0 To DS(DSindex).WallElements.GetUpperBound(0)
                    DS(DSindex).Mmax = Math.Max(DS(DSindex).Mmax, Math.Abs(DS(DSindex).WallElements(i).MmaxN / WallSections(DS(DSindex).WallElements(i).WallProperty(0)).S))
                    DS(DSindex).Mmax = Math.Max(DS(DSindex).Mmax, Math.Abs(DS(DSindex).WallElements(i).MmaxP / WallSections(DS(DSindex).WallElements(i).WallProperty(0)).S))
                Next
            Catch ex As Exception

            End Try
            Try
                ' Rmax restarts at −1 on every call, whatever nW is, and then takes max |R| / S
                ' over the supports. For example, Rmax = 300, Rmin = −50 and S = 2.5 give 120. The
                ' per-support global fields are seeded from their own values here.
                DS(DSindex).Rmax = -1
                Dim sti As Integer = DS(DSindex).Supports.GetUpperBound(0)
                For i = 0 To sti
                    DS(DSindex).Supports(i).StressCheckMaxGlobal = DS(DSindex).Supports(i).StressCheckMax
                    DS(DSindex).Supports(i).StressCheckMaxGEOGlobal = DS(DSindex).Supports(i).StressCheckMaxGEO
                    DS(DSindex).Supports(i).StressCheckMaxSTRGlobal = DS(DSindex).Supports(i).StressCheckMaxSTR
                    DS(DSindex).Supports(i).RmaxGlobal = DS(DSindex).Supports(i).Rmax
                    DS(DSindex).Supports(i).RminGlobal = DS(DSindex).Supports(i).Rmin
                    DS(DSindex).Rmax = Math.Max(DS(DSindex).Rmax, Math.Abs(DS(DSindex).Supports(i).Rmax) / DS(DSindex).Supports(i).S)
                    DS(DSindex).Rmax = Math.Max(DS(DSindex).Rmax, Math.Abs(DS(DSindex).Supports(i).Rmin) / DS(DSindex).Supports(i).S)
                Next
            Catch ex As Exception

            End Try

            Try
                ' Wale beams and soil nails seed their own global envelopes. Each has its own Try,
                ' so a failure in one does not stop the other.
                DS(DSindex).WaleBeams(0).SetInitialGlobalEnvelopes(DS(DSindex).WaleBeams)
            Catch ex As Exception

            End Try
            Try
                DS(DSindex).SoilNails(0).SetInitialGlobalEnvelopes(DS(DSindex).SoilNails)
            Catch ex As Exception

            End Try

            'get other design sections linked to the currently selected one...!
            j = -1
            Dim k As Integer
            Dim DSidxs() As Integer
            ' A linked section gathers its siblings (same LinkIndex) and the parent itself (i =
            ' LinkIndex). An unlinked section gathers the sections whose LinkIndex points to it.
            ' For example, if 1 and 2 link to 0, a call for 1 gives {0, 2} and a call for 0 gives
            ' {1, 2}. Uncalculated sections and the section itself are skipped.
            If DS(DSindex).LinkToDesignSection Then 'search for the parent and for the design sections linked to the same parent
                j = DS(DSindex).LinkIndex
                k = -1
                For i = 0 To DS.GetUpperBound(0)
                    If Not DS(i).IsCalculated Or Not DS(i).Stages(0).IsCalculated Then Continue For 'DS Cycle
                    If i <> DSindex Then
                        If DS(i).LinkToDesignSection Then 'both linked to the same main design section 
                            If DS(i).LinkIndex = j Then
                                k += 1
                                ReDim Preserve DSidxs(k)
                                DSidxs(k) = i
                            End If
                        Else 'current one linked to the parent...!
                            ' The parent is recognised only while it is unlinked itself; a parent
                            ' that is also linked is matched only as a sibling.
                            If i = j Then
                                k += 1
                                ReDim Preserve DSidxs(k)
                                DSidxs(k) = i
                            End If
                        End If
                    End If
                Next
            Else 'search for all design sections that are linked to the current one... (but not the current one itself!)
                k = -1
                For i = 0 To DS.GetUpperBound(0)
                    If Not DS(i).IsCalculated Or Not DS(i).Stages(0).IsCalculated Then Continue For 'DS Cycle
                    If i = DSindex Then Continue For 'DS Cycle
                    If DS(i).LinkToDesignSection And DS(i).LinkIndex = DSindex Then
                        k += 1
                        ReDim Preserve DSidxs(k)
                        DSidxs(k) = i
                    End If
                Next
            End If

            'Find the envelope switches
            k = DSidxs.GetUpperBound(0)
            ' Reached only when at least one partner was collected. In that case the seeded values
            ' above are widened in turn by each partner.
            If k < 0 Then Exit Sub
            For i = 0 To k
                iDS = DSidxs(i)
                ' Points are merged by index up to the shorter of the two envelopes. Points beyond
                ' a partner's range keep their current global value.
                nj = Min(ns, DS(iDS).MyWall(nW).MenvP.GetUpperBound(0))

                For j = 0 To nj
                    ' Positive envelopes take Max and negative ones take Min, so the global curves
                    ' bracket both extremes. For example, MenvPglobal 40 against a partner's 55
                    ' becomes 55, and MenvNglobal −30 against −20 stays −30.
                    DS(DSindex).MyWall(nW).MenvPglobal(j) = Max(DS(DSindex).MyWall(nW).MenvPglobal(j), DS(iDS).MyWall(nW).MenvP(j))
                    DS(DSindex).MyWall(nW).MenvNglobal(j) = Min(DS(DSindex).MyWall(nW).MenvNglobal(j), DS(iDS).MyWall(nW).MenvN(j))
                    DS(DSindex).MyWall(nW).VIenvGlobalP(j) = Max(DS(DSindex).MyWall(nW).VIenvGlobalP(j), DS(iDS).MyWall(nW).VIenvP(j))
                    DS(DSindex).MyWall(nW).VIenvGlobalN(j) = Min(DS(DSindex).MyWall(nW).VIenvGlobalN(j), DS(iDS).MyWall(nW).VIenvN(j))
                    DS(DSindex).MyWall(nW).VJenvGlobalP(j) = Max(DS(DSindex).MyWall(nW).VJenvGlobalP(j), DS(iDS).MyWall(nW).VJenvP(j))
                    DS(DSindex).MyWall(nW).VJenvGlobalN(j) = Min(DS(DSindex).MyWall(nW).VJenvGlobalN(j), DS(iDS).MyWall(nW).VJenvN(j))
                    DS(DSindex).MyWall(nW).DXenvNglobal(j) = Min(DS(DSindex).MyWall(nW).DXenvNglobal(j), DS(iDS).MyWall(nW).DXenvN(j))
                    DS(DSindex).MyWall(nW).DXenvPglobal(j) = Max(DS(DSindex).MyWall(nW).DXenvPglobal(j), DS(iDS).MyWall(nW).DXenvP(j))
                Next

                ' The scalar extremes merge the same way; note that a partner's VmaxN widens
                ' VminGlobal. Section-wide Mmax and Rmax are not widened by partners; they still
                ' reflect this section only.
                DS(DSindex).MyWall(nW).MmaxNglobal = Min(DS(DSindex).MyWall(nW).MmaxNglobal, DS(iDS).MyWall(nW).MmaxN)
                DS(DSindex).MyWall(nW).MmaxPglobal = Max(DS(DSindex).MyWall(nW).MmaxPglobal, DS(iDS).MyWall(nW).MmaxP)
                DS(DSindex).MyWall(nW).VmaxGlobal = Max(DS(DSindex).MyWall(nW).VmaxGlobal, DS(iDS).MyWall(nW).VmaxP)
                DS(DSindex).MyWall(nW).VminGlobal = Min(DS(DSindex).MyWall(nW).VminGlobal, DS(iDS).MyWall(nW).VmaxN)
                DS(DSindex).MyWall(nW).RAT_PileTensionGlobal = Max(DS(DSindex).MyWall(nW).RAT_PileTensionGlobal, DS(iDS).MyWall(nW).RAT_PileTensionENV)
                DS(DSindex).MyWall(nW).RAT_PileCompGlobal = Max(DS(DSindex).MyWall(nW).RAT_PileCompGlobal, DS(iDS).MyWall(nW).RAT_PileCompENV)


                Try
                    ' Supports are paired by index up to the shorter list. Stress-check ratios and
                    ' RmaxGlobal take Max, RminGlobal takes Min, and supports past a partner's
                    ' count keep their values.
                    nj = Min(DS(DSindex).Supports.GetUpperBound(0), DS(iDS).Supports.GetUpperBound(0))
                    For j = 0 To nj
                        DS(DSindex).Supports(j).StressCheckMaxGlobal = Math.Max(DS(DSindex).Supports(j).StressCheckMaxGlobal, DS(iDS).Supports(j).StressCheckMax)
                        DS(DSindex).Supports(j).StressCheckMaxGEOGlobal = Math.Max(DS(DSindex).Supports(j).StressCheckMaxGEOGlobal, DS(iDS).Supports(j).StressCheckMaxGEO)
                        DS(DSindex).Supports(j).StressCheckMaxSTRGlobal = Math.Max(DS(DSindex).Supports(j).StressCheckMaxSTRGlobal, DS(iDS).Supports(j).StressCheckMaxSTR)
                        DS(DSindex).Supports(j).RmaxGlobal = Math.Max(DS(DSindex).Supports(j).RmaxGlobal, DS(iDS).Supports(j).Rmax)
                        DS(DSindex).Supports(j).RminGlobal = Math.Min(DS(DSindex).Supports(j).RminGlobal, DS(iDS).Supports(j).Rmin)

                    Next
                Catch ex As Exception

                End Try

                Try
                    ' Each element family merges its own envelopes from the partner's matching
                    ' array. The separate Try blocks let a missing collection in one family leave
                    ' the others merged.
                    DS(DSindex).WaleBeams(0).SetGlobalEnvelope(DS(DSindex).WaleBeams, DS(iDS).WaleBeams)
                Catch ex As Exception
                End Try
                Try
                    DS(DSindex).WallElements(0).SetGlobalEnvelope(DS(DSindex).WallElements, DS(iDS).WallElements)
                Catch ex As Exception
                End Try

                Try
                    DS(DSindex).SoilNails(0).SetGlobalEnvelope(DS(DSindex).SoilNails, DS(iDS).SoilNails)
                Catch ex As Exception
                End Try

                Try
                    DS(DSindex).SoilNailFacings(0).SetGlobalEnvelope(DS(DSindex).SoilNailFacings, DS(iDS).SoilNailFacings)
                Catch ex As Exception
                End Try


            Next


        Catch ex As Exception

        End Try
    End Sub

#End Region

End Module
