' Builds and queries vertical soil profiles for the section, and stores surface lines as text.
' Y_Line finds where a line crosses a vertical at X, and InsertMultizone turns those crossings
' into zones through InsertZone and SetZoneBelowEL. The result is three parallel arrays: boundary
' elevations kept in top-down order, the layer index that begins at each boundary, and its OCR.
' These arrays feed GenerateEquivalentBoringAtX, the layer-line indexing method and the property
' and water interpolators. SetGroundSurfaceArray separately joins stage surfaces and wall tops
' into one ground polyline, and ToString and FromString write and read the same field order, gated
' by a version number.
Imports NORNETO.ModMain


Partial Module ModBorings

    Partial Public Class SurfaceLine
        'design parameters

        ' design parameters
        '<Properties>
        Public Function SetGroundSurfaceArray(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef Xg() As Double, ByRef Zg() As Double, ByRef OptionIncludeBeyondLimits As Boolean)
            ' Builds one left-to-right ground polyline for stage MyN into Xg/Zg: the left surface,
            ' optional wall-top points, the right surface, then the right-wall side when
            ' DS.UseRightWall is set. Results come back only through the ByRef arrays. JA always
            ' holds the last filled index, and each block grows both arrays together with ReDim
            ' Preserve.
            Dim I, JA, NLeft, NRight, NRightR, k, MyShift As Integer
            NLeft = DS.Stages(MyN).SurfaceL.GetUpperBound(0)
            NRight = DS.Stages(MyN).SurfaceR.GetUpperBound(0)
            ' MyShift is 1 only when the far points are wanted, which reserves index 0 for the
            ' far-left point.
            If OptionIncludeBeyondLimits = True Then MyShift = 1
            ReDim Xg(NLeft + MyShift)
            ReDim Zg(NLeft + MyShift)
            If OptionIncludeBeyondLimits = True Then
                ' The far-left point lies fifty section widths left of the project, at the
                ' elevation of the first left surface point. For example, Left=0 and Right=100
                ' give X=-5000.
                Xg(0) = DS.ProjectInfo.Left - 50 * (DS.ProjectInfo.Right - DS.ProjectInfo.Left)
                Zg(0) = DS.Stages(MyN).SurfaceL(0).Y
            End If
            For I = 0 + MyShift To NLeft + MyShift
                Xg(I) = DS.Stages(MyN).SurfaceL(I - MyShift).X
                Zg(I) = DS.Stages(MyN).SurfaceL(I - MyShift).Y
            Next I
            'now add the wall if needed
            JA = NLeft + MyShift
            ' Wall type 7 and inactive walls add nothing. A point is added only where the wall top
            ' rises above the adjacent ground, so the polyline climbs onto the wall at its X and
            ' runs at wall-top elevation to the X of the first right-surface point.
            If DS.MyWall(0).WallType <> 7 And DS.MyWall(0).IsActive(MyN) = True Then
                If DS.MyWall(0).Top > Zg(JA) Then
                    JA = JA + 1
                    ReDim Preserve Xg(JA), Zg(JA)
                    Xg(JA) = DS.MyWall(0).X
                    Zg(JA) = DS.MyWall(0).Top
                End If
                If DS.MyWall(0).Top > DS.Stages(MyN).SurfaceR(0).Y Then
                    JA = JA + 1
                    ReDim Preserve Xg(JA), Zg(JA)
                    Xg(JA) = DS.Stages(MyN).SurfaceR(0).X
                    Zg(JA) = DS.MyWall(0).Top
                End If
            End If
            ' MyShift is reused here as the first index of the right-surface block, one past
            ' whatever the wall step left in JA.
            MyShift = JA + 1
            JA = JA + 1 + NRight
            ReDim Preserve Xg(JA), Zg(JA)
            For I = 0 To NRight
                k = MyShift + I
                Xg(k) = DS.Stages(MyN).SurfaceR(I).X
                Zg(k) = DS.Stages(MyN).SurfaceR(I).Y
            Next I
            If DS.UseRightWall = True Then
                'NOW THE RIGHTWALL
                NRightR = DS.StagesR(MyN).SurfaceR.GetUpperBound(0)
                'now add the wall if needed
                If DS.MyWall(1).WallType <> 7 And DS.MyWall(1).IsActive(MyN) = True Then
                    ' Xg(JA-1) is the last right-surface X, so the right wall rises vertically
                    ' there before stepping across to the start of the StagesR surface.
                    If DS.MyWall(1).Top > DS.Stages(MyN).SurfaceR(NRight).Y Then
                        JA = JA + 1
                        ReDim Preserve Xg(JA), Zg(JA)
                        Xg(JA) = Xg(JA - 1)
                        Zg(JA) = DS.MyWall(1).Top
                    End If
                    If DS.MyWall(1).Top > DS.StagesR(MyN).SurfaceR(0).Y Then
                        JA = JA + 1
                        ReDim Preserve Xg(JA), Zg(JA)
                        Xg(JA) = DS.StagesR(MyN).SurfaceR(0).X
                        Zg(JA) = DS.MyWall(1).Top
                    End If
                End If

                MyShift = JA + 1
                JA = JA + 1 + NRightR
                ReDim Preserve Xg(JA), Zg(JA)
                For I = 0 To NRightR
                    k = MyShift + I
                    Xg(k) = DS.StagesR(MyN).SurfaceR(I).X
                    Zg(k) = DS.StagesR(MyN).SurfaceR(I).Y
                Next I
            End If
            If OptionIncludeBeyondLimits = True Then
                JA = JA + 1
                ReDim Preserve Xg(JA), Zg(JA)
                I = JA
                ' The far-right point mirrors the left one and carries the last elevation. For
                ' example, Left=0 and Right=100 give X=5100.
                Xg(I) = DS.ProjectInfo.Right + 50 * (DS.ProjectInfo.Right - DS.ProjectInfo.Left)
                Zg(I) = Zg(I - 1)
            End If
        End Function


        ''' <summary>
        ''' Returns SL.Index unless SL uses per-stage indexes and has an IndexST array. Stages past
        ''' the end of IndexST reuse its last entry: with IndexST(0..2) and MyN=5 it returns
        ''' IndexST(2). It reads only SL, not the instance it is called on.
        ''' </summary>
        Public Function ReturnMyIndex(ByRef SL As SurfaceLine, ByRef MyN As Integer) As Integer
            Dim M As Integer
            M = SL.Index
            If SL.UseAllStages Then
                If SL.IndexST Is Nothing Then
                Else
                    M = Math.Min(MyN, SL.IndexST.GetUpperBound(0))
                    M = SL.IndexST(M)
                End If
            Else

            End If
            Return M
        End Function

        ''' <summary>
        ''' Fills Btemp with the layer sequence on a vertical line at X for stage MyN. LayerLines(0)
        ''' supplies the ground elevation and the first layer. Every other layer line crossing X
        ''' overlays its zones through InsertMultizone, and the final boundary list is copied into
        ''' Btemp.
        ''' </summary>
        Public Sub GenerateEquivalentBoringAtX(ByRef MyN As Integer, ByRef X As Double, ByRef DS As DesignSection, ByRef Btemp As Boring, ByRef MySoils() As Soil)
            'GENERAL IDEA:
            'scan linesY to find the lowest soil for the ith Z
            'number intersection
            'if equal 1 insert one zone
            'if > 1 insert multiple zone
            'if not insert leave EL as is

            Dim I, NLayerLines As Integer
            NLayerLines = DS.LayerLines.GetUpperBound(0)
            Dim CM As Integer = -1
            Dim N, IndexNew As Integer
            Dim ZL(0) As Double, LI(0) As Integer, Zint() As Double
            Dim OCR1(0) As Double
            I = 0
            ZL(I) = DS.LayerLines(I).Y_Surface(X)
            LI(I) = DS.LayerLines(I).ReturnMyIndex(DS.LayerLines(I), MyN)
            ' Only the top layer's OCR is floored at 1; lines inserted below pass their OCR
            ' through unchanged.
            OCR1(I) = Math.Max(DS.LayerLines(I).OCR, 1)

            CM = 0
            Dim Found As Boolean
            'now define the others
            For I = 1 To NLayerLines
                Found = Y_Line(DS.LayerLines(I), X, Zint)
                If Found = True Then
                    IndexNew = DS.LayerLines(I).ReturnMyIndex(DS.LayerLines(I), MyN)
                    InsertMultizone(ZL, LI, Zint, IndexNew, OCR1, DS.LayerLines(I).OCR)
                End If
            Next I
            N = ZL.GetUpperBound(0)
            N = N + 1
            ReDim Preserve Btemp.EL(N), Btemp.LayerName(N), Btemp.Layers(N), Btemp.Ko(N), Btemp.OCR(N)
            For I = 1 To N
                CM = I - 1
                Btemp.EL(I) = ZL(CM)
                Btemp.Layers(I) = LI(CM)
                Btemp.LayerName(I) = MySoils(LI(CM)).Name
                Btemp.Ko(I) = MySoils(LI(CM)).KoNC
                Btemp.OCR(I) = OCR1(CM)
            Next I
            Btemp.Nlayers = N
        End Sub

        ''' <summary>
        ''' Performs the same overlay as GenerateEquivalentBoringAtX, but labels each zone with its
        ''' layer-line number (0 for the top line) instead of a soil index. Only LIndex comes back;
        ''' ZL and OCR1 are discarded.
        ''' </summary>
        Public Sub GenerateEquivalentBoringLayerLineIndexesAtX(ByRef MyN As Integer, ByRef X As Double, ByRef DS As DesignSection, ByRef MySoils() As Soil, ByRef LIndex() As Integer)
            Dim I, NLayerLines As Integer
            NLayerLines = DS.LayerLines.GetUpperBound(0)
            Dim CM As Integer = -1
            Dim IndexNew As Integer
            Dim ZL(0) As Double
            ReDim LIndex(0)
            Dim Zint() As Double
            Dim OCR1(0) As Double
            I = 0
            ZL(I) = DS.LayerLines(I).Y_Surface(X)
            LIndex(I) = 0
            CM = 0
            Dim Found As Boolean
            'now define the others
            For I = 1 To NLayerLines
                Found = Y_Line(DS.LayerLines(I), X, Zint)
                If Found = True Then
                    IndexNew = I
                    InsertMultizone(ZL, LIndex, Zint, IndexNew, OCR1, 1)
                End If
            Next I
        End Sub

        ''' <summary>
        ''' Collects every elevation where the polyline S.PT crosses the vertical at X. Each segment
        ''' is tested on the half-open range [min X, max X), so a shared vertex counts once,
        ''' vertical segments never hit, and X equal to the line's largest X gives no hit. Zinter is
        ''' resized only on a hit, and callers ignore it when the result is False.
        ''' </summary>
        Public Function Y_Line(ByRef S As SurfaceLine, ByRef X As Double, ByRef Zinter() As Double) As Boolean
            Dim I As Integer
            Dim YES As Boolean
            YES = False
            Dim ZI, XX1, XX2 As Double
            Dim CountZ As Integer = -1
            For I = 0 To S.PT.GetUpperBound(0) - 1
                XX1 = Math.Min(S.PT(I).X, S.PT(I + 1).X)
                XX2 = Math.Max(S.PT(I).X, S.PT(I + 1).X)
                If XX1 <= X And X < XX2 Then
                    'Is In The Interval of the soil layer
                    CountZ = CountZ + 1
                    ' Resizing to index 0 on the first hit also drops entries left over from a
                    ' previous call.
                    ReDim Preserve Zinter(CountZ)
                    'Find Intesection Point with Surface
                    ZI = Find_VALinBetweenX(X, S.PT(I), S.PT(I + 1))
                    Zinter(CountZ) = ZI
                    YES = True
                End If
            Next I
            If YES = True Then
                ' The crossings are sorted so that InsertMultizone can take them in consecutive
                ' pairs as zone top and bottom.
                Array_Sort(Zinter, True)
            End If
            Return YES
        End Function

        ''' <summary>
        ''' Turns one line's crossings into zones of layer IndexNew1 in the EL/LI/OCR1 profile. Each
        ''' pair of crossings encloses a zone, and an unpaired last crossing opens a zone with no
        ''' bottom, so everything beneath it becomes that layer. Three crossings give one InsertZone
        ''' for crossings 0 and 1 plus a SetZoneBelowEL at crossing 2; two crossings give a single
        ''' InsertZone.
        ''' </summary>
        Public Sub InsertMultizone(ByRef EL() As Double, ByRef LI() As Integer, ByRef Zint() As Double, ByRef IndexNew1 As Integer, ByRef OCR1() As Double, ByRef OCRVal As Double)
            Dim MaxLayerLinesNew, I As Integer

            MaxLayerLinesNew = Zint.GetUpperBound(0)
            If MaxLayerLinesNew = 0 Then
                ' A single crossing opens the zone downward directly.
                SetZoneBelowEL(EL, LI, Zint(0), IndexNew1, OCRVal, OCR1)
                Exit Sub
            End If
            Dim NumberZones As Integer
            NumberZones = MaxLayerLinesNew / 2

            For I = 0 To MaxLayerLinesNew - 1 Step 2
                InsertZone(EL, LI, Zint(I), Zint(I + 1), IndexNew1, OCRVal, OCR1)
            Next I
            If IsEven(MaxLayerLinesNew) Then
                SetZoneBelowEL(EL, LI, Zint(MaxLayerLinesNew), IndexNew1, OCRVal, OCR1)
            End If
        End Sub

        ''' <summary>
        ''' Inserts a zone of layer IndexN1 between ZTOP and ZBOT. EL holds boundary elevations from
        ''' the top down, and LI(i) is the layer below EL(i). OCR1 is kept aligned with EL: new zone
        ''' entries take OCRval and the layer continuing below the zone keeps its own OCR.
        ''' </summary>
        Public Sub InsertZone(ByRef EL() As Double, ByRef LI() As Integer, ByRef ZTOP As Double, ByRef ZBOT As Double, ByRef IndexN1 As Integer, ByVal OCRval As Double, ByRef OCR1() As Double)
            Dim iTop, I, NP, iBottom, MyOldIndexInZone As Integer
            'where did we start
            MyOldIndexInZone = LI(0)
            Dim MyOldOCRInZone As Double = OCR1(0)
            NP = EL.GetUpperBound(0)
            iTop = -1
            ' The top is placed at the front, appended at the end, or inserted after the first
            ' EL(I) at or above it, and iTop records its slot. A top equal to an existing boundary
            ' goes after that boundary, or to the front when it equals EL(0).
            If ZTOP >= EL(0) Then
                iTop = 0
                Array_InsertPoint(EL, ZTOP, 0)
                Array_InsertPoint(LI, IndexN1, 0)
                Array_InsertPoint(OCR1, OCRval, 0)
            ElseIf ZTOP <= EL(NP) Then
                NP = NP + 1
                ReDim Preserve EL(NP), LI(NP), OCR1(NP)
                EL(NP) = ZTOP
                LI(NP) = IndexN1
                OCR1(NP) = OCRval
                iTop = NP
            Else

                For I = 0 To NP - 1
                    If EL(I) >= ZTOP And EL(I + 1) < ZTOP Then
                        Array_InsertPoint(EL, ZTOP, I + 1)
                        Array_InsertPoint(LI, IndexN1, I + 1)
                        Array_InsertPoint(OCR1, OCRval, I + 1)
                        iTop = I + 1
                        Exit For
                    End If
                Next I
            End If
            NP = EL.GetUpperBound(0)
            'now set bottom one
            If ZBOT >= EL(0) Then
                Array_InsertPoint(EL, ZBOT, 0)
                ' The bottom gets a -1 placeholder layer, which is always replaced below by the
                ' layer that resumes under the zone.
                Array_InsertPoint(LI, -1, 0)
                Array_InsertPoint(OCR1, OCRval, 0)
                iBottom = 0
            ElseIf ZBOT <= EL(NP) Then
                NP = NP + 1
                ReDim Preserve EL(NP), LI(NP), OCR1(NP)
                EL(NP) = ZBOT
                LI(NP) = -1
                OCR1(NP) = OCRval
                iBottom = NP
            Else

                For I = 0 To NP - 1
                    If EL(I) >= ZBOT And EL(I + 1) < ZBOT Then
                        Array_InsertPoint(EL, ZBOT, I + 1)
                        Array_InsertPoint(LI, -1, I + 1)
                        Array_InsertPoint(OCR1, OCRval, I + 1)
                        iBottom = I + 1
                        Exit For
                    End If
                Next I
            End If
            'special case: If we have inserted a zone inside an existing zone
            If iBottom - 1 = iTop Then
                LI(iBottom) = MyOldIndexInZone
                OCR1(iBottom) = MyOldOCRInZone

                If iTop > 0 Then
                    LI(iBottom) = LI(iTop - 1)
                    OCR1(iBottom) = OCR1(iTop - 1)
                End If

            Else
                'reset layer indexes
                I = iBottom - 1
                LI(iBottom) = LI(I)
                OCR1(iBottom) = OCR1(I)
            End If
            'now set inner layers to IndexN1
            For I = iTop + 1 To iBottom - 1
                LI(I) = IndexN1
                OCR1(I) = OCRval
            Next I
        End Sub

        ''' <summary>
        ''' Makes layer IndexN1 fill everything below Zbot: deeper boundaries are discarded and Zbot
        ''' becomes the last entry. At or above the top, the whole profile is replaced by one entry;
        ''' exactly on the last boundary, only its labels change.
        ''' </summary>
        Public Sub SetZoneBelowEL(ByRef EL() As Double, ByRef LI() As Integer, ByRef Zbot As Double, ByVal IndexN1 As Integer, ByVal OCRval As Double, ByRef OCR1() As Double)
            Dim M, L As Integer
            M = EL.GetUpperBound(0)

            If Zbot >= EL(0) Then
                ReDim EL(0), LI(0), OCR1(0)
                EL(0) = Zbot
                LI(0) = IndexN1
                OCR1(0) = OCRval
            ElseIf Zbot < EL(M) Then
                M = M + 1
                ReDim Preserve EL(M), LI(M), OCR1(M)
                EL(M) = Zbot
                LI(M) = IndexN1
                OCR1(M) = OCRval
            ElseIf Zbot = EL(M) Then
                EL(M) = Zbot
                LI(M) = IndexN1
                OCR1(M) = OCRval

            Else
                ' Searches upward for the slot where EL(L) <= Zbot < EL(L-1) and truncates there.
                ' With EL=[10,5,0], Zbot=7 stops at L=1 and leaves EL=[10,7], while Zbot=3 stops
                ' at L=2 and leaves EL=[10,5,3].
                For L = M To 1 Step -1

                    If EL(L) <= Zbot And EL(L - 1) > Zbot Then
                        ReDim Preserve EL(L), LI(L), OCR1(L)
                        EL(L) = Zbot
                        LI(L) = IndexN1
                        OCR1(L) = OCRval
                        Exit For
                    End If
                Next L

            End If
        End Sub

        ''' <summary>
        ''' Interpolates a property at (X,Z) for stage MyN. The profile at X starts at TopLine with
        ''' label -1, and each line in SL crossing X overlays zones labelled with its SL index. OCR1
        ''' is carried only because InsertMultizone needs it, and PropNo is not read.
        ''' </summary>
        Public Function ReturnPropertyAtXZ(ByRef MyN As Integer, ByRef X As Double, ByRef Z As Double, ByRef TopLine As SurfaceLine, ByRef TopVal As Double, ByRef SL() As SurfaceLine, ByRef PropNo As Integer) As Double
            Dim I, N As Integer
            N = SL.GetUpperBound(0)
            Dim CM As Integer = -1
            Dim IndexNew As Integer
            Dim ZL(0) As Double, LI(0) As Integer, Zint() As Double, PRL() As Double
            Dim OCR1(0) As Double
            I = 0
            ZL(I) = TopLine.Y_Surface(X)
            LI(I) = -1
            CM = 0
            Dim Found As Boolean
            'now define the others
            For I = 0 To N
                Found = Y_Line(SL(I), X, Zint)
                If Found = True Then
                    IndexNew = I
                    InsertMultizone(ZL, LI, Zint, IndexNew, OCR1, 1)
                End If
            Next I
            N = ZL.GetUpperBound(0)
            ReDim PRL(N)
            For I = 0 To N
                ' The starting label -1 can resume below inserted zones, and such parts take
                ' TopVal. All other boundaries take Property1 of their line, indexed by stage MyN.
                If LI(I) < 0 Then
                    PRL(I) = TopVal
                Else
                    PRL(I) = SL(LI(I)).Property1(MyN)
                End If
            Next I
            Dim PropVal As Double
            If Z >= ZL(0) Then
                PropVal = TopVal
            Else
                'we need to interpolate.
                Array.Reverse(PRL)
                Array.Reverse(ZL)
                Dim fails As Boolean
                fails = Find_VALatX(ZL, PRL, Z, PropVal, 0)
                ' When Find_VALatX returns False, the top value is used.
                If fails = False Then PropVal = TopVal
            End If
            Return PropVal
        End Function

        ''' <summary>
        ''' Builds the same profile as ReturnPropertyAtXZ, but its top is the water elevation from
        ''' Water_EL with value 0. Zones above any SL line therefore carry zero, and lines in SL
        ''' supply the values at their boundaries.
        ''' </summary>
        Public Function ReturnWaterUAtXZ(ByRef MyN As Integer, ByRef X As Double, ByRef Z As Double, ByRef DS As DesignSection, ByRef SL() As SurfaceLine, ByRef PropNo As Integer) As Double
            Dim I, N As Integer
            Dim TopVal As Double = 0
            N = SL.GetUpperBound(0)
            Dim CM As Integer = -1
            Dim IndexNew As Integer
            Dim ZL(0) As Double, LI(0) As Integer, Zint() As Double, PRL() As Double
            Dim OCR1(0) As Double
            I = 0
            ZL(I) = Water_EL(MyN, X, DS, 0)
            LI(I) = -1
            CM = 0
            Dim Found As Boolean
            'now define the others
            For I = 0 To N
                Found = Y_Line(SL(I), X, Zint)
                If Found = True Then
                    IndexNew = I
                    InsertMultizone(ZL, LI, Zint, IndexNew, OCR1, 1)
                End If
            Next I
            N = ZL.GetUpperBound(0)

            ReDim PRL(N)
            For I = 0 To N
                If LI(I) < 0 Then
                    PRL(I) = TopVal
                Else
                    PRL(I) = SL(LI(I)).Property1(MyN)
                End If
            Next I
            Dim PropVal As Double
            If Z >= ZL(0) Then
                PropVal = TopVal
            Else
                'we need to interpolate.
                Array.Reverse(PRL)
                Array.Reverse(ZL)
                Dim fails As Boolean
                fails = Find_VALatX(ZL, PRL, Z, PropVal, 0)
                ' Below the deepest boundary, the value is extended hydrostatically as PRL(0) +
                ' depth * Water(0).g * ConvG. For example, a deepest boundary at 0 with value 20,
                ' Z=-2, g=10 and ConvG=1 gives 40.
                If fails = False And Z < ZL(0) Then
                    PropVal = PRL(0) + (ZL(0) - Z) * DS.Water(0).g * DS.ProjectInfo.ConvG
                End If
            End If
            Return PropVal
        End Function

        ''' <summary>
        ''' Writes the line as text fields split by DIVS and CRLF, in the order FromString reads
        ''' them. The order is name and point count, points, Index, UseAllStages with IndexST count
        ''' and entries, GeneralType, OCR when MyVER is 9.048 or more, then ParametersUsed with name
        ''' and value counts, the names and Property1-3 triples. Counts are upper bounds, with -1
        ''' for none. Blank MyName and PropertyNames are overwritten on the object itself.
        ''' </summary>
        Public Overloads Function ToString(ByRef DIVS As String, ByRef MyVER As Double)
            Dim S As String = ""
            Dim I, NP, CC As Integer
            ' A PT that is Nothing raises on GetUpperBound; this is caught and recorded as count
            ' -1.
            Try
                NP = PT.GetUpperBound(0)
            Catch
                NP = -1
            End Try
            If MyName = "" Then MyName = " "
            S = S & MyName & DIVS & CStr(NP) & vbCrLf
            If NP >= 0 Then


                For I = 0 To NP
                    S = S & CStr(PT(I).X) & DIVS & CStr(PT(I).Y) & vbCrLf
                Next I
            End If
            S = S & CStr(Index) & vbCrLf
            If IndexST Is Nothing Then
                NP = -1
            Else
                NP = IndexST.GetUpperBound(0)
            End If
            S = S & CStr(UseAllStages) & DIVS & CStr(NP) & vbCrLf
            If NP >= 0 Then


                For I = 0 To NP
                    S = S & CStr(IndexST(I)) & vbCrLf
                Next I
            End If
            S = S & CStr(GeneralType) & vbCrLf
            If MyVER >= 9.048 Then S = S & CStr(OCR) & vbCrLf
            NP = PropertyNames.GetUpperBound(0)
            If Property1 Is Nothing Then
                CC = -1
            Else
                CC = Property1.GetUpperBound(0)

            End If


            S = S & CStr(ParametersUsed) & DIVS & CStr(NP) & DIVS & CStr(CC) & vbCrLf

            If NP >= 0 Then


                For I = 0 To NP
                    If PropertyNames(I) = "" Then PropertyNames(I) = "Property " & CStr(I)
                    S = S & PropertyNames(I) & vbCrLf
                Next I
            End If
            If CC >= 0 Then
                For I = 0 To CC
                    ' Property2 and Property3 are indexed with Property1's bound, so they must be
                    ' at least as long.
                    S = S & CStr(Property1(I)) & DIVS & CStr(Property2(I)) & DIVS & CStr(Property3(I)) & vbCrLf
                Next I
            End If

            Return S
        End Function

        ''' <summary>
        ''' Parses one record written by ToString, starting at character N, and leaves N just past
        ''' it so the caller can read consecutive records from one string. Each step takes text up
        ''' to the next DIVS or CRLF and advances by its length plus 1 or 2. DIVS must therefore be
        ''' one character, and every field must be followed by its separator.
        ''' </summary>
        Public Function FromString(ByRef E As String, ByRef DIVS As String, ByRef N As Integer, ByRef MyVER As Double)
            Dim I, NP, IP, NCMAX As Integer
            Dim IX As Integer, MyString As String
            IX = E.IndexOf(DIVS, N)
            MyString = E.Substring(N, IX - N)
            MyName = MyString
            N = N + MyString.Length + 1
            IX = E.IndexOf(vbCrLf, N)
            MyString = E.Substring(N, IX - N)
            NP = CInt(MyString)

            N = N + MyString.Length + 2
            ' DetectPath is always reset, since the text carries none.
            DetectPath = New DetectionPath(0, 0, 0, 0)
            If NP >= 0 Then
                ReDim PT(NP)
                For I = 0 To NP


                    IX = E.IndexOf(DIVS, N)
                    MyString = E.Substring(N, IX - N)
                    PT(I).X = CDbl(MyString)
                    N = N + MyString.Length + 1
                    IX = E.IndexOf(vbCrLf, N)
                    MyString = E.Substring(N, IX - N)
                    PT(I).Y = CDbl(MyString)
                    N = N + MyString.Length + 2
                Next I
            Else

                Try
                    PT = Nothing
                Catch ex As Exception

                End Try

            End If
            ' At MyVER 8.17 or below, nothing after the points is read and the else branch sets
            ' defaults instead. OCR is read only from 9.048 upward; otherwise it is set to 1.
            If MyVER > 8.17 Then
                IX = E.IndexOf(vbCrLf, N)
                MyString = E.Substring(N, IX - N)
                ' String fields are assigned to numeric and Boolean members through Visual Basic's
                ' implicit conversions.
                Index = MyString
                N = N + MyString.Length + 2

                IX = E.IndexOf(DIVS, N)
                MyString = E.Substring(N, IX - N)
                UseAllStages = MyString
                N = N + MyString.Length + 1
                IX = E.IndexOf(vbCrLf, N)
                MyString = E.Substring(N, IX - N)
                IP = MyString
                N = N + MyString.Length + 2

                If IP >= 0 Then
                    ReDim IndexST(IP)
                    For I = 0 To IP


                        IX = E.IndexOf(vbCrLf, N)
                        MyString = E.Substring(N, IX - N)
                        IndexST(I) = MyString
                        N = N + MyString.Length + 2
                    Next I
                Else
                    IndexST = Nothing
                End If
                IX = E.IndexOf(vbCrLf, N)
                MyString = E.Substring(N, IX - N)
                GeneralType = MyString
                N = N + MyString.Length + 2
                If MyVER >= 9.048 Then
                    IX = E.IndexOf(vbCrLf, N)
                    MyString = E.Substring(N, IX - N)
                    OCR = CDbl(MyString)
                    N = N + MyString.Length + 2
                Else
                    OCR = 1
                End If
                IX = E.IndexOf(DIVS, N)
                MyString = E.Substring(N, IX - N)
                ParametersUsed = MyString
                N = N + MyString.Length + 1

                IX = E.IndexOf(DIVS, N)
                MyString = E.Substring(N, IX - N)
                IP = MyString
                N = N + MyString.Length + 1

                IX = E.IndexOf(vbCrLf, N)
                MyString = E.Substring(N, IX - N)
                NCMAX = MyString
                N = N + MyString.Length + 2
                ' PropertyNames is not resized here, so it must already hold IP+1 entries.
                If IP >= 0 Then
                    For I = 0 To IP

                        IX = E.IndexOf(vbCrLf, N)
                        MyString = E.Substring(N, IX - N)
                        PropertyNames(I) = MyString
                        N = N + MyString.Length + 2

                    Next I
                End If
                If NCMAX >= 0 Then

                    ReDim Property1(NCMAX), Property2(NCMAX), Property3(NCMAX)
                    For I = 0 To NCMAX
                        IX = E.IndexOf(DIVS, N)
                        MyString = E.Substring(N, IX - N)
                        Property1(I) = MyString
                        N = N + MyString.Length + 1

                        IX = E.IndexOf(DIVS, N)
                        MyString = E.Substring(N, IX - N)
                        Property2(I) = MyString
                        N = N + MyString.Length + 1
                        IX = E.IndexOf(vbCrLf, N)
                        MyString = E.Substring(N, IX - N)
                        Property3(I) = MyString
                        N = N + MyString.Length + 2
                    Next I
                Else
                    Property1 = Nothing
                    Property2 = Nothing
                    Property3 = Nothing
                End If
            Else
                Index = 0
                GeneralType = 0
                ' The defaults name exactly three properties, so PropertyNames must hold at least
                ' three entries. UseAllStages, IndexST and OCR are left unchanged on this path.
                For I = 0 To 2
                    PropertyNames(I) = "Property " & CStr(I)
                Next I
                Property1 = Nothing
                Property2 = Nothing
                Property3 = Nothing
            End If


        End Function


    End Class

End Module
