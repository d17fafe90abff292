' Draws a wall's shear and bending-moment results onto a Graphics surface, together with the
' capacity lines that bound them. Each routine maps model coordinates to pixels the same way. The
' x position is Xo plus (MyWW.X - MyG.Xmin) times MyG.ScaleX, unless MyGS.CustomLocateZeroX
' substitutes MyGS.CustomLocation.X. The y position is Yo plus (MyG.Ymax - elevation) times
' MyG.ScaleY, so higher elevations sit higher on screen. Result curves are handed to
' MODgraphs.Draw_NewSinglePointGraph with the shared style entry DrawResultsSettings(9) for shear
' or (8) for moment, while capacity lines and minimum labels are drawn here directly. Module flags
' Show_MinMax, Show_CapacityV and Show_CapacityM decide how much of that overlay appears.
Option Strict Off
Option Explicit On

Imports NORNETO.DEEP
Imports DEEPEX.CBIOS4NET
Imports DEEPEX.PILE
Imports DEEPEX.UTILITY
Imports DeepExCloud
Imports DEEPLib.IFunctionSectionCapacity
Imports ZedGraph
Imports DEEPEX.SOIL
Imports DevExpress.XtraPrinting
Imports DEEPLib.INS
Imports DEEPLib.CIS
Imports DEEPLib.EC3
Imports DEEPEX.FORMULA
Imports DEEPEX.BEAM
Imports DEEPEX.OPTI_module1

Imports Microsoft.VisualBasic.FileIO
Imports DEEPEX.FRAME

Partial Module ModMain

    ''' <summary>
    ''' Draws the shear diagram for stage column MyN. When Show_CapacityV is set, it then adds the
    ''' left and right shear capacity lines, and with Show_MinMax it labels their smallest values.
    ''' Shear is plotted as a step curve: each node contributes two points at the same elevation,
    ''' one from VI and one from VJ.
    ''' </summary>
    Public Sub Draw_Shear(ByRef g As Graphics, MyN As Integer, ByRef MyWW As ModMain.Wall, MyG As MODgraphs.GraphSetting, SCLDraw As Double, Xo As Double, Yo As Double, _
        ByRef MyGS As MODgraphs.GraphSetting, ByRef MyFont As Font, ByRef MyST As Stage)


        Dim pn As New Pen(Color.DarkBlue)
        pn.Width = 2


        Dim Lim As Integer
        Dim IG As Integer
        Dim NewIG As Integer

        Dim br As New SolidBrush(Color.Black)
        Dim br2 As New SolidBrush(Color.Black)


        Dim ht3 As Single

        Dim X2 As Integer
        Dim X2n As Integer

        Dim X1 As Integer
        Dim X1n As Integer
        Dim X1m As Integer

        Dim Y0 As Integer
        Dim Y0b As Integer
        Dim M0max As Double
        Dim M0min As Double
        Dim ZeroX As Integer
        Dim ZeroY As Integer

        Dim Smax As Double
        Dim Smin As Double
        Dim Ymin As Integer
        Dim YMax As Integer

        Dim Xmin As Integer
        Dim Xmax As Integer
        Dim SCLDX As Double

        Dim ju As Integer
        Dim Y1 As Integer
        Dim X1c As Integer
        Dim Y1c As Integer
        Dim SS As Integer

        Dim sc As Double
        Dim sct As String

        'scaling 
        Dim scx2 As Double = MyG.ScaleX
        Dim scy2 As Double = MyG.ScaleY

        Dim MinLAB As Integer
        Dim MaxRAB As Integer
        Dim MinLV As Double
        Dim MinRV As Double
        Dim ValMinLstr As String
        Dim ShowMaxMinB As Boolean


        'max min
        Dim Thick As Double


        Dim SmaxR As Double
        Dim SminR As Double
        Dim FactMaxR As Integer
        Dim FactMinR As Integer
        Dim LVR As Integer
        Dim ValMaxRstr As String
        Dim Za As Single
        Dim LenVR As Single
        Dim SZ As Size


        Dim UnitString As String

        ShowMaxMinB = False


        Dim SCLTXT As Double

        Dim N As Integer
        Dim N2 As Integer

        Dim MyStages As Integer = 1


        ' Two slots per node. If U is the upper bound of MyWW.M's first dimension there are U+1
        ' nodes, so the last index is 2U+1. Example: U = 4 gives indices 0..9.
        N2 = (MyWW.M.GetUpperBound(0)) * 2 + 1

        Dim MyM(N2, 0) As Double
        Dim EL2(N2) As Double
        Dim VultL(N2, 0) As Double
        Dim VultR(N2, 0) As Double
        Dim DoNotUseBaseWall2(N2, 0) As Boolean

        UnitString = MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL

        ' Node N fills slots 2N and 2N+1 with VI and VJ at one elevation, so the graph shows a
        ' jump at each node rather than a slope. Capacities and exclusion flags are copied into
        ' both slots so they stay aligned with the shear values.
        For N = 0 To MyWW.M.GetUpperBound(0)

            IG = N * 2
            MyM(IG, 0) = MyWW.VI(N, MyN)
            MyM(IG + 1, 0) = MyWW.VJ(N, MyN)


            EL2(IG) = MyWW.EL(N)
            EL2(IG + 1) = MyWW.EL(N)

            VultL(IG, 0) = MyWW.VultL(N, MyN)
            VultL(IG + 1, 0) = VultL(IG, 0)

            VultR(IG, 0) = MyWW.VultR(N, MyN)
            VultR(IG + 1, 0) = VultR(IG, 0)

            DoNotUseBaseWall2(IG, 0) = MyWW.DoNotUseBaseWall(N, MyN)
            DoNotUseBaseWall2(IG + 1, 0) = MyWW.DoNotUseBaseWall(N, MyN)


        Next

        Dim UseSprings As Boolean = False
        If MyST.UseSprings = True Then
            UseSprings = True
        End If

        ' Plots the shear curve with style entry 9, passing the doubled capacity and exclusion
        ' arrays along with it.
        MODgraphs.Draw_NewSinglePointGraph(g, 0, MyM, EL2, MyWW.S, MyG, DrawResultsSettings(9), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, UnitString, DrawResultsSettings(9).CustomType, DrawResultsSettings(9).MyFillBrush, False, MyGS, MyStages, VultL, VultR, MyFont, UseSprings, DoNotUseBaseWall2)


        'draw max and min values 

        If Not Show_CapacityV Then
            ' Everything after this point is the capacity overlay, so it is skipped entirely when
            ' shear capacities are hidden.
            Exit Sub
        End If


        ' Finds the smallest right and left capacities and the node holding each. The strict
        ' comparison keeps the first node on ties. If no value is below the 1e9 start, the index
        ' stays 0 and the value stays 1e9.
        If Show_MinMax = True Then

            'calc max and min values 
            MinLV = 1000000000
            MinRV = 1000000000

            LVR = 0
            FactMaxR = 0

            For N = 0 To MyWW.Nd
                If MyWW.VultR(N, MyN) < MinRV Then
                    MinRV = MyWW.VultR(N, MyN)
                    FactMaxR = N
                End If

                If MyWW.VultL(N, MyN) < MinLV Then
                    MinLV = MyWW.VultL(N, MyN)
                    LVR = N
                End If
            Next

        End If




        pn.Color = Color.DarkRed

        ' Example: Yo = 50, MyG.Ymax = 10, Top = 4 and ScaleY = 20 give Y0 = 50 + 6*20 = 170.
        ' Under Option Strict Off, assigning the Double result to an Integer rounds it.
        Y0 = Yo + (MyG.Ymax - MyWW.Top) * scy2
        ZeroX = Xo + (MyWW.X - MyG.Xmin) * scx2

        If MyGS.CustomLocateZeroX = True Then
            ZeroX = MyGS.CustomLocation.X
        End If

        X2 = ZeroX

        X1 = X2
        X2 = X1 + MyWW.W * scx2

        X1m = X1 - MyWW.VultL(0, MyN) / MyWW.S * SCLDraw
        X1n = X1 + MyWW.VultR(0, MyN) / MyWW.S * SCLDraw

        Try

            ' Each pass draws one left and one right segment from the previous point to node N,
            ' then carries the end points forward as the next start. An exception ends the loop
            ' silently, keeping the segments already drawn.
            For N = 0 To MyWW.M.GetUpperBound(0)

                Y1 = Yo + (MyG.Ymax - MyWW.EL(N)) * scy2

                X1c = X1 - MyWW.VultL(N, MyN) / MyWW.S * SCLDraw
                X2n = X1 + MyWW.VultR(N, MyN) / MyWW.S * SCLDraw

                g.DrawLine(pn, X1m, Y0, X1c, Y1)
                g.DrawLine(pn, X1n, Y0, X2n, Y1)

                Y0 = Y1
                X1m = X1c
                X1n = X2n

            Next

        Catch ex As Exception

        End Try


        If Show_MinMax Then

            X1 = Xo + (MyWW.X - MyG.Xmin) * scx2
            If MyGS.CustomLocateZeroX = True Then
                X1 = MyGS.CustomLocation.X
            End If
            UnitString = MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL

            br.Color = Color.Red


            ' Labels are drawn only for positive minima; when Show_MinMax is off this whole block
            ' is skipped.
            If MinRV > 0 Then

                Y0b = Yo + (MyG.Ymax - MyWW.EL(FactMaxR)) * scy2
                ' At node 0 the extra 7 pixels cancel the 7-pixel lift applied at DrawString, so
                ' the label's top sits level with node 0 instead of above it.
                If FactMaxR = 0 Then
                    Y0b = Y0b + 7
                End If

                ' The double negation makes this X1 plus the scaled capacity, which is the right
                ' line's position; the text then starts 5 pixels further right.
                X1n = X1 - (-MinRV / MyWW.S * SCLDraw)

                g.DrawString(Math.Round(MinRV / MyWW.S, 1) & " " & UnitString, MyFont, br, X1n + 5, Y0b - 7)

            End If

            If MinLV > 0 Then

                Y0b = Yo + (MyG.Ymax - MyWW.EL(LVR)) * scy2
                If LVR = 0 Then
                    Y0b = Y0b + 7
                End If

                ValMinLstr = Math.Round(MinLV / MyWW.S, 1) & " " & UnitString

                ' The measured width, wrapped at 100 pixels, is subtracted so the label ends 5
                ' pixels left of the left capacity line instead of overlapping it.
                SZ = g.MeasureString(ValMinLstr, MyFont, 100).ToSize

                Thick = SZ.Width

                X1n = X1 - (MinLV / MyWW.S * SCLDraw) - Thick - 5
                g.DrawString(ValMinLstr, MyFont, br, X1n, Y0b - 7)

            End If

        End If


    End Sub

    ''' <summary>
    ''' Draws the shear envelope as two step curves over the same doubled elevations. The positive
    ''' envelope (VIenvP/VJenvP) is drawn first, then the negative one (VIenvN/VJenvN). This routine
    ''' adds no capacity lines or labels of its own.
    ''' </summary>
    Public Sub Draw_ShearEnvelope(ByRef g As Graphics, ByRef MyWW As ModMain.Wall, MyG As MODgraphs.GraphSetting, SCLDraw As Double, Xo As Double, Yo As Double, _
  ByRef MyGS As MODgraphs.GraphSetting, ByRef MyFont As Font, ByRef ShowMaxMinB As Boolean, ByRef MyST As Stage)

        Dim pn As New Pen(Color.DarkBlue)
        pn.Width = 2


        Dim Lim As Integer
        Dim N As Integer
        Dim N2 As Integer

        Dim br As New SolidBrush(Color.Black)
        Dim br2 As New SolidBrush(Color.Black)


        Dim Xa As Single

        Dim ht3 As Single

        'scaling 
        Dim scx2 As Double = MyG.ScaleX
        Dim scy2 As Double = MyG.ScaleY

        Dim UnitString As String
        Dim ZeroX As Integer

        Dim MinLV As Double
        Dim IG As Integer


        Dim ShowSprings As Boolean

        Dim BACKUPLINE As Boolean

        Dim MyStages As Integer = 1

        Try


            ' UseLine on the shared style is switched off for both curves. Its old value is
            ' restored after the Try block, so it comes back even when drawing throws.
            BACKUPLINE = DrawResultsSettings(9).UseLine
            DrawResultsSettings(9).UseLine = False

            ' The arrays are sized from MyWW.M, so the envelope arrays must not have more entries
            ' than M has rows. A longer envelope throws on the write, and the catch ends the
            ' drawing.
            N2 = (MyWW.M.GetUpperBound(0)) * 2 + 1

            Dim MyM(N2, 0) As Double
            Dim EL2(N2) As Double


            UnitString = MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL
            For N = 0 To MyWW.VJenvP.GetUpperBound(0)
                IG = N * 2
                MyM(IG, 0) = MyWW.VIenvP(N)
                MyM(IG + 1, 0) = MyWW.VJenvP(N)

                EL2(IG) = MyWW.EL(N)
                EL2(IG + 1) = MyWW.EL(N)
            Next

            ShowSprings = False

            If MyST.UseSprings Then
                ShowSprings = True
            End If


            ' CustomType is fixed at 1 here instead of the style's own setting. The wall's VultL
            ' and VultR arrays are passed directly.
            MODgraphs.Draw_NewSinglePointGraph(g, 0, MyM, EL2, MyWW.S, MyG, DrawResultsSettings(9), SCLDraw, MyWW.X, Xo, Yo, ShowMaxMinB, UnitString, 1, DrawResultsSettings(9).MyFillBrush, False, MyGS, MyStages, MyWW.VultL, MyWW.VultR, MyFont, ShowSprings)


            ' MyM is reused for the negative envelope, and EL2 keeps the elevations written by the
            ' first loop. The bound comes from VJenvP, so both envelopes are expected to have the
            ' same length.
            For N = 0 To MyWW.VJenvP.GetUpperBound(0)
                IG = N * 2
                MyM(IG, 0) = MyWW.VIenvN(N)
                MyM(IG + 1, 0) = MyWW.VJenvN(N)
            Next


            MODgraphs.Draw_NewSinglePointGraph(g, 0, MyM, EL2, MyWW.S, MyG, DrawResultsSettings(9), SCLDraw, MyWW.X, Xo, Yo, ShowMaxMinB, UnitString, 1, DrawResultsSettings(9).MyFillBrush, False, MyGS, MyStages, MyWW.VultL, MyWW.VultR, MyFont, ShowSprings)


        Catch ex As Exception

        End Try

        DrawResultsSettings(9).UseLine = BACKUPLINE


    End Sub

    ''' <summary>
    ''' Performs the same two-pass envelope drawing as Draw_ShearEnvelope, but from the global
    ''' envelope arrays. The springs flag comes from the first stage of the design section DS.
    ''' </summary>
    Public Sub Draw_ShearEnvelopeGlobal(ByRef g As Graphics, ByRef MyWW As ModMain.Wall, MyG As MODgraphs.GraphSetting, SCLDraw As Double, Xo As Double, Yo As Double, _
     ByRef MyGS As MODgraphs.GraphSetting, ByRef MyFont As Font, ByRef ShowMaxMinB As Boolean, ByRef DS As MOD_DesignSections.DesignSection)


        Dim pn As New Pen(Color.DarkBlue)
        pn.Width = 2


        Dim Lim As Integer
        Dim N As Integer
        Dim N2 As Integer

        Dim br As New SolidBrush(Color.Black)
        Dim br2 As New SolidBrush(Color.Black)


        Dim Xa As Single

        Dim ht3 As Single

        'scaling 
        Dim scx2 As Double = MyG.ScaleX
        Dim scy2 As Double = MyG.ScaleY

        Dim UnitString As String
        Dim ZeroX As Integer

        Dim MinLV As Double
        Dim IG As Integer


        Dim ShowSprings As Boolean

        Dim BACKUPLINE As Boolean

        Dim MyStages As Integer = 1

        Try


            BACKUPLINE = DrawResultsSettings(9).UseLine
            DrawResultsSettings(9).UseLine = False

            N2 = (MyWW.M.GetUpperBound(0)) * 2 + 1

            Dim MyM(N2, 0) As Double
            Dim EL2(N2) As Double


            UnitString = MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL

            ShowSprings = False

            ' Only DS.Stages(0) is read. An empty Stages array throws here, and the catch then
            ' skips all drawing.
            If DS.Stages(0).UseSprings Then
                ShowSprings = True
            End If

            For N = 0 To MyWW.VJenvGlobalP.GetUpperBound(0)
                IG = N * 2
                MyM(IG, 0) = MyWW.VIenvGlobalP(N)
                MyM(IG + 1, 0) = MyWW.VJenvGlobalP(N)

                EL2(IG) = MyWW.EL(N)
                EL2(IG + 1) = MyWW.EL(N)
            Next


            MODgraphs.Draw_NewSinglePointGraph(g, 0, MyM, EL2, MyWW.S, MyG, DrawResultsSettings(9), SCLDraw, MyWW.X, Xo, Yo, ShowMaxMinB, UnitString, 1, DrawResultsSettings(9).MyFillBrush, False, MyGS, MyStages, MyWW.VultL, MyWW.VultR, MyFont, ShowSprings)


            ' EL2 is filled only by the positive loop, so any slot that loop did not reach keeps
            ' elevation 0.
            For N = 0 To MyWW.VJenvGlobalN.GetUpperBound(0)
                IG = N * 2
                MyM(IG, 0) = MyWW.VIenvGlobalN(N)
                MyM(IG + 1, 0) = MyWW.VJenvGlobalN(N)
            Next


            MODgraphs.Draw_NewSinglePointGraph(g, 0, MyM, EL2, MyWW.S, MyG, DrawResultsSettings(9), SCLDraw, MyWW.X, Xo, Yo, ShowMaxMinB, UnitString, 1, DrawResultsSettings(9).MyFillBrush, False, MyGS, MyStages, MyWW.VultL, MyWW.VultR, MyFont, ShowSprings)


        Catch ex As Exception

        End Try

        DrawResultsSettings(9).UseLine = BACKUPLINE


    End Sub
    ''' <summary>
    ''' Draws nothing unless MyG.ReverseY is True. It then draws an optional utilisation colour
    ''' band, the moment curve for stage MyN and, for walls active at MyN with Show_CapacityM set,
    ''' the left and right moment capacity lines with labels at their minima.
    ''' </summary>
    Public Sub Draw_Moment(ByRef g As Graphics, MyN As Integer, ByRef MyWW As ModMain.Wall, MyG As MODgraphs.GraphSetting, SCLDraw As Double, Xo As Double, Yo As Double, _
        ByRef ShowStressC As Boolean, ByRef MyGS As MODgraphs.GraphSetting, ByRef MyFont As Font)

        Dim pn As New Pen(Color.Black)
        pn.Width = 2

        Dim Stage1 As Single
        Dim Stage2 As Single
        Dim Lim As Integer
        Dim N As Integer
        Dim br As New SolidBrush(Color.Black)
        Dim br2 As New SolidBrush(Color.Black)

        Dim Xa As Integer

        Dim Yo2 As Single
        Dim Y1 As Integer

        Dim X2 As Integer
        Dim X2o As Integer

        Dim X1 As Integer
        Dim X1o As Single

        Dim Y0 As Integer
        Dim M0max As Double
        Dim M0min As Double
        Dim ZeroX As Integer

        Dim Smax As Double
        Dim Smin As Double
        Dim Ymin As Single
        Dim YMax As Single

        Dim Xmin As Single
        Dim Xmax As Single
        Dim SCLDX As Double

        Dim ju As Integer

        Dim X2c As Integer
        Dim Y1c As Single
        Dim SS As Integer

        Dim sc As Double
        Dim sct As String

        Dim X1M As Integer
        Dim J As Integer

        Dim XC As Integer 'centre node
        Dim s1 As Integer
        Dim IS1 As Integer

        Dim XcL As Integer

        Dim XcR As Integer

        Dim XC1 As Integer


        'scaling 
        Dim scx2 As Double = MyG.ScaleX
        Dim scy2 As Double = MyG.ScaleY

        Dim MinLAB As Integer
        Dim MaxRAB As Integer
        Dim MinLV As Double
        Dim MinRV As Double
        Dim LVR As Integer
        Dim FactMaxR As Integer
        Dim ValMinLstr As String
        Dim ValMinRstr As String
        Dim ShowMaxMinB As Boolean


        'max min
        Dim Thick As Double


        Dim ValMaxLstr As String
        Dim Za As Integer
        Dim LenVR As Integer
        Dim SZ As Size


        Dim UnitString As String
        Dim brStress As New SolidBrush(Color.Blue)

        ShowMaxMinB = False

        Dim SCLTXT As Double
        Dim n2 As Integer

        Dim MyStages As Integer = 1

        If MyG.ReverseY Then

            ' Finds the largest and smallest moments and their nodes. Because both searches start
            ' from 0, only positive maxima and negative minima move the indices.
            If Show_MinMax Then

                Dim ValMaxL As Double = 0
                Dim ValMinL As Double = 0
                Dim ValMaxLFact As Integer = 0, ValMinLFact As Integer = 0

                For N = 0 To MyWW.M.GetUpperBound(0)
                    If MyWW.M(N, MyN) > ValMaxL Then
                        ValMaxL = MyWW.M(N, MyN)
                        ValMaxLFact = N
                    End If

                    If MyWW.M(N, MyN) < ValMinL Then
                        ValMinL = MyWW.M(N, MyN)
                        ValMinLFact = N
                    End If
                Next
            End If

            Dim fillpath As New System.Drawing.Drawing2D.GraphicsPath
            ' The colour band is one rectangle per interval between node N-1 and node N, filled
            ' according to node N's utilisation.
            If ShowStressC Then
                Y0 = Yo + (MyG.Ymax - MyWW.EL(0)) * scy2
                ZeroX = Xo + (MyWW.X - MyG.Xmin) * scx2
                X2 = ZeroX

                X1 = X2
                X2 = X1 + (MyWW.W) * scx2

                ' Width and height are clamped to at least 1 and 3 pixels, so thin walls and
                ' closely spaced nodes still show a band.
                ju = Math.Max((MyWW.W) * scx2, 1)

                For N = 1 To MyWW.Nd

                    Y1 = Yo + (MyG.Ymax - MyWW.EL(N)) * scy2

                    SS = Math.Max(Y1 - Y0, 3)


                    ' Excluded nodes draw no rectangle, but Y0 still advances below, so the next
                    ' band starts at this node.
                    If MyWW.DoNotUseBaseWall(N, MyN) Then


                    Else

                        Try

                            ' Zero or negative moments are divided by MultR, positive ones by
                            ' MultL. Example: M = -50 and MultR = 100 give a ratio of 0.5 for
                            ' interpolatedColor. Any exception in this step colours the band red
                            ' instead.
                            If (MyWW.M(N, MyN) <= 0) Then
                                SCLTXT = Math.Abs(MyWW.M(N, MyN) / MyWW.MultR(N, MyN))
                            Else
                                SCLTXT = Math.Abs(MyWW.M(N, MyN) / MyWW.MultL(N, MyN))
                            End If


                            brStress.Color = interpolatedColor(SCLTXT)

                        Catch ex As Exception
                            brStress.Color = Color.Red
                        End Try


                        g.FillRectangle(brStress, X1, Y0, ju, SS)

                    End If



                    Y0 = Y1

                Next


            End If


            UnitString = MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL

            ' Every moment is plotted with its sign reversed, using style entry 8 and
            ' moment-per-length units.
            Dim MyM(MyWW.M.GetUpperBound(0), 0) As Double

            For N = 0 To MyWW.M.GetUpperBound(0)
                MyM(N, 0) = -MyWW.M(N, MyN)
            Next
            MODgraphs.Draw_NewSinglePointGraph(g, 0, MyM, MyWW.EL, MyWW.S, MyG, DrawResultsSettings(8), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, UnitString, DrawResultsSettings(8).CustomType, DrawResultsSettings(8).MyFillBrush, False, MyGS _
                                  , MyStages, MyWW.MultL, MyWW.MultR, MyFont)

            'draw max and min values 

            Y0 = Yo + (MyG.Ymax - MyWW.Top) * scy2
            X1 = Xo + (MyWW.X - MyG.Xmin) * scx2

            Y1 = Yo + (MyG.Ymax - MyWW.L) * scy2

            LenVR = (MyWW.W) * scx2

            Za = (MyWW.L) * scy2

            LenVR = Math.Max(5, LenVR)

            ' An inactive wall at this stage, or hidden moment capacities, ends the routine after
            ' the band and curve, before any capacity line or label.
            If Not MyWW.IsActive(MyN) Then
                Exit Sub
            End If

            If Not Show_CapacityM Then
                Exit Sub
            End If


            ' This is the same minimum search as in Draw_Shear, run over MultR and MultL.
            If Show_MinMax = True Then

                'calc max and min values 
                MinLV = 1000000000
                MinRV = 1000000000

                LVR = 0
                FactMaxR = 0

                For N = 0 To MyWW.Nd
                    If MyWW.MultR(N, MyN) < MinRV Then
                        MinRV = MyWW.MultR(N, MyN)
                        FactMaxR = N
                    End If

                    If MyWW.MultL(N, MyN) < MinLV Then
                        MinLV = MyWW.MultL(N, MyN)
                        LVR = N
                    End If
                Next

            End If


            pn.Color = Color.Red

            X2o = Xo + (MyWW.X - MyG.Xmin) * scx2
            If MyGS.CustomLocateZeroX = True Then
                X2o = MyGS.CustomLocation.X
            End If
            Xa = X2o

            J = 0


            Try
                ' J becomes the first node whose elevation is at or below the wall top. If there
                ' is none, or the loop throws, J stays 0 and drawing starts from node 0.
                For N = 0 To MyWW.DoNotUseBaseWall.GetUpperBound(0)
                    If MyWW.EL(N) <= MyWW.Top Then
                        J = N
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try

            ' The first capacity segment starts at node J itself, so the first loop pass draws a
            ' zero-height segment.
            Y0 = Yo + (MyG.Ymax - MyWW.EL(J)) * scy2
            X1 = X2o - MyWW.MultL(J, MyN) / MyWW.S * SCLDraw
            X2 = X2o + MyWW.MultR(J, MyN) / MyWW.S * SCLDraw
            X1M = X1
            X2c = X2

            Try
                For N = J To MyWW.M.GetUpperBound(0)

                    Y1 = Yo + (MyG.Ymax - MyWW.EL(N)) * scy2


                    ' Excluded nodes draw nothing and leave X1M and X2c unchanged. The next drawn
                    ' segment therefore starts at the excluded node's elevation but at the last
                    ' drawn node's capacity offsets.
                    If MyWW.DoNotUseBaseWall(N, MyN) Then

                    Else


                        X1M = X2o - MyWW.MultL(N, MyN) / MyWW.S * SCLDraw
                        X2c = X2o + MyWW.MultR(N, MyN) / MyWW.S * SCLDraw

                        g.DrawLine(pn, X1, Y0, X1M, Y1)
                        g.DrawLine(pn, X2, Y0, X2c, Y1)
                    End If

                    Y0 = Y1
                    X1 = X1M
                    X2 = X2c

        Next
            Catch ex As Exception

            End Try

            If Show_MinMax Then

                X2 = Xo + (MyWW.X - MyG.Xmin) * scx2
                If MyGS.CustomLocateZeroX = True Then
                    X2 = MyGS.CustomLocation.X
                End If
                UnitString = MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL
                br.Color = Color.Red


                If MinRV > 0 Then

                    Y0 = Yo + (MyG.Ymax - MyWW.EL(FactMaxR)) * scy2
                    ' At node 0 the label is raised a further 5 pixels, the opposite of the
                    ' downward shift used for shear labels.
                    If FactMaxR = 0 Then
                        Y0 = Y0 - 5
                    End If

                    ' X2 minus the negated offset is the right capacity line's position; the label
                    ' starts 10 pixels to its right.
                    X1M = X2 - -MinRV / MyWW.S * SCLDraw

                    g.DrawString(Math.Round(MinRV / MyWW.S, 1) & " " & UnitString, MyFont, br, X1M + 10, Y0 - 7)

                End If

                If MinLV > 0 Then

                    Y0 = Yo + (MyG.Ymax - MyWW.EL(LVR)) * scy2
                    If LVR = 0 Then
                        Y0 = Y0 - 5
                    End If

                    ValMinLstr = Math.Round(MinLV / MyWW.S, 1) & " " & UnitString

                    SZ = g.MeasureString(ValMinLstr, MyFont, 100).ToSize

                    Thick = SZ.Width

                    ' The measured label width is subtracted so the text ends 5 pixels left of the
                    ' left capacity line.
                    X1M = X2 - MinLV / MyWW.S * SCLDraw - Thick - 5

                    g.DrawString(ValMinLstr, MyFont, br, X1M, Y0 - 7)

                End If

            End If

        End If

    End Sub

End Module
