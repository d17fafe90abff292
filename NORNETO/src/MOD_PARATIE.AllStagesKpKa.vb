Partial Module MOD_PARATIE

    ''' <summary>
    ''' Soil parameters of one wall for the non-linear engine, for every stage of ST and every layer
    ''' of MyB (layers 1 to Nlayers, index 0 unused). PARATIE_SetLayerKpKaForStage does the work for
    ''' each layer and stage; this routine sizes the arrays and stores its results:
    ''' per layer IsCL (clay) and the base values (...B, as written with the layers);
    ''' per layer and stage (layer first) IsUND (undrained), the uphill (...U) and downhill (...D)
    ''' friction, cohesion, Su, Kp, Ka, the Caquot (cv) and peak coefficients and friction angles,
    ''' the wall friction used (MyDFRD passive downhill, MyDFRU passive uphill), the slope warnings
    ''' and the report notes. NoteSu and NoteC are indexed stage first, then layer.
    ''' The stage's design code (Return_TempUserCode) gives the code factors; the left stages
    ''' (DS.Stages) carry the code settings for both walls. TextOut receives the description line and
    ''' one comment line per layer and stage whose surface slope exceeds the friction angle.
    ''' </summary>
    Public Sub PARATIE_SetKpKaFrCSuForAllStages(ByRef MyB As ModBorings.Boring, ByRef MySoils() As MODsoils.Soil, ByRef ST() As ModMain.Stage, ByRef MyW As ModMain.Wall, _
        ByVal SoilCodeIndex1 As Integer, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef DS As MOD_DesignSections.DesignSection, ByRef GWT As MODwater.GroundWater, _
        ByRef IsCL() As Boolean, ByRef IsUND(,) As Boolean, _
        ByRef MyFRB() As Double, ByRef MyFRU(,) As Double, ByRef MyFRD(,) As Double, _
        ByRef MyCB() As Double, ByRef MyCU(,) As Double, ByRef MyCD(,) As Double, _
        ByRef MySUB() As Double, ByRef MySUU(,) As Double, ByRef MySUD(,) As Double, _
        ByRef MyKPU(,) As Double, ByRef MyKPD(,) As Double, ByRef MyKAU(,) As Double, ByRef MyKAD(,) As Double, _
        ByRef MyKPB() As Double, ByRef MyKAB() As Double, _
        ByRef NoteKpU(,) As String, ByRef NoteKpD(,) As String, ByRef NoteKaU(,) As String, ByRef NoteKaD(,) As String, _
        ByRef NoteSu(,) As String, ByRef NoteC(,) As String, ByRef NoteCode(,) As String, _
        ByRef MyDFRD(,) As Double, ByRef MyDFRU(,) As Double, _
        ByRef UseActualEquationsB As Boolean, ByRef RunInConventionalModeB As Boolean, ByVal Description As String, _
        ByRef WarnUp(,) As Boolean, ByRef WarnDown(,) As Boolean, ByRef UseCustomLineMode As Boolean, ByRef UseCustomLineModeWall As Boolean, ByVal Windex As Integer, _
        ByRef MyKPcvU(,) As Double, ByRef MyKPcvD(,) As Double, ByRef MyKAcvU(,) As Double, ByRef MyKAcvD(,) As Double, ByRef MyKPcvB() As Double, ByRef MyKAcvB() As Double, _
        ByRef MyKpPKU(,) As Double, ByRef MyKpPKD(,) As Double, ByRef MyKaPKU(,) As Double, ByRef MyKaPKD(,) As Double, ByRef MyKpPKB() As Double, ByRef MyKaPKB() As Double, _
        ByRef TextOut As String, ByRef MySpaceS As String, _
        ByRef MyFRcvB() As Double, ByRef MyFRcvU(,) As Double, ByRef MyFRcvD(,) As Double, _
        ByRef MyFRpkB() As Double, ByRef MyFRpkU(,) As Double, ByRef MyFRpkD(,) As Double, _
        ByRef DR_Side() As Integer)

        Dim nST As Integer = ST.GetUpperBound(0)
        Dim nL As Integer = MyB.Nlayers

        ReDim IsCL(nL)
        ReDim IsUND(nL, nST)
        ReDim MyFRB(nL) : ReDim MyFRU(nL, nST) : ReDim MyFRD(nL, nST)
        ReDim MyCB(nL) : ReDim MyCU(nL, nST) : ReDim MyCD(nL, nST)
        ReDim MySUB(nL) : ReDim MySUU(nL, nST) : ReDim MySUD(nL, nST)
        ReDim MyKPU(nL, nST) : ReDim MyKPD(nL, nST) : ReDim MyKAU(nL, nST) : ReDim MyKAD(nL, nST)
        ReDim MyKPB(nL) : ReDim MyKAB(nL)
        ReDim NoteKpU(nL, nST) : ReDim NoteKpD(nL, nST) : ReDim NoteKaU(nL, nST) : ReDim NoteKaD(nL, nST)
        ReDim NoteSu(nST, nL) : ReDim NoteC(nST, nL) : ReDim NoteCode(nL, nST)
        ReDim MyDFRD(nL, nST) : ReDim MyDFRU(nL, nST)
        ReDim WarnUp(nL, nST) : ReDim WarnDown(nL, nST)
        ReDim MyKPcvU(nL, nST) : ReDim MyKPcvD(nL, nST) : ReDim MyKAcvU(nL, nST) : ReDim MyKAcvD(nL, nST)
        ReDim MyKPcvB(nL) : ReDim MyKAcvB(nL)
        ReDim MyKpPKU(nL, nST) : ReDim MyKpPKD(nL, nST) : ReDim MyKaPKU(nL, nST) : ReDim MyKaPKD(nL, nST)
        ReDim MyKpPKB(nL) : ReDim MyKaPKB(nL)
        ReDim MyFRcvB(nL) : ReDim MyFRcvU(nL, nST) : ReDim MyFRcvD(nL, nST)
        ReDim MyFRpkB(nL) : ReDim MyFRpkU(nL, nST) : ReDim MyFRpkD(nL, nST)

        ' Custom layer lines apply to this wall only when the analysis uses them and the wall's
        ' equivalent boring was built from them (same test as the soil change commands).
        Dim UseCLM As Boolean = UseCustomLineMode And UseCustomLineModeWall
        Dim tempUserCode As MOD_SoilCodes.General_SoilCode
        Dim UseStandardizedMethod As Boolean
        Dim MyN, iLayer As Integer
        Dim LayerIsClay, LayerIsUndrained As Boolean
        Dim sKpU, sKpD, sKaU, sKaD, sSu, sC, sCode As String
        Dim UpSide, DownSide As String

        If Description <> "" Then TextOut &= "* " & Description & vbCrLf

        For iST As Integer = 0 To nST
            MyN = iST
            Return_TempUserCode(MyN, DS, SoilCodeIndex1, tempUserCode)
            ' A code with the global multiplier keeps the driving-earth factor out of the
            ' strengths and multiplies the final results instead.
            UseStandardizedMethod = tempUserCode.S(0).UseGlobalMultiplierInParatie

            ' The uphill (driving) side is the left one for a driving side of 0 or less.
            If DR_Side(iST) <= 0 Then
                UpSide = "left" : DownSide = "right"
            Else
                UpSide = "right" : DownSide = "left"
            End If

            For iL As Integer = 1 To nL
                iLayer = iL
                LayerIsClay = False
                LayerIsUndrained = False
                sKpU = "" : sKpD = "" : sKaU = "" : sKaD = "" : sSu = "" : sC = "" : sCode = ""

                PARATIE_SetLayerKpKaForStage(MyN, MyB, iLayer, MySoils, ST(iST), MyW, SoilCodeIndex1, MyI, _
                    tempUserCode, DS, GWT, LayerIsClay, LayerIsUndrained, _
                    MyFRB(iL), MyFRU(iL, iST), MyFRD(iL, iST), MyCB(iL), MyCU(iL, iST), MyCD(iL, iST), _
                    MySUB(iL), MySUU(iL, iST), MySUD(iL, iST), _
                    MyKPU(iL, iST), MyKPD(iL, iST), MyKAU(iL, iST), MyKAD(iL, iST), MyKPB(iL), MyKAB(iL), _
                    sKpU, sKpD, sKaU, sKaD, sSu, sC, sCode, UseStandardizedMethod, MyDFRD(iL, iST), MyDFRU(iL, iST), _
                    UseActualEquationsB, RunInConventionalModeB, WarnUp(iL, iST), WarnDown(iL, iST), UseCLM, _
                    MyKPcvU(iL, iST), MyKPcvD(iL, iST), MyKAcvU(iL, iST), MyKAcvD(iL, iST), MyKPcvB(iL), MyKAcvB(iL), _
                    MyKpPKU(iL, iST), MyKpPKD(iL, iST), MyKaPKU(iL, iST), MyKaPKD(iL, iST), MyKpPKB(iL), MyKaPKB(iL), _
                    MyFRcvB(iL), MyFRcvU(iL, iST), MyFRcvD(iL, iST), MyFRpkB(iL), MyFRpkU(iL, iST), MyFRpkD(iL, iST), _
                    MySpaceS, DS.Stages(iST), Windex)

                IsCL(iL) = LayerIsClay
                IsUND(iL, iST) = LayerIsUndrained
                NoteKpU(iL, iST) = sKpU
                NoteKpD(iL, iST) = sKpD
                NoteKaU(iL, iST) = sKaU
                NoteKaD(iL, iST) = sKaD
                NoteSu(iST, iL) = sSu
                NoteC(iST, iL) = sC
                NoteCode(iL, iST) = sCode

                If WarnUp(iL, iST) Then TextOut &= MySpaceS & "* WARNING Stage " & iST & " Layer " & iL & ": Surface slope exceeds friction angle on the " & UpSide & " (uphill) side" & vbCrLf
                If WarnDown(iL, iST) Then TextOut &= MySpaceS & "* WARNING Stage " & iST & " Layer " & iL & ": Surface slope exceeds friction angle on the " & DownSide & " (downhill) side" & vbCrLf
            Next iL
        Next iST

    End Sub

End Module
