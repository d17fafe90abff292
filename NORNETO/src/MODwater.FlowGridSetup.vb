Imports System.Math
Imports System.Data.OleDb

Partial Module MODwater

#Region "GWT"

    ''' <summary>
    ''' Builds the node grid Pw for a stage: uniform columns from GRF.Xmin to the wall face and from
    ''' the back face to GRF.Xmax, rows from the highest surface point to the wall toe and from the
    ''' toe to GRF.Ymin. Nodes are then snapped to ground and water levels, given soil properties
    ''' and marked active. Returns the face columns in nxW1 and nxW2, the toe row in nyW and the
    ''' water-table row per column in Ny_A.
    ''' </summary>
    Public Sub Set_GroundWaterGrid(ByVal MyN As Integer,
                               ByRef MyW As Wall,
                               ByRef MyST As Stage,
                               ByRef Pw(,) As GroundWaterPoint,
                               ByRef GWT As GroundWater,
                               ByRef GRF As GraphSetting,
                               ByRef Ny_A() As Integer,
                               ByRef nxW1 As Integer,
                               ByRef nxW2 As Integer,
                               ByRef nyW As Integer,
                              ByRef MySoils() As Soil,
                              ByRef tempUserCode As General_SoilCode,
                              ByRef DS As DesignSection,
                              ByRef Windex As Integer,
                              ByVal MyB As Boring,
                              ByRef UseCustomLineMode As Boolean)

        'Questa subroutine definisce la griglia dei nodi di cui' piu' avanti si calcola il potenziale

        Dim nxW As Integer, nyW2 As Integer
        Dim i As Integer, j As Integer, l As Integer, L1 As Integer, L2 As Integer, jmin As Integer
        Dim xmin As Double, ymin As Double, dmin As Double, X0 As Double
        Dim Dnx As Double, Dny As Double, dx As Double, dy As Double, dxc As Double, dxe As Double
        Dim dbar As Double, Noffset As Double
        Dim hf As Double, Yw As Double, Yb As Double, y1 As Double, Y2 As Double, Ys As Double, Yt As Double, YL As Double
        Dim dy1 As Double, dy2 As Double, dW1 As Double, dW2 As Double
        Dim Yw1 As Double, Yw2 As Double
        Dim MaxDistanceTask As Double
        Dim SystemW As Double
        Dim myz As Soil
        Dim Yt1 As Double
        Dim Yc As Double


        ' And binds tighter than Or, so WallType 3 takes PileOffset even when UsePileOffset is
        ' False. Otherwise Noffset stays 0.
        If MyW.UsePileOffset And MyW.WallType = 0 Or MyW.WallType = 3 Then
            Noffset = MyW.PileOffset 'in metri
        End If

        '---------------------
        'Individuo nxW e dx
        '---------------------
        Dnx = 5 'nxW e' il numero di celle nella trave parete
        Dny = 5
        ' Any other Windex leaves Yt and Yb at 0, so dbar is 0 and the geometry of DS.MyWall(0) is
        ' used.
        If Windex = 0 Then
            Yt = DS.Stages(MyN).WallTopActive
            Yb = DS.Stages(MyN).WallBottomActive

        ElseIf Windex = 1 Then
            Yt = DS.StagesR(MyN).WallTopActive
            Yb = DS.StagesR(MyN).WallBottomActive
        End If

        dbar = Yt - Yb ' dbar e' la luce della trave parete 
        If dbar = 0 Then
            Yt = DS.MyWall(0).Top
            Yb = Yt - DS.MyWall(0).L
            dbar = DS.MyWall(0).L
        End If

        ' Spacing target is the smaller of 5 and one twentieth of the wall span; a 12 m wall gives
        ' 0.6.
        Dny = Min(Dny, dbar / 20)

        If (Dny = 0) Then Dny = 1
        Dnx = Dny

        ' Also caps the spacing at one fifth of the distance from the wall to the first left
        ' surface point, rounded to two decimals.
        dx = Round((MyW.X - MyST.SurfaceL(0).X) / 5, 2)
        Dnx = Min(Dnx, dx)
        Dny = Min(Dny, Dnx)

        ' Ymaxw is the highest of the wall top and every surface point on both sides; it sets the
        ' top row.
        Dim Ymaxw As Double = Yt
        For i = 0 To MyST.SurfaceL.GetUpperBound(0)
            Ymaxw = Max(MyST.SurfaceL(i).Y, Ymaxw)
        Next
        For i = 0 To MyST.SurfaceR.GetUpperBound(0)
            Ymaxw = Max(MyST.SurfaceR(i).Y, Ymaxw)
        Next
        '---------------------
        Dim ModDx As Integer = Int((MyW.X - GRF.Xmin) / (Dnx + 1))
        Dim dx1 As Double = (MyW.X - GRF.Xmin) / ModDx


        ' Same rule on the right, measured from the back face of the wall to GRF.Xmax.
        Dim ModSx As Integer = Int((GRF.Xmax - MyW.X - (MyW.W + Noffset)) / (Dnx + 1))
        Dim dx2 As Double = (GRF.Xmax - MyW.X - (MyW.W + Noffset)) / ModSx

        ' Columns 0 to ModDx lie left of the wall, ModDx + 1 to nxW right of its back face.
        nxW = ModDx + 1 + ModSx
        ' Example: Ymaxw = 2, wall top 0 and dbar = 12 span 14 m; with Dny = 0.6 this gives Int(14
        ' / 1.6) = 8 intervals of 1.75 m. Row nyW lies on the wall toe.
        nyW = Int((Ymaxw - (Yt - dbar)) / (Dny + 1)) 'numero di intervalli nella trave parete

        dy1 = (Ymaxw - (Yt - dbar)) / nyW
        ' Int truncates the height before the division, and CInt then rounds the quotient, halves
        ' to even. Example: 20.7 m with Dny = 0.6 gives 20 / 1.6 = 12.5, rounded to 12.
        nyW2 = CInt(Int(Yt - dbar - GRF.Ymin) / (Dny + 1))
        dy2 = (Yt - dbar - GRF.Ymin) / nyW2

        ' From here nyW2 is the index of the bottom row at GRF.Ymin: rows 0 to nyW lie above the
        ' toe, rows nyW + 1 to nyW2 below it.
        nyW2 = nyW + 1 + nyW2

        ' If the ReDim fails the error is shown and execution continues with Pw as it was.
        Try
            ReDim Pw(nxW, nyW2)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        ' Sized before surface points are inserted; resized again below once Pw may have gained
        ' columns.
        ReDim Preserve Ny_A(nxW)
        '----------------------------------------------
        'Individuo i nodi in ascissa a sinistra della parete
        '----------------------------------------------
        Pw(0, 0).X = GRF.Xmin
        Pw(0, 0).Y = Ymaxw
        For i = 0 To ModDx
            ' At i = ModDx this gives MyW.X, the wall face.
            X0 = Pw(0, 0).X + (MyW.X - GRF.Xmin) * i / ModDx
            Yw1 = Ymaxw - Yt + dbar

            For j = 0 To nyW
                Pw(i, j).X = X0
                Pw(i, j).Y = Ymaxw - Yw1 * j / nyW
            Next
            Yw1 = Yt - dbar - GRF.Ymin
            Yw2 = Yt - dbar
            For j = nyW + 1 To nyW2
                Pw(i, j).X = X0
                Pw(i, j).Y = Yw2 - Yw1 * (j - nyW) / (nyW2 - nyW)

            Next
        Next
        '----------------------------------------------
        'Individuo i nodi in ascissa a destra della parete
        '----------------------------------------------
        For i = ModDx + 1 To nxW
            X0 = MyW.X + (MyW.W + Noffset) + (GRF.Xmax - MyW.X - (MyW.W + Noffset)) * (i - ModDx - 1) / (nxW - ModDx - 1)
            Yw1 = Ymaxw - Yt + dbar

            For j = 0 To nyW
                Pw(i, j).X = X0
                Pw(i, j).Y = Ymaxw - Yw1 * j / nyW
            Next
            Yw1 = Yt - dbar - GRF.Ymin
            Yw2 = Yt - dbar
            For j = nyW + 1 To nyW2
                Pw(i, j).X = X0
                Pw(i, j).Y = Yw2 - Yw1 * (j - nyW) / (nyW2 - nyW)
            Next
        Next
        '---------
        'Eventuali superfici di stadio
        InsertPointsForStageSurface(Pw, MyST.SurfaceL, MODprojectInfo.GeneralInfo.UnitSystem)
        ' Pw is passed ByRef and may be resized by these calls, so nxW is read again from Pw
        ' before the next loops.
        InsertPointsForStageSurface(Pw, MyST.SurfaceR, MODprojectInfo.GeneralInfo.UnitSystem)

        If GWT.UseCustomSurface(MyN) Then
            InsertPointsForCustomWaterSurface(Pw, GWT.CustomSurface(MyN), DS, MyN)
        End If

        'Modifico le elevazioni di Pw per identificare 
        'l'andamento della superfice topografica
        nxW = Pw.GetUpperBound(0) 'Numero di celle nx in direzione X
        For i = 0 To nxW
            For j = 0 To nyW2 - 1
                Ys = Pw(i, j).Y
                ' From here Yt holds the lower node of each interval and no longer the wall top.
                Yt = Pw(i, j + 1).Y
                Yw = Y_Surface(MyN, Pw(i, j).X, MyST, MyW)
                ' Only the first interval containing the surface is adjusted, and its nearer node
                ' moves onto it; ties move the lower node. Example: nodes at 3.00 and 1.25 with
                ' ground at 2.60 give y1 = 0.40 and Y2 = 1.35, so the upper node moves to 2.60.
                If (Ys >= Yw And Yw >= Yt) Then
                    y1 = Ys - Yw
                    Y2 = Yw - Yt
                    If (y1 < Y2) Then
                        Pw(i, j).Y = Yw
                    Else
                        Pw(i, j + 1).Y = Yw
                    End If
                    Exit For
                End If
            Next
        Next
        ReDim Preserve Ny_A(nxW)

        For i = 0 To nxW
            For j = 0 To nyW2 - 1
                Ys = Pw(i, j).Y
                Yt = Pw(i, j + 1).Y
                Yw = Y_water(MyN, GWT, Pw(i, j).X, MyW.X)
                Yc = Yw
                ' The snapped elevation is capped at ground level, while H keeps the uncapped
                ' level in Yc, so a node on the surface can carry a head above it. Ny_A(i) records
                ' the row of that node; if no interval contains the level, Ny_A(i) keeps whatever
                ' value it already had.
                Yw = Min(Yw, Y_Surface(MyN, Pw(i, j).X, MyST, MyW))
                If (Ys >= Yw And Yw >= Yt) Then
                    y1 = Ys - Yw
                    Y2 = Yw - Yt

                    If (y1 < Y2) Then
                        Pw(i, j).Y = Yw
                        Pw(i, j).DefinedHead = True
                        Pw(i, j).H = Yc
                        Ny_A(i) = j
                    Else
                        Pw(i, j + 1).Y = Yw
                        Pw(i, j + 1).DefinedHead = True
                        Pw(i, j + 1).H = Yc
                        Ny_A(i) = j + 1
                    End If
                    Exit For
                End If
            Next
        Next

        'Cerco eventuali punti con lo stesso Y
        For i = 0 To nxW
            ' Only the two lowest nodes of each column are checked; when they coincide, the
            ' second-last moves to the midpoint of its neighbours so the base cell keeps a nonzero
            ' height.
            If (Pw(i, nyW2).Y = Pw(i, nyW2 - 1).Y) Then
                Pw(i, nyW2 - 1).Y = 0.5 * (Pw(i, nyW2).Y + Pw(i, nyW2 - 2).Y)
            End If
        Next


        ' The DesignSection setting selects the branch, not the UseCustomLineMode argument. Nodes
        ' above ground keep their kx, ky and nPoisson; Kz goes into ky because Y is the vertical
        ' axis.
        If Not DS.UseCustomLineMode Then
            '------------------
            'Individuo le elevazioni per i terreni (NORMALE)
            'e per le condizioni in situ
            '------------------
            For i = 0 To nxW
                For j = 0 To nyW2
                    Yw = Y_Surface(MyN, Pw(i, j).X, MyST, MyW)
                    If (Pw(i, j).Y <= Yw) Then
                        myz = SoilAt_XYZ(MyN, Pw(i, j).X, Pw(i, j).Y, MyST, MyB, MyW, MySoils, tempUserCode, False, DS, False, False, False)
                        Pw(i, j).kx = myz.Kx
                        Pw(i, j).ky = myz.Kz
                        Pw(i, j).nPoisson = myz.v
                    End If
                Next
            Next
            '------------------
        Else

            For i = 0 To nxW
                ' Runs once per column, before the soil lookups of that column.
                DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, Pw(i, 0).X, DS, MyB, MySoils)

                For j = 0 To nyW2
                    Yw = Y_Surface(MyN, Pw(i, j).X, MyST, MyW)
                    If (Pw(i, j).Y <= Yw) Then
                        myz = SoilAt_XYZ(MyN, Pw(i, j).X, Pw(i, j).Y, MyST, MyB, MyW, MySoils, tempUserCode, False, DS, False, False, False)
                        Pw(i, j).kx = myz.Kx
                        Pw(i, j).ky = myz.Kz
                        Pw(i, j).nPoisson = myz.v
                    End If
                Next
            Next


        End If

        'individui i centri dei piezometri 
        For i = 0 To nxW
            ' Nodes above the water-table row of each column are inactive; that row and all below
            ' are active.
            For j = 0 To nyW2
                If (j < Ny_A(i)) Then
                    Pw(i, j).IsActive = False
                Else
                    Pw(i, j).IsActive = True
                End If
            Next
        Next
        'effettuo il set, definisaco nxW1 e nxW2, nyW e nyW2

        If Pw(ModDx, 0).X <> MyW.X Then
            'lo deve trovare per forza. nxW e' definito all'inizio della routine.
            For i = 0 To Pw.GetUpperBound(0)
                If Pw(i, 0).X = MyW.X Then
                    ModDx = i
                    Exit For
                End If
            Next
        End If

        '-----------------
        ModSx = ModDx + 1
        ' nxW1 is the column on the wall face and nxW2 the next one, at the back face X + W +
        ' Noffset; no nodes lie inside the wall thickness.
        nxW1 = ModDx 'indice dei pozzi a sinistra 
        nxW2 = ModSx 'indice dei pozzi a destra 

    End Sub

    ''' <summary>
    ''' Sets boundary types and starting heads on the grid edges and, when LeftWallIsActiveB is
    ''' True, on the wall faces. h1 is the left level and h2 the excavation-side level; the higher
    ''' side gets fixed heads on its outer column.
    ''' </summary>
    Public Sub Set_DefaultFlowBoundaries(ByVal MyN As Integer,
                                         ByRef MyW As Wall,
                                         ByRef MyST As Stage,
                                         ByRef Pw(,) As GroundWaterPoint,
                                         ByRef GWT As GroundWater,
                                         ByVal nxW1 As Integer,
                                         ByVal nxW2 As Integer,
                                         ByVal nyW As Integer,
                                         ByRef LeftWallIsActiveB As Boolean)


        'questa routine definisce le condizioni al contorno sulla superficie dell'input e sulla superficie 
        'dell'output, identificata dall'eventuale diffusore


        Dim Xw1 As Double = MyW.X
        Dim nxW As Integer, nyw2 As Integer
        Dim i As Integer, j As Integer, j1 As Integer
        Dim h1 As Double, h2 As Double
        nxW = Pw.GetUpperBound(0)
        nyw2 = Pw.GetUpperBound(1)

        If Not GWT.UseCustomSurface(MyN) Then
            'First SURFACE (no custom surface)
            h1 = GWT.Z(MyN)
            h2 = GWT.Zexc(MyN)


            ' Wall-face rows 1 to nyW - 1 are closed to flow; H and Ho there are only starting
            ' values. Row 0 is not changed here.
            If LeftWallIsActiveB Then
                'Condizioni per i nodi situati sopra l'estradosso della parete: flusso visto che non agisce la pressione
                '- Flusso a sinistra del paramento esterno della parete
                For i = 1 To nyW - 1
                    'Monte 
                    Pw(nxW1, i).ClosedFlow = True
                    Pw(nxW1, i).DefinedHead = False
                    Pw(nxW1, i).H = h1
                    Pw(nxW1, i).Ho = h1
                    Set_StandardGWTboundary(Pw, nxW1, i, 4)
                    'Valle
                    Pw(nxW2, i).ClosedFlow = True
                    Pw(nxW2, i).DefinedHead = False
                    Pw(nxW2, i).H = h2
                    Pw(nxW2, i).Ho = h2
                    Set_StandardGWTboundary(Pw, nxW2, i, 2)
                Next
                'MONTE
                Pw(nxW1, nyW).ClosedFlow = True
                Pw(nxW1, nyW).DefinedHead = False
                Pw(nxW1, nyW).H = h1
                Pw(nxW1, nyW).Ho = h1
                ' After the loop above, i equals nyW whenever nyW is at least 1, so this call and
                ' the Valle block below address the wall-toe row, the same row as the MONTE
                ' assignments.
                Set_StandardGWTboundary(Pw, nxW1, i, 7)
                'Valle
                Pw(nxW2, i).ClosedFlow = True
                Pw(nxW2, i).DefinedHead = False
                Pw(nxW2, i).H = h2
                Pw(nxW2, i).Ho = h2
                Set_StandardGWTboundary(Pw, nxW2, i, 8)

            End If
            If h1 >= h2 Then
                'prima hp geometrica: h1>h2
                '**************
                'all'esterno della parete
                '**************

                For j = 0 To nyw2
                    'monte a monte della parete
                    Pw(0, j).DefinedHead = True 'carichi imposti in ascissa all'estrema sinistra
                    Pw(0, j).ClosedFlow = False 'andr altre caratt. ai nodi da determinare con la superficie...
                    Pw(0, j).Ho = h1
                    Pw(0, j).H = h1
                Next

                ' With ConstantHead the right column gets fixed h2 on rows 1 to nyw2 - 1 only; its
                ' corner rows keep their prior state.
                If Not GWT.ConstantHead(MyN) Then
                    'Valle
                    For i = 1 To nyw2 - 1
                        Pw(nxW, i).ClosedFlow = True 'porto sotto falda
                        Pw(nxW, i).DefinedHead = False
                        Pw(nxW, i).Ho = h2
                        Pw(nxW, i).H = h2
                        Set_StandardGWTboundary(Pw, nxW, i, 4)
                    Next
                    Pw(nxW, nyw2).ClosedFlow = True
                    Pw(nxW, nyw2).DefinedHead = False 'anche se a debole permeabilita'
                    Pw(nxW, nyw2).Ho = h2
                    Pw(nxW, nyw2).H = h2
                    Set_StandardGWTboundary(Pw, nxW, nyw2, 6)

                Else

                    For i = 1 To nyw2 - 1
                        Pw(nxW, i).ClosedFlow = False 'porto sotto falda
                        Pw(nxW, i).DefinedHead = True
                        Pw(nxW, i).Ho = h2
                        Pw(nxW, i).H = h2
                    Next

                End If
                'banca

                For i = 1 To nxW - 1
                    'banca di scavo a valle della paratia
                    Pw(i, nyw2).ClosedFlow = True
                    Pw(i, nyw2).DefinedHead = False
                    If Pw(i, nyw2).X > MyW.X Then
                        Pw(i, nyw2).Ho = h2
                        Pw(i, nyw2).H = h2
                    Else
                        Pw(i, nyw2).Ho = h1
                        Pw(i, nyw2).H = h1
                    End If

                    Set_StandardGWTboundary(Pw, i, nyw2, 1)
                Next

            Else
                'seconda hp geometrica: ub1<ub2
                If Not GWT.ConstantHead(MyN) Then
                    'prima hp geometrica: h1>h2
                    '**************
                    'all'esterno della parete
                    '**************

                    For j = 1 To nyw2 - 1
                        'monte a monte della parete
                        Pw(0, j).DefinedHead = False 'carichi imposti in ascissa all'estrema sinistra
                        Pw(0, j).ClosedFlow = True 'andr altre caratt. ai nodi da determinare con la superficie...
                        Pw(0, j).Ho = h1
                        Pw(0, j).H = h1

                        Set_StandardGWTboundary(Pw, 0, j, 2)
                    Next
                    Pw(0, nyw2).ClosedFlow = True 'andr altre caratt. ai nodi da determinare con la superficie...
                    Pw(0, nyw2).DefinedHead = False 'andr altre caratt. ai nodi da determinare con la superficie...
                    Pw(0, nyw2).Ho = h2
                    Pw(0, nyw2).H = h2


                    Set_StandardGWTboundary(Pw, 0, nyw2, 5)


                Else
                    For j = 1 To nyw2
                        'monte a monte della parete
                        Pw(0, j).DefinedHead = True 'carichi imposti in ascissa all'estrema sinistra
                        Pw(0, j).ClosedFlow = False 'andr altre caratt. ai nodi da determinare con la superficie...
                        Pw(0, j).Ho = h1
                        Pw(0, j).H = h1


                    Next

                End If
                'Valle
                For j = 0 To nyw2
                    Pw(nxW, j).ClosedFlow = False 'porto sotto falda
                    Pw(nxW, j).DefinedHead = True
                    Pw(nxW, j).Ho = h2
                    Pw(nxW, j).H = h2
                Next
                'banca di scavo a valle della paratia
                'banca

                For i = 1 To nxW - 1
                    Pw(i, nyw2).ClosedFlow = True
                    Pw(i, nyw2).DefinedHead = False

                    If Pw(i, nyw2).X > MyW.X Then
                        Pw(i, nyw2).Ho = h2
                        Pw(i, nyw2).H = h2
                    Else
                        Pw(i, nyw2).Ho = h1
                        Pw(i, nyw2).H = h1
                    End If
                    Set_StandardGWTboundary(Pw, i, nyw2, 1)
                Next
                ' A left-edge node whose elevation equals h1 exactly becomes a fixed-head node;
                ' ClosedFlow keeps the value set above.
                For j1 = 0 To nyw2
                    'monte a monte della parete
                    If Pw(0, j1).Y = h1 Then
                        Pw(0, j1).DefinedHead = True
                        Pw(0, j1).H = h1
                        Pw(0, j1).Ho = h1

                    End If
                Next
            End If

        Else


            ' These wall-face levels feed only the wall block below; h1 and h2 are read again at
            ' the grid edges afterwards.
            h1 = GWT.CustomSurface(MyN).Y_Surface(Pw(nxW1, 0).X)
            h2 = GWT.CustomSurface(MyN).Y_Surface(Pw(nxW2, 0).X)

            If LeftWallIsActiveB Then
                'Condizioni per i nodi situati sopra l'estradosso della parete: flusso visto che non agisce la pressione
                '- Flusso a sinistra ed a destra del paramento esterno della parete
                For i = 1 To nyW - 1
                    'MONTE
                    Pw(nxW1, i).ClosedFlow = True
                    Pw(nxW1, i).DefinedHead = False
                    Pw(nxW1, i).H = h1
                    Pw(nxW1, i).Ho = h1
                    Set_StandardGWTboundary(Pw, nxW1, i, 4)

                    'Valle
                    Pw(nxW2, i).ClosedFlow = True
                    Pw(nxW2, i).DefinedHead = False
                    Pw(nxW2, i).H = h2
                    Pw(nxW2, i).Ho = h2
                    Set_StandardGWTboundary(Pw, nxW2, i, 2)

                Next
                'MONTE
                Pw(nxW1, nyW).ClosedFlow = True
                Pw(nxW1, nyW).DefinedHead = False
                Pw(nxW1, nyW).H = h1
                Pw(nxW1, nyW).Ho = h1
                ' As above, i equals nyW here when nyW is at least 1, so the toe row of both faces
                ' is set.
                Set_StandardGWTboundary(Pw, nxW1, i, 7)
                'Valle
                Pw(nxW2, i).ClosedFlow = True
                Pw(nxW2, i).DefinedHead = False
                Pw(nxW2, i).H = h2
                Pw(nxW2, i).Ho = h2
                Set_StandardGWTboundary(Pw, nxW2, i, 8)

            End If

            'ora lo faccio sperimentare con h1 e h2 devono essere diversi 

            h1 = GWT.CustomSurface(MyN).Y_Surface(Pw(0, 0).X)
            h2 = GWT.CustomSurface(MyN).Y_Surface(Pw(nxW, 0).X)

            If h1 >= h2 Then
                'prima hp geometrica: h1>h2
                '**************
                'all'esterno della parete
                '**************

                For j = 0 To nyw2
                    'monte a monte della parete
                    Pw(0, j).DefinedHead = True 'carichi imposti in ascissa all'estrema sinistra
                    Pw(0, j).ClosedFlow = False 'andr altre caratt. ai nodi da determinare con la superficie...
                    Pw(0, j).Ho = h1
                    Pw(0, j).H = h1
                Next
                'Valle
                If Not GWT.ConstantHead(MyN) Then
                    For i = 1 To nyw2 - 1
                        Pw(nxW, i).ClosedFlow = True 'porto sotto falda
                        Pw(nxW, i).DefinedHead = False
                        Pw(nxW, i).Ho = h2
                        Pw(nxW, i).H = h2
                        Set_StandardGWTboundary(Pw, nxW, i, 4)
                    Next
                    Pw(nxW, nyw2).ClosedFlow = True
                    Pw(nxW, nyw2).DefinedHead = False 'anche se a debole permeabilita'
                    Pw(nxW, nyw2).Ho = h2
                    Pw(nxW, nyw2).H = h2
                    Set_StandardGWTboundary(Pw, nxW, nyw2, 6)
                Else
                    For i = 1 To nyw2
                        Pw(nxW, i).ClosedFlow = False 'porto sotto falda
                        Pw(nxW, i).DefinedHead = True
                        Pw(nxW, i).Ho = h2
                        Pw(nxW, i).H = h2
                    Next
                End If

                For i = 1 To nxW - 1
                    'banca di scavo a valle della paratia
                    Pw(i, nyw2).ClosedFlow = True
                    Pw(i, nyw2).DefinedHead = False
                    If Pw(i, nyw2).X > MyW.X Then
                        Pw(i, nyw2).Ho = h2
                        Pw(i, nyw2).H = h2
                    Else
                        Pw(i, nyw2).Ho = h1
                        Pw(i, nyw2).H = h1
                    End If
                    Set_StandardGWTboundary(Pw, i, nyw2, 1)

                Next

            Else
                'seconda hp geometrica: ub1<ub2
                If Not GWT.ConstantHead(MyN) Then
                    'prima hp geometrica: h1>h2
                    '**************
                    'all'esterno della parete
                    '**************

                    For j = 1 To nyw2 - 1
                        'monte a monte della parete
                        Pw(0, j).DefinedHead = False 'carichi imposti in ascissa all'estrema sinistra
                        Pw(0, j).ClosedFlow = True 'andr altre caratt. ai nodi da determinare con la superficie...
                        Pw(0, j).Ho = h1
                        Pw(0, j).H = h1

                        Set_StandardGWTboundary(Pw, 0, j, 2)
                    Next
                    Pw(0, nyw2).ClosedFlow = True 'andr altre caratt. ai nodi da determinare con la superficie...
                    Pw(0, nyw2).DefinedHead = False 'andr altre caratt. ai nodi da determinare con la superficie...
                    Pw(0, nyw2).Ho = h2
                    Pw(0, nyw2).H = h2


                    Set_StandardGWTboundary(Pw, 0, nyw2, 5)


                Else
                    For j = 1 To nyw2
                        'monte a monte della parete
                        Pw(0, j).DefinedHead = True 'carichi imposti in ascissa all'estrema sinistra
                        Pw(0, j).ClosedFlow = False 'andr altre caratt. ai nodi da determinare con la superficie...
                        Pw(0, j).Ho = h1
                        Pw(0, j).H = h1


                    Next

                End If
                For j = 0 To nyw2
                    'valle
                    Pw(nxW, j).ClosedFlow = False 'porto sotto falda
                    Pw(nxW, j).DefinedHead = True

                    Pw(nxW, j).Ho = h2
                    Pw(nxW, j).H = h2
                Next

                For i = 1 To nxW - 1
                    Pw(i, nyw2).ClosedFlow = True
                    Pw(i, nyw2).DefinedHead = False

                    If Pw(i, nyw2).X > MyW.X Then
                        Pw(i, nyw2).Ho = h2
                        Pw(i, nyw2).H = h2
                    Else
                        Pw(i, nyw2).Ho = h1
                        Pw(i, nyw2).H = h1
                    End If
                    Set_StandardGWTboundary(Pw, i, nyw2, 1)
                Next
                For j1 = 0 To nyw2
                    'monte a monte della parete
                    If Pw(0, j1).Y = h1 Then
                        Pw(0, j1).DefinedHead = True
                        Pw(0, j1).H = h1
                        Pw(0, j1).Ho = h1

                    End If
                Next
            End If


        End If


    End Sub

    ''' <summary>
    ''' Sets starting heads for interior nodes from the water-table row Ny_A (at least row 1) down
    ''' to row nyW2 - 1. Columns 0 and nxW and the bottom row are left as Set_DefaultFlowBoundaries
    ''' set them.
    ''' </summary>
    Public Sub Set_FullFlowNodes(ByVal MyN As Integer,
                                   ByRef MyW As Wall,
                                   ByRef Pw(,) As GroundWaterPoint,
                                   ByRef GWT As GroundWater,
                                   ByRef Ny_A() As Integer,
                                   ByVal nxW1 As Integer,
                                   ByVal nxW2 As Integer,
                                   ByVal nyW As Integer,
                                   ByRef LeftWallIsActiveB As Boolean)

        'questa routine definisce le condizioni al contorno totali sulle superfici delimitanti
        'il mezzo drenante nel caso di analisi in condizioni Geostatiche (GWT)


        Dim h1 As Double, h2 As Double
        Dim i As Integer, j As Integer
        Dim dh As Double, SystemW As Double

        If Not GWT.UseCustomSurface(MyN) Then
            'First: Head values
            h1 = GWT.Z(MyN)
            h2 = GWT.Zexc(MyN)
            Dim nxW As Integer = Pw.GetUpperBound(0)
            Dim nyW2 As Integer = Pw.GetUpperBound(1)
            '-----------------------
            'Parte esterna al setto
            '-----------------------
            '*****
            'Monte
            '******

            For i = 1 To nxW1 - 1
                'Input
                For j = Max(Ny_A(i), 1) To nyW2 - 1
                    Pw(i, j).H = h1
                    Pw(i, j).Ho = h1
                    Set_StandardGWTboundary(Pw, i, j, 0)
                Next
            Next
            '********************************************************
            'Second: Linear interpolation for nodes inside the setto
            '********************************************************
            If LeftWallIsActiveB Then
                '*******
                'central zone
                SystemW = h2 - h1
                ' Head varies linearly between the two face columns, which must differ in X.
                ' Example: h1 = 10, h2 = 4 and a 0.8 m gap give dh = -7.5 per m, so the left face
                ' gets 10 and the right face 4. With LeftWallIsActiveB only rows below the toe are
                ' set, as the face rows above it are closed boundaries from
                ' Set_DefaultFlowBoundaries.
                dh = SystemW / (Pw(nxW2, nyW).X - Pw(nxW1, nyW).X)
                For i = nxW1 To nxW2
                    '*********************************************               
                    'il potenziale di INPUT varia con l'ascissa
                    For j = nyW + 1 To nyW2 - 1
                        Pw(i, j).H = h1 + dh * (Pw(i, j).X - Pw(nxW1, nyW).X)
                        Pw(i, j).Ho = Pw(i, j).H

                        Set_StandardGWTboundary(Pw, i, j, 0)
                    Next
                Next
            Else
                '*******
                'central zone
                SystemW = h2 - h1

                dh = SystemW / (Pw(nxW2, nyW).X - Pw(nxW1, nyW).X)
                For i = nxW1 To nxW2
                    '*********************************************               
                    'il potenziale di INPUT varia con l'ascissa
                    For j = Max(Ny_A(i), 1) To nyW2 - 1

                        Pw(i, j).H = h1 + dh * (Pw(i, j).X - Pw(nxW1, nyW).X)
                        Pw(i, j).Ho = Pw(i, j).H
                        Set_StandardGWTboundary(Pw, i, j, 0)


                    Next
                Next

            End If
            '******
            'valle
            '******
            For i = nxW2 + 1 To nxW - 1
                'Output (valle)
                For j = Max(Ny_A(i), 1) To nyW2 - 1

                    Pw(i, j).H = h2
                    Pw(i, j).Ho = h2
                    Set_StandardGWTboundary(Pw, i, j, 0)
                Next
            Next
        Else
            'First: Head values
            h1 = GWT.Z(MyN)
            h2 = GWT.Zexc(MyN)
            Dim nxW As Integer = Pw.GetUpperBound(0)
            Dim nyW2 As Integer = Pw.GetUpperBound(1)
            '-----------------------
            'Parte esterna al setto
            '-----------------------
            '*****
            'Monte
            '******

            For i = 1 To nxW1 - 1
                'Input
                h1 = GWT.CustomSurface(MyN).Y_Surface(Pw(i, 0).X)
                For j = Max(Ny_A(i), 1) To nyW2 - 1
                    Pw(i, j).H = h1
                    Pw(i, j).Ho = h1
                    Set_StandardGWTboundary(Pw, i, j, 0)
                Next
            Next
            '********************************************************
            'Second: Linear interpolation for nodes inside the setto
            '********************************************************
            If LeftWallIsActiveB Then
                '*******
                'central zone
                h1 = GWT.CustomSurface(MyN).Y_Surface(Pw(nxW1, 0).X)
                h2 = GWT.CustomSurface(MyN).Y_Surface(Pw(nxW2, 0).X)
                SystemW = h2 - h1
                dh = SystemW / (Pw(nxW2, nyW).X - Pw(nxW1, nyW).X)
                For i = nxW1 To nxW2
                    '*********************************************               
                    'il potenziale di INPUT varia con l'ascissa
                    For j = nyW + 1 To nyW2 - 1
                        Pw(i, j).H = h1 + dh * (Pw(i, j).X - Pw(nxW1, nyW).X)
                        Pw(i, j).Ho = Pw(i, j).H
                        Set_StandardGWTboundary(Pw, i, j, 0)
                    Next
                Next
            Else
                '*******
                'central zone
                For i = nxW1 To nxW2
                    '*********************************************               
                    'il potenziale di INPUT varia con l'ascissa
                    h1 = GWT.CustomSurface(MyN).Y_Surface(Pw(i, 0).X)
                    For j = Max(Ny_A(i), 1) To nyW2 - 1
                        Pw(i, j).H = h1
                        Pw(i, j).Ho = Pw(i, j).H
                        Set_StandardGWTboundary(Pw, i, j, 0)
                    Next
                Next

            End If
            '******
            'valle
            '******
            For i = nxW2 + 1 To nxW - 1
                'Output (valle)
                h2 = GWT.CustomSurface(MyN).Y_Surface(Pw(i, 0).X)
                For j = Max(Ny_A(i), 1) To nyW2 - 1

                    Pw(i, j).H = h2
                    Pw(i, j).Ho = h2
                    Set_StandardGWTboundary(Pw, i, j, 0)
                Next
            Next
        End If
    End Sub

#End Region


End Module
