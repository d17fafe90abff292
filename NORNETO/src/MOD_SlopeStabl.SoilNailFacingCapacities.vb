' Draws a soil nail facing slab, keeps its per-stage settings (IsActive, IncludeInShearCap,
' CustomEL) in step through the add, insert, delete and copy routines, and writes and reads them
' as delimited text. It also gets section capacities per unit width from the MOD_Caver concrete
' engine, evaluates two FHWA nail-head strength formulas, builds a per-stage result table, and
' adds the facing's shear resistance to a Bishop sliding-surface sum. ResetResults must size the
' per-stage result arrays before the capacity routines write BM_CheckXX and BM_CheckYY by stage
' index. ToString and FromString must keep the same field order.
Option Strict Off
Option Explicit On

Imports System.Math
Partial Module MOD_SlopeStabl
    Partial Public Class SoilNailFacing
        '------5.11 FHWS-IF-03-017
        '----5.11 AFHWA IF-03-017


        Public Sub Draw(ByRef g As Graphics, ByRef MyN As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As MODgraphs.GraphSetting, ByVal MyI As MODprojectInfo.ProjectInformation, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer, ByRef MyFont As System.Drawing.Font)
            ' Any runtime error jumps to the cleanup at L0, so drawing stops without a message but
            ' the pen, brush and path still get disposed.
            On Error GoTo L0
            ' The fill starts as the slab's own color and the outline as a solid black pen. Either
            ' can be changed below depending on stage activity and the display options.
            Dim MyB As New SolidBrush(Slabs(SlabIndex).MyColor), MyP As New Pen(Color.Black), i%, X1%, Y1%
            Dim stemp As String = "", ok As Boolean = False, RATIO As Double
            ' An inactive stage gets a gray dashed outline only, because the fill at the later
            ' IsActive test is skipped.
            If IsActive(MyN) = False Then
                MyP.Color = Color.Gray
                MyP.DashStyle = Drawing2D.DashStyle.Dash
            Else
                ' Only the alpha channel is replaced by TranLevel, so the slab keeps its hue.
                If ShowTransparentB = True Then MyB.Color = Color.FromArgb(TranLevel, MyB.Color.R, MyB.Color.G, MyB.Color.B)
                ' The three ratio blocks run in sequence, so when several flags are set the last
                ' one (shear) decides the label and color. Inside each block the global envelope
                ' overrides the stage envelope, which overrides the stage value, because it is
                ' assigned last.
                If ShowStressCheckB = True Then
                    If Show_Ratio_Combined = True Then
                        RATIO = Me.BM_Check(MyN).StressCheck
                        If Show_Envelopes = True Then RATIO = Me.BM_CheckMax.StressCheck
                        If Show_GlobalEnvelopes = True Then RATIO = Me.BM_CheckGlobal.StressCheck
                        stemp = "RATM+V= " & System.Math.Round(RATIO, 3)
                        ' The brush color follows the chosen utilization ratio, so the fill shows
                        ' how close the facing is to capacity.
                        MyB.Color = interpolatedColor(RATIO)
                        ok = True
                    End If
                    If Show_Ratio_Moment = True Then
                        RATIO = Me.BM_Check(MyN).StressCheckM
                        If Show_Envelopes = True Then RATIO = Me.BM_CheckMax.StressCheckM
                        If Show_GlobalEnvelopes = True Then RATIO = Me.BM_CheckGlobal.StressCheckM
                        stemp = "RATM= " & System.Math.Round(RATIO, 3)
                        MyB.Color = interpolatedColor(RATIO)
                        ok = True
                    End If

                    If Show_Ratio_Shear = True Then
                        RATIO = Me.BM_Check(MyN).StressCheckV
                        If Show_Envelopes = True Then RATIO = Me.BM_CheckMax.StressCheckV
                        If Show_GlobalEnvelopes = True Then RATIO = Me.BM_CheckGlobal.StressCheckV
                        stemp = "RATV= " & System.Math.Round(RATIO, 3)
                        MyB.Color = interpolatedColor(RATIO)
                        ok = True
                    End If
                End If
            End If

            Dim path As New Drawing2D.GraphicsPath
            i = Me.Ldraw.PT.GetUpperBound(0)
            ' Converts world coordinates to pixels with Y flipped so higher elevations plot
            ' higher. Example: Xo=10, Xmin=0, ScaleX=2, X=5 gives 20; Yo=10, Ymax=8, ScaleY=2, Y=3
            ' gives 10+5*2=20.
            X1 = Xo + (Me.Ldraw.PT(0).X - MyG.Xmin) * MyG.ScaleX
            Y1 = Yo + (MyG.Ymax - Me.Ldraw.PT(0).Y) * MyG.ScaleY
            Dim x2, y2 As Integer
            ' Each segment joins the previous screen point to the next one, and the running X1,Y1
            ' carries the previous point forward.
            For n As Integer = 1 To i
                x2 = Xo + (Me.Ldraw.PT(n).X - MyG.Xmin) * MyG.ScaleX
                y2 = Yo + (MyG.Ymax - Me.Ldraw.PT(n).Y) * MyG.ScaleY
                path.AddLine(X1, Y1, x2, y2)
                X1 = x2
                Y1 = y2
            Next
            ' Closing the figure joins the last point back to the first, making the facing outline
            ' a fillable polygon.
            path.CloseFigure()
            If Me.IsActive(MyN) = True Then
                g.FillPath(MyB, path)
                'draw beam edges
                Dim D As Double = Slabs(SlabIndex).RBot(0).D
                Dim MyP1 As New Pen(Color.Black)
                Dim path1 As New Drawing2D.GraphicsPath
                ' The bar diameter is turned into a pen width in pixels. Example: D=0.025 with
                ' ScaleY=100 and ConvLD=1 gives 2.5 px; D=0.004 gives 0.4 px, which is below 0.5,
                ' so that bar line is not drawn.
                D *= MyG.ScaleY / GeneralInfo.ConvLD
                If D >= 0.5 Then
                    ' The width is never thinner than 1 pixel once the bar passes the 0.5
                    ' threshold.
                    MyP1.Width = Math.Max(D, 1)
                    i = Me.RbotL.PT.GetUpperBound(0)
                    X1 = Xo + (Me.RbotL.PT(0).X - MyG.Xmin) * MyG.ScaleX
                    Y1 = Yo + (MyG.Ymax - Me.RbotL.PT(0).Y) * MyG.ScaleY

                    For n As Integer = 1 To i
                        x2 = Xo + (Me.RbotL.PT(n).X - MyG.Xmin) * MyG.ScaleX
                        y2 = Yo + (MyG.Ymax - Me.RbotL.PT(n).Y) * MyG.ScaleY
                        path1.AddLine(X1, Y1, x2, y2)
                        X1 = x2
                        Y1 = y2
                    Next
                    g.DrawPath(MyP1, path1)
                End If

                ' The same path object is emptied and reused for the top bar line, which uses the
                ' top bar diameter and its own points.
                path1.Reset()
                D = Slabs(SlabIndex).RTop(0).D
                D *= MyG.ScaleY / GeneralInfo.ConvLD
                If D >= 0.5 Then
                    MyP1.Width = Math.Max(D, 1)
                    i = Me.RtopL.PT.GetUpperBound(0)
                    X1 = Xo + (Me.RtopL.PT(0).X - MyG.Xmin) * MyG.ScaleX
                    Y1 = Yo + (MyG.Ymax - Me.RtopL.PT(0).Y) * MyG.ScaleY

                    For n As Integer = 1 To i
                        x2 = Xo + (Me.RtopL.PT(n).X - MyG.Xmin) * MyG.ScaleX
                        y2 = Yo + (MyG.Ymax - Me.RtopL.PT(n).Y) * MyG.ScaleY
                        path1.AddLine(X1, Y1, x2, y2)
                        X1 = x2
                        Y1 = y2
                    Next
                    g.DrawPath(MyP1, path1)
                End If
                path1.Dispose()
                MyP1.Dispose()
            End If
            ' The outline is drawn after the fill so it stays visible on top; for an inactive
            ' stage it is the only thing drawn.
            g.DrawPath(MyP, path)
L0:
            If Not path Is Nothing Then path.Dispose()
            If Not MyP Is Nothing Then MyP.Dispose()
            If Not MyB Is Nothing Then MyB.Dispose()
        End Sub
        ''' <summary>
        ''' Sizes every result array to the current stage count and, when nails exist, to nails ×
        ''' stages. ReDim without Preserve discards earlier results. When SoilNails is Nothing, N
        ''' becomes -1 and all nail-by-stage arrays are set to Nothing. DS.Stages must exist for
        ''' GetUpperBound.
        ''' </summary>
        Public Sub ResetResults(ByRef DS As MOD_DesignSections.DesignSection)
            Dim N As Integer
            If DS.SoilNails Is Nothing Then
                N = -1
            Else
                N = DS.SoilNails.GetUpperBound(0)
            End If

            Dim S As Integer = DS.Stages.GetUpperBound(0)
            ReDim Sh(S), Sv(S)
            ' -----------2.3 FHWA
            ReDim MmaxXX(S), MmaxYY(S), VmaxXX(S), VmaxYY(S)
            ReDim BM_CheckXX(S), BM_Check(S), BM_CheckYY(S)
            ReDim MyBotLoads(S), MyTopLoads(S), FS_STR(S)
            ' The nail-indexed arrays are only built when at least one nail exists, so code using
            ' them has to allow for Nothing.
            If N >= 0 Then
                ReDim ShALL(N, S), SvALL(N, S)
                ReDim Inail(N, S), NailsIntersects(N, S), FnailInt(N, S)
                ReDim MHmaxNail(N, S), MHmaxSpan(N, S), MVmaxNail(N, S), MVmaxSpan(N, S)
                ReDim VshearH(N, S), VshearV(N, S), FnailNormal(N, S), PaNail(N, S)
                ReDim CF(N, S), MyAngV(N, S)
            Else
                Me.Inail = Nothing

                Me.ShALL = Nothing
                Me.SvALL = Nothing
                Me.NailsIntersects = Nothing
                Me.FnailInt = Nothing
                Me.MHmaxNail = Nothing
                Me.MHmaxSpan = Nothing
                Me.MVmaxNail = Nothing
                Me.MVmaxSpan = Nothing
                Me.VshearH = Nothing
                Me.VshearV = Nothing
                Me.FnailNormal = Nothing
                Me.PaNail = Nothing
                Me.CF = Nothing
                Me.MyAngV = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Copies identity, geometry and per-stage settings from S1 into S2. Missing surface lines
        ''' in S2 are created first so SurfaceLine.Copy has a target, and S1's four lines must
        ''' already exist.
        ''' </summary>
        Public Sub Copy(ByVal S1 As SoilNailFacing, ByRef S2 As SoilNailFacing, ByRef OptionCopyResults As Boolean)

            S2.Name = S1.Name
            S2.SlabIndex = S1.SlabIndex
            If S2.L Is Nothing Then S2.L = New ModBorings.SurfaceLine
            S1.L.Copy(S1.L, S2.L)
            If S2.Ldraw Is Nothing Then S2.Ldraw = New ModBorings.SurfaceLine
            S1.Ldraw.Copy(S1.Ldraw, S2.Ldraw)
            If S2.RbotL Is Nothing Then S2.RbotL = New ModBorings.SurfaceLine
            S1.RbotL.Copy(S1.RbotL, S2.RbotL)
            If S2.RtopL Is Nothing Then S2.RtopL = New ModBorings.SurfaceLine
            S1.RtopL.Copy(S1.RtopL, S2.RtopL)
            S2.IncludeInShearCap = S1.IncludeInShearCap
            S2.ReferenceRight = S1.ReferenceRight
            S2.Type = S1.Type
            S2.ActivationType = S1.ActivationType
            S2.IsPermanent = S1.IsPermanent
            ' The per-stage arrays are copied through Array_Copy rather than assigned, so S2 does
            ' not share S1's array objects through these calls.
            Array_Copy(S1.IsActive, S2.IsActive, -1)
            Array_Copy(S1.CustomEL, S2.CustomEL, -1)
            Array_Copy(S1.IncludeInShearCap, S2.IncludeInShearCap, -1)

        End Sub
        ''' <summary>
        ''' Writes the name on its own line, then the five scalar settings on one line, then the
        ''' stage upper bound (three stages write 2), then one line per stage with three values,
        ''' then L and Ldraw. FromString reads back in exactly this order.
        ''' </summary>
        Public Function ToString(ByRef DIVS As String, ByRef MyVER As Double) As String
            ToString += Name & vbCrLf
            ToString += SlabIndex & DIVS
            ToString += ReferenceRight & DIVS
            ToString += Type & DIVS
            ToString += ActivationType & DIVS
            ToString += IsPermanent & vbCrLf
            ToString += IsActive.GetUpperBound(0) & vbCrLf
            Dim n As Integer = IsActive.GetUpperBound(0)
            For i As Integer = 0 To n
                ToString += IsActive(i) & DIVS
                ToString += IncludeInShearCap(i) & DIVS
                ToString += CustomEL(i) & vbCrLf
            Next
            ToString &= L.ToString(DIVS, MyVER)
            ToString &= Ldraw.ToString(DIVS, MyVER)
        End Function
        ''' <summary>
        ''' Reads the layout ToString writes, advancing the shared cursor n after each field. The
        ''' calls passing DIVS read the divider-separated fields, and the others read the fields
        ''' that ToString ends with a line break.
        ''' </summary>
        Public Sub FromString(ByRef e As String, ByRef DIVS As String, ByRef MyVER As Double, ByRef n As Integer)
            Dim N1 As Integer
            Name = GetTextToCharNew(e, n)
            Me.SlabIndex = GetTextToCharNew(e, n, DIVS, True)
            Me.ReferenceRight = GetTextToCharNew(e, n, DIVS, True)
            Me.Type = GetTextToCharNew(e, n, DIVS, True)
            Me.ActivationType = GetTextToCharNew(e, n, DIVS, True)

            Me.IsPermanent = GetTextToCharNew(e, n)
            ' N1 is the stored upper bound, not a count. ResetStages sizes the per-stage arrays
            ' before the loop fills them.
            N1 = GetTextToCharNew(e, n)
            ResetStages(N1)
            Dim N2 As Integer = IsActive.GetUpperBound(0)
            For j As Integer = 0 To N2
                Me.IsActive(j) = GetTextToCharNew(e, n, DIVS, True)
                Me.IncludeInShearCap(j) = GetTextToCharNew(e, n, DIVS, True)
                Me.CustomEL(j) = GetTextToCharNew(e, n)
            Next
            ' Fresh SurfaceLine objects replace any existing ones, so earlier geometry is not
            ' merged with what is read.
            Me.L = New ModBorings.SurfaceLine
            Me.Ldraw = New ModBorings.SurfaceLine
            Me.L.FromString(e, DIVS, n, MyVER)
            Me.Ldraw.FromString(e, DIVS, n, MyVER)
        End Sub
        ''' <summary>
        ''' Copies only the input settings of stage n1 into stage n2; computed results are left as
        ''' they are.
        ''' </summary>
        Public Sub CopyStage(ByRef n1 As Integer, ByRef n2 As Integer, OptionCopyResults As Boolean)

            Me.CustomEL(n2) = Me.CustomEL(n1)
            Me.IsActive(n2) = Me.IsActive(n1)
            Me.IncludeInShearCap(n2) = Me.IncludeInShearCap(n1)
        End Sub
        ''' <summary>
        ''' Grows the stage arrays by one and fills the new last stage with the settings of the
        ''' previous last stage.
        ''' </summary>
        Public Sub AddStage()
            Dim n As Integer = (Me.IsActive.GetUpperBound(0))
            ResetStages(n + 1)
            Me.CopyStage(n, n + 1, False)
        End Sub
        Public Sub DeleteStage(ByRef MyN As Integer)
            ' At least one stage is always kept: when only stage 0 remains, nothing is removed.
            If Me.IsActive.GetUpperBound(0) = 0 Then Exit Sub
            Array_RemoveItem(Me.IsActive, MyN)
            Array_RemoveItem(Me.IncludeInShearCap, MyN)
            Array_RemoveItem(Me.CustomEL, MyN)
        End Sub
        ''' <summary>
        ''' Applying AddStage to every facing keeps all facings at the same stage count as the
        ''' design section.
        ''' </summary>
        Public Sub AddStage(ByRef S() As SoilNailFacing)
            Dim N As Integer = S.GetUpperBound(0)
            For [iS] = 0 To N
                S([iS]).AddStage()
            Next [iS]
        End Sub
        Public Sub DeleteStage(ByRef MyN As Integer, ByRef S() As SoilNailFacing)
            ' An error on one facing does not stop deleting the stage from the remaining facings.
            On Error Resume Next
            Dim N As Integer = S.GetUpperBound(0)
            For [iS] = 0 To N
                S([iS]).DeleteStage(MyN)
            Next [iS]
        End Sub
        ''' <summary>
        ''' Appends a stage, then shifts stages MyN..n up by one, working from the top down so no
        ''' value is overwritten before it moves. Example: stages 0..3 with MyN=1 copy 2→3 and then
        ''' 1→2, so stages 1 and 2 both hold old stage 1, and stage 1 becomes the inserted stage.
        ''' </summary>
        Public Sub InsertStage(ByRef MyN As Integer)
            Dim I As Integer, n As Integer = Me.IsActive.GetUpperBound(0)
            AddStage()
            For I = n To MyN + 1 Step -1
                CopyStage(I - 1, I, False)
            Next
        End Sub
        ''' <summary>
        ''' A Nothing source gives a Nothing target. Otherwise each element is built new and filled
        ''' field by field. Any exception is swallowed, which can leave F2 only partly filled.
        ''' </summary>
        Public Sub Copy(ByRef F1() As SoilNailFacing, ByRef F2() As SoilNailFacing)
            Try
                If F1 Is Nothing Then
                    F2 = Nothing
                    Exit Sub
                End If
                Dim N As Integer = F1.GetUpperBound(0)
                Dim i As Integer
                ReDim F2(N)
                For i = 0 To N
                    F2(i) = New SoilNailFacing(0)
                    Call Copy(F1(i), F2(i), False)
                Next i
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Runs the concrete section engine once for all stages on a unit moment load, then
        ''' rescales the returned capacities to per unit width. Each stage's X capacities are
        ''' mirrored to Y and stored in BM_CheckXX and BM_CheckYY, which ResetResults must already
        ''' have sized to the stage count.
        ''' </summary>
        Public Sub CalculateCapacitiesAllStages(ByRef iFacing As Integer, ByRef DSindex As Integer, ByRef MyC As MOD_Concrete.ConcreteCode, ByRef MC() As MOD_Materials.StructuralMaterial, ByRef MREB() As MOD_Materials.StructuralMaterial, ByRef MyI As MODprojectInfo.ProjectInformation)
            '---------------------------------------
            'the method to calculate capacity is developed for 1m width

            Dim SLI As Integer = Me.SlabIndex, Dtemp As String
            Dim n As Integer = Me.IsActive.GetUpperBound(0), MyL(n) As BeamLoad
            Dim ConcreteCheckXX As Concrete_Check, shalltemp(n) As Concrete_Check
            MyL(0).Mx = 1

            ConcreteCheckXX.Lx = 1

            ConcreteCheckXX.Ly = 1
            For i As Integer = 0 To n
                shalltemp(i).Lx = 1
                shalltemp(i).Lx = 1
                MyL(n).Mx = 1
            Next
            ' The engine writes its working files either under the application folder or, when
            ' that option is set, in the user's temporary files directory.
            Dtemp = ParentDirectory & "cavr\tempfiles\"
            If WriteTemporaryFilesInMyDocuments = True Then Dtemp = CaverTempFilesDirectory
            Dim CV As New MOD_Caver.CaverConcrete

            ' The file tag joins the design section and facing indices, so DSindex=2 and iFacing=0
            ' give "2SF0", keeping the files of different facings apart.
            CV.GenerateFiles_OneSlabGeneral(Slabs(SLI), False, False, MyL, ConcreteCheckXX, shalltemp, False, False, 1, 0, 0, MC, MREB, MyC, MyI, Dtemp, CStr(DSindex) & "SF" & CStr(iFacing))

            ' Dividing by the slab width times the length conversion turns whole-section capacity
            ' into capacity per unit width. Example: Bf=0.5 and ConvDX=1 give deltaM=2, so a
            ' McapXbot of 10 becomes 20.
            Dim deltaM As Double = 1 / (Slabs(SLI).Bf * MyI.ConvDX)
            For iStage = 0 To n
                shalltemp(iStage).McapXbot *= deltaM
                shalltemp(iStage).McapXtop *= deltaM
                ' The Y capacities are set equal to the X ones, so the facing is given the same
                ' strength in both directions.
                shalltemp(iStage).McapYbot = shalltemp(iStage).McapXbot
                shalltemp(iStage).McapYtop = shalltemp(iStage).McapXtop
                shalltemp(iStage).VcapX *= deltaM
                shalltemp(iStage).VcapY = shalltemp(iStage).VcapX

                With Me.BM_CheckXX(iStage)
                    .McapXbot = shalltemp(iStage).McapXbot
                    .McapXtop = shalltemp(iStage).McapXtop
                    .McapYbot = shalltemp(iStage).McapYbot
                    .McapYtop = shalltemp(iStage).McapYtop
                    .VcapX = shalltemp(iStage).VcapX
                    .VcapY = shalltemp(iStage).VcapY

                End With

                ' BM_CheckYY receives the same numbers as BM_CheckXX, since the Y values were
                ' already copied from X above.
                With Me.BM_CheckYY(iStage)
                    .McapXbot = shalltemp(iStage).McapXbot
                    .McapXtop = shalltemp(iStage).McapXtop
                    .McapYbot = shalltemp(iStage).McapXbot
                    .McapYtop = shalltemp(iStage).McapXtop
                    .VcapX = shalltemp(iStage).VcapX
                    .VcapY = shalltemp(iStage).VcapY

                End With
            Next


        End Sub
        ''' <summary>
        ''' Single-stage form of the capacity calculation. It uses one check entry, stores only into
        ''' stage MyN, and adds "N" and the stage to the file tag (for example "2SF0N3").
        ''' </summary>
        Public Sub CalculateCapacities(ByRef MyN As Integer, ByRef iFacing As Integer, ByRef DSindex As Integer, ByRef MyC As MOD_Concrete.ConcreteCode, ByRef MC() As MOD_Materials.StructuralMaterial, ByRef MREB() As MOD_Materials.StructuralMaterial, ByRef MyI As MODprojectInfo.ProjectInformation)
            '---------------------------------------
            'the method to calculate capacity is developed for 1m width

            Dim SLI As Integer = Me.SlabIndex, Dtemp As String
            Dim MyL(0) As BeamLoad
            Dim ConcreteCheckXX As Concrete_Check
            Dim CD3(0) As Concrete_Check
            MyL(0).Mx = 1

            ConcreteCheckXX.Lx = 1

            ConcreteCheckXX.Ly = 1

            CD3(0).Lx = 1

            Dtemp = ParentDirectory & "cavr\tempfiles\"
            If WriteTemporaryFilesInMyDocuments = True Then Dtemp = CaverTempFilesDirectory
            Dim CV As New MOD_Caver.CaverConcrete

            CV.GenerateFiles_OneSlabGeneral(Slabs(SLI), False, False, MyL, ConcreteCheckXX, CD3, False, False, 1, 0, 0, MC, MREB, MyC, MyI, Dtemp, CStr(DSindex) & "SF" & CStr(iFacing) & "N" & CStr(MyN))

            Dim deltaM As Double = 1 / (Slabs(SLI).Bf * MyI.ConvDX)
            CD3(0).McapXbot *= deltaM
            CD3(0).McapXtop *= deltaM
            CD3(0).McapYbot = CD3(0).McapXbot
            CD3(0).McapYtop = CD3(0).McapXtop
            CD3(0).VcapX *= deltaM
            CD3(0).VcapY = CD3(0).VcapX

            With Me.BM_CheckXX(MyN)
                .McapXbot = CD3(0).McapXbot
                .McapXtop = CD3(0).McapXtop
                .McapYbot = CD3(0).McapYbot
                .McapYtop = CD3(0).McapYtop
                .VcapX = CD3(0).VcapX
                .VcapY = CD3(0).VcapY

            End With

            With Me.BM_CheckYY(MyN)
                .McapXbot = CD3(0).McapXbot
                .McapXtop = CD3(0).McapXtop
                .McapYbot = CD3(0).McapXbot
                .McapYtop = CD3(0).McapXtop
                .VcapX = CD3(0).VcapX
                .VcapY = CD3(0).VcapY

            End With

        End Sub
        '----------------5.11 FHWA-IF-09-017
        Public Sub CalculateCapacitiesFHWA(ByRef iNail As Integer, ByRef MyN As Integer)

        End Sub
        ''' <summary>
        ''' Permanent facings always return 1. For others, a converted thickness of 10 or less gives
        ''' 2, one of 20 or more gives 1, and values in between go to Find_VALinBetweenX with the
        ''' end points (10, 2) and (20, 1).
        ''' </summary>
        Public Function FHWA_ReturnCF(ByRef SL As MOD_Slabs.Slab) As Double
            FHWA_ReturnCF = 1
            If Me.IsPermanent = True Then
                'do nothing
            Else
                Dim D As Double = SL.D
                ' Scales the thickness by the ratio of unit system 1's length factor to the
                ' current system's, so it can be compared with the 10 and 20 limits in the units
                ' the existing comment names.
                D *= UnitConvert(1).Dx / UnitConvert(GeneralInfo.UnitSystem - 1).Dx
                If D <= 10 Then 'in Inches
                    FHWA_ReturnCF = 2
                ElseIf D >= 20 Then
                    FHWA_ReturnCF = 1
                Else
                    FHWA_ReturnCF = Find_VALinBetweenX(D, 10, 2, 20, 1)
                End If
            End If
        End Function
        ''' <summary>
        ''' Converts lengths, areas per length and yield strength with the Utemp factors, then
        ''' evaluates CF*(Avn+Avm)/265*(Sh1*h/Sv1)*MyFy. The force is then rescaled from unit system
        ''' 1 to system MyU. Example with unit factors of 1: CF=2, Avn+Avm=0.53, Sh1=Sv1, h=4,
        ''' MyFy=60 gives 0.004*4*60=0.96.
        ''' </summary>
        Public Function FHWA_Equation5_42A(ByRef CF As Double, ByVal Sh1 As Double, ByVal Sv1 As Double, ByVal h As Double, ByVal MyFy As Double, ByVal Avn As Double, ByVal Avm As Double, _
                                    ByRef Utemp As UnitConversion, ByRef MyU As Integer) As Double

            Sh1 *= Utemp.L
            Sv1 *= Utemp.L
            h *= Utemp.L
            Avn *= Utemp.A / Utemp.L * 100 ' in2/m or in2/ft
            Avm *= Utemp.A / Utemp.L * 100
            MyFy *= Utemp.fc
            FHWA_Equation5_42A = CF * (Avn + Avm) / 265 * (Sh1 * h / Sv1) * MyFy
            Dim Ctemp As Double = UnitConvert(1).F / UnitConvert(MyU - 1).F
            FHWA_Equation5_42A *= Ctemp
        End Function

        ''' <summary>
        ''' Same formula and conversions as FHWA_Equation5_42A, applied to the horizontal
        ''' reinforcement areas Ahn and Anm.
        ''' </summary>
        Public Function FHWA_Equation5_42b(ByRef CF As Double, ByVal Sh1 As Double, ByVal Sv1 As Double, ByVal h As Double, ByVal MyFy As Double, ByVal Ahn As Double, ByVal Anm As Double, _
                                     ByRef Utemp As UnitConversion, ByRef MyU As Integer) As Double
            Sh1 *= Utemp.L
            Sv1 *= Utemp.L
            h *= Utemp.L
            Ahn *= Utemp.A / Utemp.L * 100 ' in2/m or in2/ft
            Anm *= Utemp.A / Utemp.L * 100
            MyFy *= Utemp.fc
            FHWA_Equation5_42b = CF * (Ahn + Anm) / 265 * (Sh1 * h / Sv1) * MyFy
            Dim Ctemp As Double = UnitConvert(1).F / UnitConvert(MyU - 1).F
            FHWA_Equation5_42b *= Ctemp
        End Function
        ''' <summary>
        ''' Fills a table with 12 rows of fields and one column per stage, plus a header column at
        ''' index 0; stage i lands in column i+1 through M1. An inactive stage shows "N/A", an
        ''' active but uncalculated stage shows "N/C", and a calculated stage shows values rounded
        ''' to three decimals.
        ''' </summary>
        Public Sub GenerateResultTable(ByRef S(,) As String, ByRef DS As MOD_DesignSections.DesignSection)
            'table to display results
            Dim n As Integer, M1 As Integer
            Dim SUnits As String = " (" & DS.ProjectInfo.UnitM & "/" & DS.ProjectInfo.UnitL & ")"
            n = Me.IsActive.GetUpperBound(0)
            ReDim S(11, n + 1)
            S(0, 0) = "Stage"
            S(1, 0) = "Lh (" & DS.ProjectInfo.UnitL & ")"
            S(2, 0) = "Lv (" & DS.ProjectInfo.UnitL & ")"
            S(3, 0) = "Mxx.Nail(Bot)" & SUnits
            S(4, 0) = "Mxx.Span(Top)" & SUnits
            S(5, 0) = "Myy.Nail(Bot)" & SUnits
            S(6, 0) = "Myy.Span(Top)" & SUnits
            S(7, 0) = "Mcap.Nail(Bot)" & SUnits
            S(8, 0) = "Mcap.Span(Top)" & SUnits
            S(9, 0) = "Vxx" & SUnits
            S(10, 0) = "Vyy" & SUnits
            S(11, 0) = "Vcap" & SUnits
            For i As Integer = 0 To n
                M1 += 1
                S(0, M1) = i
                Dim WBB As String
                If Me.IsActive(i) = False Then
                    WBB = "N/A"
                Else
                    If DS.Stages(i).SlopeStabIsCalculated = True Then
                        S(1, M1) = Sh(i)
                        S(2, M1) = Sv(i)
                        S(3, M1) = System.Math.Round(MyBotLoads(i).Mx, 3)
                        S(4, M1) = System.Math.Round(MyTopLoads(i).Mx, 3)
                        S(5, M1) = System.Math.Round(MyBotLoads(i).My, 3)
                        S(6, M1) = System.Math.Round(MyTopLoads(i).My, 3)
                        S(7, M1) = System.Math.Round(Me.BM_CheckXX(i).McapXbot, 3)
                        S(8, M1) = System.Math.Round(Me.BM_CheckXX(i).McapXtop, 3)
                        S(9, M1) = System.Math.Round(VmaxXX(i), 3)
                        S(10, M1) = System.Math.Round(VmaxYY(i), 3)
                        S(11, M1) = System.Math.Round(Me.BM_CheckXX(i).VcapX, 3)
                        ' Continue For skips the placeholder assignments below, which would
                        ' otherwise overwrite the values just written.
                        Continue For
                    End If
                    WBB = "N/C"
                End If
                S(1, M1) = WBB
                S(2, M1) = WBB
                S(3, M1) = WBB
                S(4, M1) = WBB
                S(5, M1) = WBB
                S(6, M1) = WBB
                S(7, M1) = WBB
                S(8, M1) = WBB
                S(9, M1) = WBB
                S(10, M1) = WBB
                S(11, M1) = WBB

            Next
        End Sub
        ''' <summary>
        ''' Builds the string table first, then hands it to the grid builder, so the grid always
        ''' reflects the current stage results.
        ''' </summary>
        Public Sub GenerateDataGridAllStages(ByRef D As DataGridView, ByRef UpdateHeader As Boolean, ByRef DS As MOD_DesignSections.DesignSection)
            Dim S(,) As String
            GenerateResultTable(S, DS)
            GenerateGridFromString(D, S, UpdateHeader)
        End Sub
        ''' <summary>
        ''' Returns 0 when the stage is inactive, the facing is excluded from shear, or the sliding
        ''' surface does not cross it. Otherwise, for each crossing point, it adds VcapX times the
        ''' point's distance from SLP. Example: VcapX=50 and one crossing 3 away gives 150.
        ''' </summary>
        Public Function Mbishop_ResShear(ByRef S As SlidingSurface, ByRef MyN As Integer, ByRef SLP As SlopePoint) As Double
            On Error GoTo L1
            If IsActive(MyN) = False Then Exit Function
            If IncludeInShearCap(MyN) = False Then Exit Function
            Dim DL() As Dpoint
            Dim i As Integer
            IncludeInSlidingSurface(S, MyN, DL)
            If DL Is Nothing Then Exit Function
            For i = 0 To DL.GetUpperBound(0)
                Mbishop_ResShear += Me.BM_CheckXX(MyN).VcapX * Math.Sqrt((SLP.X - DL(i).X) ^ 2 + (SLP.Y - DL(i).Y) ^ 2)
            Next i
' An error lands here and returns whatever sum had been built so far.
L1:
        End Function
    End Class

End Module
