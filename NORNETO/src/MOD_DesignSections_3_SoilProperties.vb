' Two drawing-side helpers for a design section. The first reports, through ByRef arguments, the
' two section properties that apply to a wall's type, together with their text labels. The second
' writes per-layer earth-pressure coefficient labels and red warnings beside a wall on a Graphics
' surface. It first settles which side is driving, then has Determine_KpKaWallNotes fill per-layer
' note arrays, and finally adds a prefix to each note and draws it at its layer elevation. Nothing
' is drawn unless the graph's Y axis is reversed, but the brushes and pen are disposed in every
' case.
Imports System.Math

Partial Module MOD_DesignSections
    ''' <summary>
    ''' Returns the governing values in par1/par2 and their names in par1S/par2S. An exception
    ''' raised inside, for example by indexing Diaphragm(0), is caught without action, so the
    ''' outputs keep whatever had been assigned up to that point.
    ''' </summary>
    Public Sub Determine_CriticalWallparameters(ByRef W As Wall, ByRef par1 As Double, ByRef par2 As Double, ByRef par1S As String, ByRef par2S As String)

        Try

            ' Defaults are set before the Select, so any branch that assigns nothing, or assigns
            ' only par1, leaves -1 and "N/A" in the other outputs.
            par1S = "N/A"
            par2S = "N/A"

            par1 = -1
            par2 = -1

            Select Case W.WallType

                Case ModMain.PileContType.Diagram
                    'Berlin Wall
                    If W.UseReinforcement = False Then
                        par1 = W.Beam.Sxx
                        par1S = "Sxx"

                        par2 = W.Beam.A
                        par2S = "A"

                    Else
                        ' With plain concrete only the area is reported as par1, and par2 keeps
                        ' its -1/"N/A" default.
                        If W.UsePlainConcrete Then
                            par1 = W.Diaphragm(0).A
                            par1S = "A"
                        Else
                            ' Only the first AsTop entry of the first diaphragm section is used
                            ' here.
                            par1 = W.Diaphragm(0).AsTop(0)
                            par1S = "AsTop"

                            par2 = W.Diaphragm(0).A
                            par2S = "A"
                        End If


                    End If

                ' Sheet walls read Sxx and A from the Sheet object and ignore the reinforcement
                ' flags.
                Case ModMain.PileContType.Sheet
                    par1 = W.Sheet.Sxx
                    par1S = "Sxx"

                    par2 = W.Sheet.A
                    par2S = "A"
                Case ModMain.PileContType.SoldierDriven
                    'cervz
                    If W.UseReinforcement = False Then
                        par1 = W.Beam.Sxx
                        par1S = "Sxx"

                        par2 = W.Beam.A
                        par2S = "A"

                    Else
                        If W.UsePlainConcrete Then
                            par1 = W.Diaphragm(0).A
                            par1S = "A"
                        Else
                            par1 = W.Diaphragm(0).AsTop(0)
                            par1S = "AsTop"

                            par2 = W.Diaphragm(0).A
                            par2S = "A"
                        End If

                    End If
                Case ModMain.PileContType.SoldierVibro
                    'cervz
                    If W.UseReinforcement = False Then
                        par1 = W.Beam.Sxx
                        par1S = "Sxx"

                        par2 = W.Beam.A
                        par2S = "A"

                    Else
                        If W.UsePlainConcrete Then
                            par1 = W.Diaphragm(0).A
                            par1S = "A"
                        Else
                            par1 = W.Diaphragm(0).AsTop(0)
                            par1S = "AsTop"

                            par2 = W.Diaphragm(0).A
                            par2S = "A"
                        End If

                    End If

                Case ModMain.PileContType.Secant
                    ' Unlike the Diagram and soldier cases, Secant does not look at
                    ' UseReinforcement; only UsePlainConcrete chooses the branch.
                    If W.UsePlainConcrete Then
                        par1 = W.Diaphragm(0).A
                        par1S = "A"
                    Else
                        ' Top and bottom steel are summed, e.g. AsTop(0)=10 and AsBot(0)=12 give
                        ' par1=22, labelled "AsTop+AsBot".
                        par1 = W.Diaphragm(0).AsTop(0) + W.Diaphragm(0).AsBot(0)
                        par1S = "AsTop+AsBot"

                        par2 = W.Diaphragm(0).A
                        par2S = "A"
                    End If

                ' Tangent always takes the Beam section, whatever the reinforcement flags say.
                Case ModMain.PileContType.Tangent
                    'cervx
                    par1 = W.Beam.Sxx
                    par1S = "Sxx"

                    par2 = W.Beam.A
                    par2S = "A"
                ' No assignment for Sectional_ATRIUM, so all four outputs return their defaults.
                Case ModMain.PileContType.Sectional_ATRIUM
                    'Atrium Wall Perimeter Beams
                Case ModMain.PileContType.Combined_ATRIUM
                    'Atrium Wall Column
                    par1 = W.Diaphragm(0).AsTop(0) + W.Diaphragm(0).AsBot(0)
                    par1S = "AsTop+AsBot"

                    par2 = W.Diaphragm(0).A
                    par2S = "A"
            End Select


        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Text positions come from the wall's X and W and each boring layer elevation EL(j), scaled by
    ''' MyG. The note arrays are filled by Determine_KpKaWallNotes, and this routine then prefixes
    ''' and draws them.
    ''' </summary>
    Public Sub DrawSoilKp(ByRef MyN As Integer, ByRef g As Graphics, ByVal MyB As Boring, ByVal MyG As GraphSetting,
                      ByVal Xo As Double, ByVal Yo As Double, ByRef ST As Stage, ByRef MyWL As Wall, ByRef SL() As Soil,
                      ByRef DS As DesignSection, ByRef GWT As GroundWater, ByRef MyFontC As Font, ByRef Windex As Integer, ByRef STcode As Stage)

        Dim Ystart As Integer
        Dim Xstart As Integer
        Dim Xend As Integer
        Dim Yend As Integer
        Dim myPen As New Pen(Color.Black)
        myPen.Width = 1
        Dim XtextL As Integer
        Dim XtextR As Integer
        Dim Ytext As Integer
        Dim i As Integer
        Dim j As Integer
        Dim WaterThick As Double
        Dim numPoints As Integer
        Dim myBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim myBrushKA As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim myBrushKAW As New System.Drawing.SolidBrush(System.Drawing.Color.Red)
        Dim TextN As String
        Dim w As Integer

        Dim MyScaleX As Double = MyG.ScaleX                ' the scale factor from user units to screen pixels X
        Dim MyScaleY As Double = MyG.ScaleY                ' the scale factor from user units to screen pixels Y


        Dim Nlayers As Integer

        Nlayers = MyB.Nlayers

        Dim dN As Integer = 10
        Dim TextValueOffset As Integer


        ' A factor of 1 is passed to Determine_KpKaWallNotes as the critical overturning safety
        ' factor.
        Dim CRITICAL_FSoverturing As Double = 1

        Dim MyDS As Integer = 0
        ' The driving side is taken from the stage result only when the section and the stage are
        ' both calculated and the first stage uses springs; otherwise it is derived from the
        ' surface levels.
        If DS.IsCalculated And ST.IsCalculated And DS.Stages(0).UseSprings Then
            MyDS = ST.DR_Side
        Else
            ' Compares the last point of the left surface with the first point of the right
            ' surface. For example, a left Y of 10 against a right Y of 8 gives Drive, and equal
            ' levels fall through to DrivingSide.
            If ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y > ST.SurfaceR(0).Y Then
                MyDS = DriveRes.Drive
            ElseIf ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y < ST.SurfaceR(0).Y Then
                MyDS = DriveRes.Resist
            Else
                MyDS = DrivingSide(MyN, MyWL, ST, DS.Stages(MyN), DS.Water(Windex), Borings(DS.BoringIndex), DS.ProjectInfo.UnitSystem, Soils, SoilCodes(0), DS, Windex, DS.UseCustomLineMode)
            End If

            ' The user override is applied only on the non-calculated path and takes the geometric
            ' result as its input.
            If DS.UserDrivingSide Then
                MyDS = PARATIE_DrivingSide(Windex, DS, MyDS)
            End If
        End If


        Dim AsurCode As Object = "!!Abs(Asur)>= FR !"
        Dim PsurCode As Object = "!!Abs(Asur)>= FR !"
        Dim KpKaOk As Boolean
        ' These arrays are left unallocated here and are indexed j-1 for j up to Nlayers below, so
        ' Determine_KpKaWallNotes must supply at least Nlayers entries in each.
        Dim KpSurCHnote() As String
        Dim KpSurWHnote() As String
        Dim KaKp_tNoteSPRINGS_CH() As String
        Dim KaKp_tNoteSPRINGS_WH() As String
        Dim CheckKpFailNote() As Boolean
        Dim CheckKaFailNote() As Boolean

        If MyG.ReverseY = True Then

            ' The equivalent boring at the wall's X is generated before the notes are computed, so
            ' that Determine_KpKaWallNotes sees layers matching the custom lines.
            If DS.UseCustomLineMode Then
                If Not DS.LayerLines Is Nothing Then DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, MyWL.X, DS, MyB, SL)
            End If

            KpKaOk = Determine_KpKaWallNotes(MyN, ST, MyWL, SL, CRITICAL_FSoverturing, MyB, _
                                     KpSurWHnote, KaKp_tNoteSPRINGS_WH, KpSurCHnote, KaKp_tNoteSPRINGS_CH, DS, GWT, _
                                     CheckKpFailNote, CheckKaFailNote, DS.UseCustomLineMode, MyDS, STcode, Windex)


            Ystart = Yo + Math.Abs(MyG.Ymax - MyG.Ymin) * MyScaleY
            ' Left labels start 80 px left of the wall's left edge, and right labels start 20 px
            ' past its right edge. With Xo=0, Xmin=0, X=12, W=1 and ScaleX=10, this gives
            ' Xstart=40 and Xend=150.
            Xstart = Xo + (MyWL.X - MyG.Xmin) * MyScaleX - 80
            Xend = Xo + (MyWL.X + MyWL.W - MyG.Xmin) * MyScaleX + 20

            ' The side header is drawn at the top layer elevation EL(1), and only when that
            ' elevation lies inside Ymin..Ymax.
            j = 1
            If MyB.EL(j) < MyG.Ymin Or MyB.EL(j) > MyG.Ymax Then

            Else
                Dim DDSText, WWSText As String
                ' Left and right labels are opposites; when LangNumber is 1 they become
                ' Monte/Valle.
                If MyDS = DriveRes.Drive Then
                    DDSText = "Drive"
                    WWSText = "Resist"
                    If ModMain.LangNumber = 1 Then
                        DDSText = "Monte"
                        WWSText = "Valle"
                    End If
                ElseIf MyDS = DriveRes.Resist Then

                    DDSText = "Resist"
                    WWSText = "Drive"
                    If ModMain.LangNumber = 1 Then
                        DDSText = "Valle"
                        WWSText = "Monte"
                    End If

                ElseIf MyDS = DriveRes.UnDef Then
                    DDSText = "Not det."
                    WWSText = "Not det."
                End If

                If DS.UserDrivingSide Then
                    DDSText = DDSText + " User"
                    WWSText = WWSText + " User"
                End If

                ' Elevations map downward from Ymax, and the header sits 15 px above the layer
                ' line. For example, Yo=0, Ymax=0, EL=-2 and ScaleY=20 give 40-15=25. Each extra
                ' note line below moves the header up another 15 px.
                Ytext = Yo + (MyG.Ymax - MyB.EL(j)) * MyScaleY - 15

                ' Adds a note to both labels when slope-angle adjustment is switched off.
                If EnableSlopeAngleAdjust = False Then
                    Ytext = Ytext - 15
                    DDSText &= vbCrLf & "!alpha sur= 0deg!"
                    WWSText &= vbCrLf & "!alpha sur= 0deg!"
                End If


                ' Adds an earthquake note only when the stage uses EQ and EQ changes to Ka/Kp are
                ' disabled.
                If DS.Stages(MyN).EQ_Use Then
                    If EnableEqKpChanges = False Then
                        DDSText &= vbCrLf & "!Ka-Kp no EQK!"
                        WWSText &= vbCrLf & "!KaKp no EQK!"
                        Ytext = Ytext - 15
                    End If
                End If
                g.DrawString(DDSText, MyFontC, myBrushKA, Xstart, Ytext)
                g.DrawString(WWSText, MyFontC, myBrushKA, Xend, Ytext)

            End If


            Dim NTT As String
            ' When the notes succeed, the prefix side depends on MyDS. Any value not greater than
            ' DriveRes.UnDef puts Ka labels on the left and Kp labels on the right; larger values
            ' swap them.
            If KpKaOk Then
                Dim TopText As String
                Dim BotText As String
                Dim TopKaTextW As String
                Dim BotKpTextW As String
                If MyDS <= DriveRes.UnDef Then
                    TopText = "KaED= "
                    TopKaTextW = "KaEW= "
                    BotText = "KpED= "
                    BotKpTextW = "KpEW= "

                Else

                    TopText = "KpED= "
                    TopKaTextW = "KpEW= "
                    BotText = "KaED= "
                    BotKpTextW = "KaEW= "

                End If


                For j = 1 To Nlayers
                    NTT = ""
                    ' Layers whose top elevation is outside the visible Y range are skipped
                    ' entirely.
                    If MyB.EL(j) < MyG.Ymin Or MyB.EL(j) > MyG.Ymax Then

                    Else
                        ' The first row sits 2 px below the layer line, the W-note row 10 px
                        ' lower, and the warning row another 10 px lower.
                        Ytext = Yo + (MyG.Ymax - MyB.EL(j)) * MyScaleY + 2

                        ' If We are in the draw of the water side then  use Kp/Ka

                        KpSurCHnote(j - 1) = TopText & KpSurCHnote(j - 1)
                        ' The prefix is written back into the arrays, so the arrays hold labelled
                        ' strings after this call.
                        KaKp_tNoteSPRINGS_CH(j - 1) = BotText & KaKp_tNoteSPRINGS_CH(j - 1)

                        g.DrawString(KpSurCHnote(j - 1), MyFontC, myBrushKA, Xstart, Ytext)
                        g.DrawString(KaKp_tNoteSPRINGS_CH(j - 1), MyFontC, myBrushKA, Xend, Ytext)

                        Ytext = Ytext + 10
                        KpSurWHnote(j - 1) = TopKaTextW & KpSurWHnote(j - 1)
                        KaKp_tNoteSPRINGS_WH(j - 1) = BotKpTextW & KaKp_tNoteSPRINGS_WH(j - 1)

                        g.DrawString(KpSurWHnote(j - 1), MyFontC, myBrushKA, Xstart, Ytext)
                        g.DrawString(KaKp_tNoteSPRINGS_WH(j - 1), MyFontC, myBrushKA, Xend, Ytext)

                        ' Failure flags are drawn in red on the third row. The Kp-side flag sits
                        ' 20 px further left than the normal left text.
                        If MyDS <= DriveRes.UnDef Then
                            Ytext += 10
                            If CheckKpFailNote(j - 1) Then
                                g.DrawString(AsurCode, MyFontC, myBrushKAW, Xstart - 20, Ytext)
                            End If

                            If CheckKaFailNote(j - 1) Then
                                g.DrawString(PsurCode, MyFontC, myBrushKAW, Xend, Ytext)
                            End If


                        Else
                            Ytext += 10
                            If CheckKpFailNote(j - 1) Then
                                g.DrawString(AsurCode, MyFontC, myBrushKAW, Xstart - 20, Ytext)
                            End If

                            If CheckKaFailNote(j - 1) Then
                                g.DrawString(PsurCode, MyFontC, myBrushKAW, Xend, Ytext)
                            End If

                        End If

                    End If

                Next

            Else

                ' When the notes report failure, fixed labels are used: "KaH= " on the first row
                ' and "KpH= " on the second, on both sides.
                For j = 1 To Nlayers
                    NTT = ""
                    If MyB.EL(j) < MyG.Ymin Or MyB.EL(j) > MyG.Ymax Then

                    Else
                        Ytext = Yo + (MyG.Ymax - MyB.EL(j)) * MyScaleY + 2

                        ' With springs in the first stage, clay layers get "Cv" inserted, giving
                        ' "KaCvH= " and "KpCvH= ". The layer's soil is looked up in the global
                        ' Soils list, not in SL.
                        If DS.Stages(0).UseSprings Then
                            If Soils(MyB.Layers(j)).IsClay Then
                                NTT = "Cv"
                            End If
                        End If

                        KpSurCHnote(j - 1) = "Ka" & NTT & "H= " & KpSurCHnote(j - 1)
                        KaKp_tNoteSPRINGS_CH(j - 1) = "Ka" & NTT & "H= " & KaKp_tNoteSPRINGS_CH(j - 1)

                        g.DrawString(KpSurCHnote(j - 1), MyFontC, myBrushKA, Xstart, Ytext)
                        g.DrawString(KaKp_tNoteSPRINGS_CH(j - 1), MyFontC, myBrushKA, Xend, Ytext)

                        Ytext = Ytext + 10
                        KpSurWHnote(j - 1) = "Kp" & NTT & "H= " & KpSurWHnote(j - 1)
                        KaKp_tNoteSPRINGS_WH(j - 1) = "Kp" & NTT & "H= " & KaKp_tNoteSPRINGS_WH(j - 1)

                        g.DrawString(KpSurWHnote(j - 1), MyFontC, myBrushKA, Xstart, Ytext)
                        g.DrawString(KaKp_tNoteSPRINGS_WH(j - 1), MyFontC, myBrushKA, Xend, Ytext)

                        If MyDS <= DriveRes.UnDef Then
                            Ytext += 10
                            If CheckKpFailNote(j - 1) Then
                                g.DrawString(AsurCode, MyFontC, myBrushKAW, Xstart - 20, Ytext)
                            End If

                            If CheckKaFailNote(j - 1) Then
                                g.DrawString(PsurCode, MyFontC, myBrushKAW, Xend, Ytext)
                            End If


                        Else
                            Ytext += 10
                            If CheckKpFailNote(j - 1) Then
                                g.DrawString(AsurCode, MyFontC, myBrushKAW, Xstart - 20, Ytext)
                            End If

                            If CheckKaFailNote(j - 1) Then
                                g.DrawString(PsurCode, MyFontC, myBrushKAW, Xend, Ytext)
                            End If

                        End If

                    End If

                Next
            End If


        End If

        ' Disposal sits outside the ReverseY block, so it runs whether or not anything was drawn.
        myPen.Dispose()
        myBrush.Dispose()
        myBrushKA.Dispose()
        myBrushKAW.Dispose()

    End Sub


End Module
