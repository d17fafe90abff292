Partial Module MOD_ImportParatie

    ' One object of the engine's text project: its kind (the header word), the wall it was given
    ' under (a LeftWall / RightWall scope, "" when none) and its "key value" lines, which are the AO
    ' that the WINPARA_Set* routines read (AO(i).ToString, AO.GetUpperBound(0)).
    Public Class WINPARA_Block
        Public Kind As String
        Public WallTag As String = ""
        Public Lines As New List(Of String)
        Public Function AO() As Object
            Return Lines.ToArray()
        End Function
    End Class

    ' Header words of the objects, mapped to the kind each WINPARA_RET_*PARAM reader names.
    ' Nothing in the import names the headers themselves: the file is split on a line that is one
    ' word (brackets [] {} <> around it are dropped), the object kind, as the readers are named.
    ' A block is closed by the next header or by "end", "end<kind>" or "}" (the writer in
    ' MOD_PARATIE closes its blocks the same way: "ldata ... endlayer", "step ... endstep").
    ' Every key line has a key and a value, so it is never taken for a header.
    Private Function WINPARA_BlockKind(ByVal W As String) As String
        Select Case W.ToLower
            Case "proj", "project", "projparam" : Return "proj"
            Case "layer", "ldata" : Return "layer"
            Case "soil" : Return "soil"
            Case "mat", "material", "mate" : Return "mat"
            Case "wallsection", "propwallsection", "wallprop", "wallproperty" : Return "wallsection"
            Case "beam", "propbeam" : Return "beam"
            Case "step", "stage" : Return "step"
            Case "water" : Return "water"
            Case "wire" : Return "wire"
            Case "trus", "truss" : Return "trus"
            Case "slab" : Return "slab"
            Case "slabload" : Return "slabload"
            Case "cela", "spring" : Return "cela"
            Case "elpl" : Return "elpl"
            Case "strip" : Return "strip"
            Case "funcload" : Return "funcload"
            Case "extload", "load" : Return "extload"
            Case "pre", "prescribed" : Return "pre"
            Case "msoil", "soilchange" : Return "msoil"
            Case "eqk", "seismic" : Return "eqk"
            Case "solver" : Return "solver"
            Case "envelope" : Return "envelope"
            Case "sur", "surcharge" : Return "sur"
            Case "strmatchange", "structuralmaterialchange" : Return "strmatchange"
            Case "leftwall" : Return "L"
            Case "rightwall" : Return "R"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Splits the engine's text project into its objects. Lines starting with * ' # or ; and blank
    ''' lines are comments. A "LeftWall" / "RightWall" header line sets the wall of the objects
    ''' after it (supports and loads carry no wall key of their own).
    ''' </summary>
    Public Function WINPARA_SplitObjects(ByVal Text As String) As List(Of WINPARA_Block)
        Dim R As New List(Of WINPARA_Block)
        Dim Cur As WINPARA_Block = Nothing
        Dim WallTag As String = ""
        If Text Is Nothing Then Return R
        Dim Lines() As String = Text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(CChar(vbLf))
        For Each L0 As String In Lines
            ' Tabs and runs of spaces become one space: the readers step over exactly one space
            ' between tokens (WINPARA_GetVAL).
            Dim L As String = L0.Replace(vbTab, " ").Trim
            Do While L.Contains("  ")
                L = L.Replace("  ", " ")
            Loop
            If L = "" Then Continue For
            If L.StartsWith("*") Or L.StartsWith("'") Or L.StartsWith("#") Or L.StartsWith(";") Then Continue For
            If Not L.Contains(" ") Then
                Dim W As String = L.Trim("["c, "]"c, "{"c, "}"c, "<"c, ">"c, "/"c)
                Dim K As String = WINPARA_BlockKind(W)
                If K = "L" Or K = "R" Then
                    WallTag = K
                    Cur = Nothing
                    Continue For
                ElseIf K <> "" Then
                    Cur = New WINPARA_Block
                    Cur.Kind = K
                    Cur.WallTag = WallTag
                    R.Add(Cur)
                    Continue For
                ElseIf L = "}" Or W.ToLower.StartsWith("end") Then
                    If W.ToLower = "endwall" Then WallTag = ""
                    Cur = Nothing
                    Continue For
                End If
            End If
            If Cur IsNot Nothing Then Cur.Lines.Add(L)
        Next
        Return R
    End Function

    ' Value of the first "Key value" line of a block with that key ("" when none), quotes dropped.
    Private Function WINPARA_BlockValue(ByVal B As WINPARA_Block, ByVal Key As String) As String
        For Each L As String In B.Lines
            Dim i As Integer = L.IndexOf(" ")
            If i > 0 AndAlso L.Substring(0, i) = Key Then
                Dim V As String = L.Substring(i + 1).Trim
                If V.StartsWith(Chr(34)) Then
                    Dim j As Integer = V.IndexOf(Chr(34), 1)
                    If j > 0 Then Return V.Substring(1, j - 1)
                End If
                Dim k As Integer = V.IndexOf(" ")
                If k > 0 Then V = V.Substring(0, k)
                Return V.Trim(Chr(34))
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Unit system of the project (1 english, 2 metric) from its MeasUnit line, as
    ''' WINPARA_Get_DS_ProjParam reads it: force codes 0 to 3 are metric, 4 and 5 english. 0 when
    ''' the text has no MeasUnit line.
    ''' </summary>
    Public Function WINPARA_FileUnitSystem(ByVal Text As String) As Integer
        For Each B As WINPARA_Block In WINPARA_SplitObjects(Text)
            If B.Kind = "proj" Then
                Dim V As String = WINPARA_BlockValue(B, "MeasUnit")
                If V <> "" Then
                    Select Case V.Substring(0, 1)
                        Case "0", "1", "2", "3" : Return 2
                        Case "4", "5" : Return 1
                    End Select
                End If
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' True when WINPARA_ImportProject takes the file's project object: WINPARA_Get_DS_ProjParam
    ''' reads it into a copy of DS with its own walls, so DS stays as it was.
    ''' </summary>
    Public Function WINPARA_ProjectAccepted(ByVal Text As String, ByVal DS As MOD_DesignSections.DesignSection) As Boolean
        Dim Winp() As String = Nothing
        Dim ProbType As Integer, UnitF As Integer, UnitL As Integer
        Dim ConvF As Double = 1, ConvL As Double = 1, ConvDX As Double = 1
        Dim LTop, LBot, RTop, RBot As Double
        DS.MyWall = CType(DS.MyWall.Clone(), Wall())
        For Each B As WINPARA_Block In WINPARA_SplitObjects(Text)
            If B.Kind = "proj" Then
                Dim AO As Object = B.AO
                Return WINPARA_Get_DS_ProjParam(AO, DS, Winp, ProbType, UnitF, UnitL, ConvF, ConvL, ConvDX, LTop, LBot, RTop, RBot) AndAlso Winp IsNot Nothing
            End If
        Next
        Return False
    End Function

    ' Stage of an object with an IdxLC line: the position of the step with that IdxLC, else the
    ' number itself; objects without IdxLC take Def.
    Private Function WINPARA_BlockStage(ByVal B As WINPARA_Block, ByVal StepIdx As Dictionary(Of String, Integer), ByVal nST As Integer, ByVal Def As Integer) As Integer
        Dim V As String = WINPARA_BlockValue(B, "IdxLC")
        If V = "" Then Return Def
        If StepIdx.ContainsKey(V) Then Return StepIdx(V)
        Dim n As Integer
        If Integer.TryParse(V, n) Then Return Math.Max(0, Math.Min(n, nST))
        Return Def
    End Function

    ''' <summary>
    ''' Builds design section DS from the engine's text project. DS must hold a default section
    ''' (as CreateNewProject makes one): its stages are resized to the file's steps and its walls,
    ''' soils, boring, supports, loads and water are replaced by the file's. Soils(), Borings(DS.
    ''' BoringIndex) and the material lists Concrete/Steel/RebarSteel, Tiebacks, Struts and Slabs are
    ''' the global lists the section points into. Returns False when the file has no project object
    ''' or the project object is refused (WINPARA_Get_DS_ProjParam).
    ''' </summary>
    Public Function WINPARA_ImportProject(ByVal Text As String, ByRef DS As MOD_DesignSections.DesignSection, Optional ByVal nSectionCur As Integer = 0) As Boolean
        Dim Blocks As List(Of WINPARA_Block) = WINPARA_SplitObjects(Text)
        Dim B As WINPARA_Block
        Dim i, j, k, w As Integer
        Dim AO As Object

        ' the default section's ground extent (before the file moves the wall) is kept as the
        ' width of the imported ground lines
        Dim XL As Double = 0, XR As Double = 0
        Try
            XL = DS.MyWall(0).X - DS.Stages(0).SurfaceL(0).X
            XR = DS.Stages(0).SurfaceR(DS.Stages(0).SurfaceR.GetUpperBound(0)).X - DS.MyWall(0).X
        Catch ex As Exception
        End Try

        '1. project: units and walls
        Dim Winp() As String = Nothing
        Dim ProbType As Integer, UnitF As Integer, UnitL As Integer
        Dim ConvF As Double = 1, ConvL As Double = 1, ConvDX As Double = 1
        Dim LTop, LBot, RTop, RBot As Double
        Dim HaveProj As Boolean = False
        For Each B In Blocks
            If B.Kind = "proj" Then
                AO = B.AO
                If Not WINPARA_Get_DS_ProjParam(AO, DS, Winp, ProbType, UnitF, UnitL, ConvF, ConvL, ConvDX, LTop, LBot, RTop, RBot) Then Return False
                HaveProj = True
                Exit For
            End If
        Next
        If Not HaveProj OrElse Winp Is Nothing Then Return False
        Dim MyU As Integer = DS.ProjectInfo.UnitSystem
        Dim nW As Integer = DS.MyWall.GetUpperBound(0)
        Dim IsLeftW(nW) As Boolean
        Dim DRside(nW) As Integer
        For w = 0 To nW
            IsLeftW(w) = (Winp(w) = "L")
            DRside(w) = WINPARA_GetSide(ProbType, IsLeftW(w))
        Next
        ' (the file's ProblemType is the engine's wall-side code, kept in ProbType; DS.ProblemType
        ' holds the program's own design type and is left as it is)
        ' A second wall is added as the main window adds one (ADD_RIGHTWALL: wall copy, right-wall
        ' stages, water), then takes the file's position and length back.
        If nW > 0 Then
            Dim W1 As Wall = DS.MyWall(1)
            ReDim Preserve DS.MyWall(0)
            Try
                ADD_RIGHTWALL(DS.MyWall, DS.Stages, DS.StagesR, DS.ProjectInfo, DS)
            Catch ex As Exception
            End Try
            If DS.MyWall.GetUpperBound(0) < 1 Then ReDim Preserve DS.MyWall(1)
            DS.MyWall(1).Top = W1.Top
            DS.MyWall(1).L = W1.L
            DS.MyWall(1).X = W1.X
            DS.MyWall(1).S = W1.S : DS.MyWall(1).Sact = W1.Sact : DS.MyWall(1).Spass = W1.Spass : DS.MyWall(1).SP_ClaysM = W1.SP_ClaysM
            If DS.Water.GetUpperBound(0) < 1 Then
                ReDim Preserve DS.Water(1)
                CopyWater(DS.Water(0), DS.Water(1), True, False)
            End If
        End If
        For w = 0 To nW
            DS.MyWall(w).Name = If(IsLeftW(w), "LeftWall", "RightWall")
        Next

        '2. layers -> soils (Soils is used from index 1, as ResetSoils and the borings use it)
        Dim SNAME() As String = {""}
        Dim SoilKO() As Double = {0.0}
        Dim SoilOCR() As Double = {1.0}
        Dim Template As MODsoils.Soil = Soils(1)
        Dim nL As Integer = 0
        For Each B In Blocks
            If B.Kind = "layer" Then nL += 1
        Next
        If nL > 0 Then
            ReDim Preserve Soils(nL)
            ReDim SNAME(nL), SoilKO(nL), SoilOCR(nL)
            i = 0
            For Each B In Blocks
                If B.Kind <> "layer" Then Continue For
                i += 1
                Soils(i) = Template
                Dim gW As Double = 0
                SNAME(i) = WINPARA_BlockValue(B, "Id")
                AO = B.AO
                WINPARA_Layer_ToSoil(AO, Soils(i), SNAME(i), MyU, SoilKO(i), SoilOCR(i), gW)
            Next
            Nsoils = nL
        End If

        '3. soil -> the rows of the section's boring, top down
        Dim inNAME() As String = Nothing
        Dim nSR As Integer = 0
        For Each B In Blocks
            If B.Kind = "soil" Then nSR += 1
        Next
        Dim nB As Integer = DS.BoringIndex
        If nB < 1 Then nB = 1 : DS.BoringIndex = 1
        If nSR > 0 Then
            If Borings Is Nothing OrElse Borings.GetUpperBound(0) < nB Then ReDim Preserve Borings(nB)
            ReDim Borings(nB).EL(nSR), Borings(nB).Layers(nSR), Borings(nB).LayerName(nSR), Borings(nB).Ko(nSR), Borings(nB).OCR(nSR)
            Borings(nB).Nlayers = nSR
            Borings(nB).X = DS.MyWall(0).X
            i = 0
            For Each B In Blocks
                If B.Kind <> "soil" Then Continue For
                i += 1
                AO = B.AO
                WINPARA_Soil_ToBoring(AO, Borings(nB), "Boring " & nB, MyU, SNAME, inNAME, SoilKO, SoilOCR, i, ConvL)
            Next
        End If

        '4. materials. A material is matched by name to the program's own lists (Concrete 1,
        ' Steel 0, RebarSteel 2); any other gets type -1, for which the wall and support routines
        ' append a copy carrying the imported modulus.
        Dim MAT_NAME() As String = {""}
        Dim MAT_E() As Double = {0.0}
        Dim MAT_TypeDeep() As Integer = {-1}
        Dim MAT_IndexDeep() As Integer = {0}
        Dim MAT_PARS() As Integer = Nothing, MAT_PARC() As Integer = Nothing, MAT_PARR() As Integer = Nothing
        k = -1
        For Each B In Blocks
            If B.Kind <> "mat" Then Continue For
            k += 1
            ReDim Preserve MAT_NAME(k), MAT_E(k), MAT_TypeDeep(k), MAT_IndexDeep(k)
            MAT_NAME(k) = WINPARA_BlockValue(B, "Id")
            Dim MyType As Integer = 0
            AO = B.AO
            WINPARA_RETmaterial(AO, MAT_NAME(k), MAT_E(k), MyType, MyU)
            MAT_TypeDeep(k) = -1
            MAT_IndexDeep(k) = 0
            WINPARA_FindDeepMaterial(MAT_NAME(k), MAT_TypeDeep(k), MAT_IndexDeep(k))
        Next

        '5. stages: one per step, in file order; IdxLC of the step names it for the other objects
        Dim StepIdx As New Dictionary(Of String, Integer)
        Dim Steps As New List(Of WINPARA_Block)
        For Each B In Blocks
            If B.Kind = "step" Then
                Dim id As String = WINPARA_BlockValue(B, "IdxLC")
                If id <> "" AndAlso Not StepIdx.ContainsKey(id) Then StepIdx(id) = Steps.Count
                Steps.Add(B)
            End If
        Next
        Dim nST As Integer = Math.Max(Steps.Count - 1, 0)
        Dim Wlen As Double = DS.MyWall(0).L
        For w = 0 To nW
            Wlen = Math.Max(Wlen, DS.MyWall(w).L)
        Next
        If XL <= 0 Then XL = 2 * Wlen
        If XR <= 0 Then XR = 2 * Wlen
        If DS.UseRightWall Then XR = Math.Max(XR, DS.MyWall(nW).X - DS.MyWall(0).X + XR)

        Dim nDel As Integer
        Do While DS.Stages.GetUpperBound(0) > nST
            nDel = DS.Stages.GetUpperBound(0)
            DeleteStageDS(DS, nDel)
        Loop
        Do While DS.Stages.GetUpperBound(0) < nST
            AddStageDS(DS)
        Loop
        DS.Nstages = nST
        DS.StageCur = 0
        ' the file's own supports, loads and changes replace the defaults
        DS.Supports = Nothing
        DS.Surcharges = Nothing
        DS.LineLoads = Nothing
        DS.MomentLoads = Nothing
        DS.PrescribedLoads = Nothing
        DS.Soil_Changes = Nothing
        DS.MAT_Changes = Nothing
        DS.WallElements = Nothing

        '6. wall sections and beams -> walls
        Dim WIN_W() As WINPARA_WallProp = Nothing
        k = -1
        For Each B In Blocks
            If B.Kind <> "wallsection" Then Continue For
            k += 1
            ReDim Preserve WIN_W(k)
            AO = B.AO
            WINPARA_RET_WALLSECTION(AO, WINPARA_BlockValue(B, "Id"), WIN_W(k), MyU)
            WIN_W(k).Name = WIN_W(k).Id
        Next
        Dim WallDone(nW) As Boolean
        Dim WallOf As Integer
        If WIN_W IsNot Nothing Then
            For Each B In Blocks
                If B.Kind <> "beam" Then Continue For
                Dim WIN_B As WINPARA_Beam = Nothing
                AO = B.AO
                WINPARA_getWINPARABEAM(AO, WIN_B)
                WallOf = WINPARA_WallOfBlock(B, Winp, WallDone)
                If WallDone(WallOf) Then Continue For
                Dim IWP As Integer = 0
                For j = 0 To WIN_W.GetUpperBound(0)
                    If ("" & WIN_W(j).Name).Trim(Chr(34)) = ("" & WIN_B.WallProperty).Trim(Chr(34)) Then IWP = j : Exit For
                Next
                WINPARA_WALL_TODEEP(WIN_W(IWP), WIN_B, DS.MyWall(WallOf), MAT_E, MAT_NAME, MyU, MAT_TypeDeep, MAT_IndexDeep, MAT_PARS, MAT_PARC, MAT_PARR, nST)
                WallDone(WallOf) = True
            Next
        End If

        '7. steps -> stage levels (the right wall's levels go to StagesR)
        For i = 0 To Steps.Count - 1
            WINPARA_StandardStageAssumptions(DS.Stages(i))
            AO = Steps(i).AO
            For w = 0 To nW
                If w = 1 And DS.UseRightWall Then
                    Try
                        WINPARA_SetStage(AO, DS.StagesR(i), DRside(w), DS.MyWall(w).X, DS.MyWall(w).W, XL, XR, IsLeftW(w), ConvL, MyU)
                    Catch ex As Exception
                    End Try
                Else
                    WINPARA_SetStage(AO, DS.Stages(i), DRside(w), DS.MyWall(w).X, DS.MyWall(w).W, XL, XR, IsLeftW(w), ConvL, MyU)
                End If
            Next
            If DS.Stages(i).Name Is Nothing OrElse DS.Stages(i).Name = "" Then DS.Stages(i).Name = "Stage " & i
        Next
        ' lowest excavation level: the anchors without a length take theirs from it
        Dim Zexc As Double = Double.MaxValue
        For i = 0 To nST
            Try
                For j = 0 To DS.Stages(i).SurfaceL.GetUpperBound(0)
                    Zexc = Math.Min(Zexc, DS.Stages(i).SurfaceL(j).Y)
                Next
                For j = 0 To DS.Stages(i).SurfaceR.GetUpperBound(0)
                    Zexc = Math.Min(Zexc, DS.Stages(i).SurfaceR(j).Y)
                Next
            Catch ex As Exception
            End Try
        Next
        If Zexc = Double.MaxValue Then Zexc = DS.MyWall(0).Top - DS.MyWall(0).L

        '8. water, one object per stage and wall
        For Each B In Blocks
            If B.Kind <> "water" Then Continue For
            i = WINPARA_BlockStage(B, StepIdx, nST, 0)
            AO = B.AO
            For w = 0 To Math.Min(nW, DS.Water.GetUpperBound(0))
                If w = 1 And DS.UseRightWall Then
                    Try
                        WINPARA_SetWater(AO, DS.Water(w), DRside(w), i, DS.StagesR(i).UPRESSL, DS.StagesR(i).UPRESSR, IsLeftW(w), ConvL, ConvF)
                    Catch ex As Exception
                    End Try
                Else
                    WINPARA_SetWater(AO, DS.Water(w), DRside(w), i, DS.Stages(i).UPRESSL, DS.Stages(i).UPRESSR, IsLeftW(w), ConvL, ConvF)
                End If
            Next
        Next

        '9. supports
        Dim nSP As Integer = -1
        Dim WSLB() As PARATIE_SLAB = Nothing
        Dim WIN_SlabIndex() As Integer = Nothing
        For Each B In Blocks
            WallOf = WINPARA_WallOfBlock(B, Winp, Nothing)
            Dim Xw As Double = DS.MyWall(WallOf).X
            ' a strut or slab spans to the other wall, or with one wall across the excavation side
            ' (DR_Side -1: ground on the left, excavation on the right; 1 the mirror)
            Dim WIend As Integer = -1
            Dim X2 As Double = Xw - DRside(WallOf) * XR
            If nW > 0 Then
                WIend = 1 - WallOf
                X2 = DS.MyWall(WIend).X
            End If
            AO = B.AO
            Select Case B.Kind
                Case "wire"
                    Dim WR As PARATIE_WIRE = Nothing
                    WINPARA_SetWires(AO, WR, WallOf, nST, MyU, UnitF, UnitL, ConvL, ConvF, ConvDX)
                    nSP += 1 : ReDim Preserve DS.Supports(nSP)
                    k = WINPARA_Append(Tiebacks)
                    WINPARA_Set_AnchorFromWire(DS.Supports(nSP), Tiebacks(k), WR, WallOf, k, Xw, Zexc, nST, MAT_NAME, MAT_E, MyU, MAT_TypeDeep, MAT_IndexDeep, RebarSteel, MAT_PARR)
                Case "trus"
                    Dim WR As PARATIE_TRUS = Nothing
                    WINPARA_SetTrus(AO, WR, WallOf, nST, MyU, ConvL, ConvF, ConvDX)
                    nSP += 1 : ReDim Preserve DS.Supports(nSP)
                    k = WINPARA_Append(Struts)
                    WINPARA_Set_StrutFromTrus(DS.Supports(nSP), Struts(k), WR, k, WallOf, WIend, Xw, X2, Zexc, nST, MAT_NAME, MAT_E, MyU, MAT_TypeDeep, MAT_IndexDeep, Steel, MAT_PARS)
                Case "slab"
                    Dim WR As PARATIE_SLAB = Nothing
                    WINPARA_SetSLAB(AO, WR, WallOf, nST, MyU, ConvL, ConvF, ConvDX)
                    nSP += 1 : ReDim Preserve DS.Supports(nSP)
                    k = WINPARA_Append(Slabs)
                    WINPARA_Set_SlabFromWslabs(DS.Supports(nSP), Slabs(k), WR, k, WallOf, WIend, Xw, X2, Zexc, nST, MAT_NAME, MAT_E, MyU, MAT_TypeDeep, MAT_IndexDeep, Concrete, ConvL)
                    j = WINPARA_Append(WSLB)
                    WSLB(j) = WR
                    ReDim Preserve WIN_SlabIndex(j)
                    WIN_SlabIndex(j) = k
                Case "cela"
                    Dim WR As PPARATIE_CELA = Nothing
                    WINPARA_SetCELA(AO, WR, WallOf, nST, MyU, ConvL, ConvF)
                    nSP += 1 : ReDim Preserve DS.Supports(nSP)
                    WINPARA_Set_SupportFromCELA(DS.Supports(nSP), WR, nSP, WallOf, WIend, Xw, nST, MyU)
                Case "elpl"
                    Dim WR As PARATIE_ELPL = Nothing
                    WINPARA_SetELPL(AO, WR, WallOf, nST, MyU, ConvL, ConvF)
                    nSP += 1 : ReDim Preserve DS.Supports(nSP)
                    WINPARA_Set_SupportFromELPL(DS.Supports(nSP), WR, nSP, WallOf, WIend, Xw, nST, MAT_NAME, MAT_E, MyU, MAT_TypeDeep, MAT_IndexDeep)
            End Select
        Next
        ' slab loads need the slabs read above
        If WSLB IsNot Nothing And DS.Supports IsNot Nothing Then
            For Each B In Blocks
                If B.Kind <> "slabload" Then Continue For
                WallOf = WINPARA_WallOfBlock(B, Winp, Nothing)
                Dim WR As PARATIE_SlabLoad = Nothing
                AO = B.AO
                WINPARA_SetSLABload(AO, WR, WallOf, nST, MyU, ConvL, ConvF, ConvDX)
                WINPARA_Set_SlabLoadFromWslabload(DS.Supports, WR, WSLB, 0, WallOf, -1, DS.MyWall(WallOf).X, DS.MyWall(WallOf).X, Zexc, nST, MyU, ConvF, WIN_SlabIndex)
            Next
        End If

        '10. loads
        For Each B In Blocks
            WallOf = WINPARA_WallOfBlock(B, Winp, Nothing)
            Dim Xw As Double = DS.MyWall(WallOf).X
            AO = B.AO
            Select Case B.Kind
                Case "strip"
                    Dim PR As Surcharge = Nothing
                    WINPARA_SetSTRIP(AO, PR, WallOf, Xw, nST, DRside(WallOf), MyU, ConvL, ConvF, DS)
                    k = WINPARA_Append(DS.Surcharges)
                    DS.Surcharges(k) = PR
                Case "funcload"
                    WINPARA_SetFuncLoad(AO, DS.Surcharges, WallOf, Xw, nST, MyU, ConvL, ConvF)
                Case "extload"
                    WINPARA_SetEXTLoad(AO, DS.Surcharges, DS.LineLoads, DS.MomentLoads, WallOf, Xw, nST, IsLeftW(WallOf), MyU, ConvL, ConvF)
                Case "pre"
                    Dim Pr As MOD_PrescribedConditions.PrescribedLoad = Nothing
                    WINPARA_SetPrescribed(AO, Pr, WallOf, nST, ConvL, ConvF)
                    k = WINPARA_Append(DS.PrescribedLoads)
                    DS.PrescribedLoads(k) = Pr
            End Select
        Next
        ' surface surcharges: one record per stage
        Dim WSUR(nST) As WINPARA_SURCH
        Dim HaveSur As Boolean = False
        For Each B In Blocks
            If B.Kind <> "sur" Then Continue For
            i = WINPARA_BlockStage(B, StepIdx, nST, 0)
            Dim tLW As Boolean = False, tRW As Boolean = False
            AO = B.AO
            WINPARA_SetSURCH(AO, WSUR(i), MyU, tLW, tRW, UnitF, UnitL)
            WSUR(i).IdxLC = i
            HaveSur = True
        Next
        If HaveSur Then WINPARA_Get_Sur_toDEEPsurcharges(DS, WSUR, ProbType, IsLeftW)
        If DS.PrescribedLoads IsNot Nothing Then WINPARA_PrescribedToSupports(DS, nSectionCur)

        '11. seismic, soil and material changes, solver
        Dim WC() As WINPARA_mSOIL = Nothing
        For Each B In Blocks
            AO = B.AO
            Select Case B.Kind
                Case "eqk"
                    i = WINPARA_BlockStage(B, StepIdx, nST, 0)
                    For w = 0 To nW
                        If w = 1 And DS.UseRightWall Then
                            Try
                                WINPARA_getEQK(AO, DS.StagesR(i), DS.MyWall(w), DRside(w), IsLeftW(w), MyU)
                            Catch ex As Exception
                            End Try
                        Else
                            WINPARA_getEQK(AO, DS.Stages(i), DS.MyWall(w), DRside(w), IsLeftW(w), MyU)
                        End If
                    Next
                Case "msoil"
                    i = WINPARA_BlockStage(B, StepIdx, nST, 0)
                    WINPARA_SetMSOIL(AO, WC, i, 0, nST, MyU)
                Case "strmatchange"
                    ' the change applies from its own stage: the routine records it at MyN + 1
                    i = WINPARA_BlockStage(B, StepIdx, nST, 0) - 1
                    WINPARA_SetSTRMATCHANGE(AO, DS, i, MAT_NAME, MAT_TypeDeep, MAT_IndexDeep, ConvF, ConvL, MyU, MAT_PARS, MAT_PARC, MAT_PARR)
                Case "solver"
                    WINPARA_SetSOLVER(AO, DS.MyWall(0), MyU, ConvF, ConvL, DS)
                    WINPARA_Solver_ToDS(AO, DS, MyU)
            End Select
        Next
        If WC IsNot Nothing AndAlso inNAME IsNot Nothing Then
            WINPARA_SET_SOILCHANGES_FromWINPARA(DS.Soil_Changes, WC, inNAME, Borings(nB), Soils, nST, MyU, ConvF, ConvL)
        End If

        If DS.Name Is Nothing OrElse DS.Name.Trim = "" Then DS.Name = DS.ProjectInfo.Name
        If DS.Name Is Nothing OrElse DS.Name.Trim = "" Then DS.Name = "Imported section"
        DS.IsCalculated = False
        DS.UpdateBitmapsNow = True
        Return True
    End Function

    ' Wall index of a block: its LeftWall/RightWall scope, or with none the first wall.
    ' When Done is given (beams), a block without a scope goes to the first wall not yet built.
    Private Function WINPARA_WallOfBlock(ByVal B As WINPARA_Block, ByVal Winp() As String, ByVal Done() As Boolean) As Integer
        Dim w As Integer
        If B.WallTag <> "" Then
            For w = 0 To Winp.GetUpperBound(0)
                If Winp(w) = B.WallTag Then Return w
            Next
        End If
        If Done IsNot Nothing Then
            For w = 0 To Done.GetUpperBound(0)
                If Not Done(w) Then Return w
            Next
        End If
        Return 0
    End Function

    ' Type and index of a program material of that name: Steel 0, Concrete 1, RebarSteel 2.
    Private Sub WINPARA_FindDeepMaterial(ByVal Name As String, ByRef MType As Integer, ByRef MIndex As Integer)
        Dim Lists()() As StructuralMaterial = {Steel, Concrete, RebarSteel}
        Dim t, i As Integer
        If Name Is Nothing OrElse Name = "" Then Exit Sub
        For t = 0 To 2
            If Lists(t) Is Nothing Then Continue For
            For i = 0 To Lists(t).GetUpperBound(0)
                If String.Equals(Lists(t)(i).Name, Name, StringComparison.OrdinalIgnoreCase) Then
                    MType = t
                    MIndex = i
                    Exit Sub
                End If
            Next
        Next
    End Sub

    ' Grows A by one element and returns the new index (0 for an empty array).
    ' The new element starts as a copy of element 0 (the program's default entry) when there is one.
    Private Function WINPARA_Append(Of T)(ByRef A() As T) As Integer
        Dim n As Integer = 0
        If A IsNot Nothing Then n = A.GetUpperBound(0) + 1
        ReDim Preserve A(n)
        If n > 0 Then A(n) = A(0)
        Return n
    End Function

End Module
