' Renders a wall's moment envelopes and deflection diagrams onto a GDI+ Graphics surface. Wall
' elevations map to pixel rows through MyG.Ymax, ScaleY and Yo, while result magnitudes are scaled
' by SCLDraw. Draw_MomentEnvelope builds and paints its own closed paths; the other routines pass
' arrays to Draw_NewSinglePointGraph, Draw_NewSingleArrayGraph or a CustomGraph. They share the
' module-level DrawResultsSettings entries 7 and 9, which several routines switch off temporarily
' and restore from saved values, while Draw_Deflections sets entry 9's UseLine to True and leaves
' it so. Errors raised while drawing are discarded rather than reported to the caller.
Imports System.IO
Imports System.Math
Imports NORNETO.EXCELwriter
Imports System

Partial Module ModMain

    ''' <summary>
    ''' Draws the negative (MenvN) and positive (MenvP) moment envelopes as two closed polygons
    ''' hanging off a vertical axis at x = NB, then labels the extremes MmaxN and MmaxP. Every
    ''' moment is divided by MyWW.S before scaling, so plotted values and labels are per unit length
    ''' (UnitM/UnitL). Any exception inside the outer Try is swallowed, and because the failure
    ''' happens before painting, a bad index leaves both envelopes undrawn.
    ''' </summary>
    Public Function Draw_MomentEnvelope(ByRef g As System.Drawing.Graphics, _
                                    ByVal MyN As Integer, _
                                    ByRef MyWW As Wall, _
                                    ByVal MyG As MODgraphs.GraphSetting, _
                                    ByVal SCLDraw As Double, _
                                    ByVal Xo As Double, _
                                    ByVal Yo As Double, _
                                    ByVal doFILL As Boolean, _
                                    ByRef MyGS As MODgraphs.GraphSetting, _
                                    ByRef MyFont As System.Drawing.Font)
        '***********************************************************************************************************************
        'THIS SUB DRAWS MOMENT ENVELOPE
        '                       BASED ON SPECIFIED SCALE (SCLDraw: pixel to basic unit)
        Dim i As Integer
        Dim DrawP As New Pen(Color.DarkGreen)
        Dim DrawTraj As New Pen(Color.Black)
        DrawP.Width = 2
        Dim X1 As Integer
        Dim X2 As Integer
        Dim Y1 As Integer
        Dim Y2 As Integer
        Dim PUNTINI As Integer
        Dim DrawBrush As New SolidBrush(Color.LightGreen)
        Dim DrawBrushX As New SolidBrush(Color.FromArgb(120, 120, 255, 120))
        Dim DrawBrushFont As New SolidBrush(Color.Black)
        Dim Scl_X As Double = MyG.ScaleX
        Dim Scl_Y As Double = MyG.ScaleY
        Dim QUOTE As Integer
        Dim LARGHEZZA As Integer
        Dim ALTEZZA As Integer
        Dim AA As String
        Dim NB As Integer
        Dim NB2 As Integer
        Dim FORA As Double
        Dim FORA2 As Double

        'Local declaration  
        Dim Myp As Drawing.Drawing2D.GraphicsPath
        Dim MyP2 As Drawing.Drawing2D.GraphicsPath

        Dim mqlabsize As SizeF

        Myp = New Drawing.Drawing2D.GraphicsPath
        MyP2 = New Drawing.Drawing2D.GraphicsPath

        Try

            ' Pixel row of the wall top: elevations are measured downward from MyG.Ymax, so higher
            ' elevations give smaller y. Example: Yo = 5, Ymax = 10, Top = 8, Scl_Y = 20 gives 5 +
            ' 2 * 20 = 45, rounded into an Integer.
            PUNTINI = (Yo + (MyG.Ymax - MyWW.Top) * Scl_Y)
            ' The axis x is either derived from the wall position relative to MyG.Xmin or taken
            ' directly from the custom location in MyGS.
            If (Not MyGS.CustomLocateZeroX) Then
                NB = (Xo + (MyWW.X - MyG.Xmin) * Scl_X)
            Else
                NB = MyGS.CustomLocation.X
            End If
            NB2 = (Yo + (MyG.Ymax - MyWW.L) * Scl_Y)
            LARGHEZZA = (MyWW.W * Scl_X)
            ALTEZZA = (MyWW.L * Scl_Y)

            LARGHEZZA = System.Math.Max(5, LARGHEZZA)

            ' The path starts on the axis at the wall top, so its first segment runs from the axis
            ' out to the envelope value at EL(0).
            X1 = NB
            Y1 = PUNTINI

            ' The loop reads indices 0 to Nd inclusive, so EL and MenvN need at least Nd + 1
            ' entries.
            For i = 0 To MyWW.Nd
                Y2 = (Yo + (MyG.Ymax - MyWW.EL(i)) * Scl_Y)
                ' Moments are plotted leftward from the axis. Example: NB = 100, MenvN = 50, S =
                ' 2, SCLDraw = 0.4 gives X2 = 100 - 25 * 0.4 = 90.
                X2 = (NB - (MyWW.MenvN(i) / MyWW.S) * SCLDraw)
                Myp.AddLine(X1, Y1, X2, Y2)
                X1 = X2
                Y1 = Y2
            Next

            ' Returning horizontally to the axis and closing the figure back to the top point
            ' bounds the polygon by the axis, so FillPath shades only the area between the diagram
            ' and the axis.
            Myp.AddLine(X1, Y1, NB, Y1)
            Myp.CloseFigure()

            ' The second figure restarts from the same top point and the same NB, so both
            ' envelopes share one axis.
            PUNTINI = (Yo + (MyG.Ymax - MyWW.Top) * Scl_Y)
            NB2 = (Yo + (MyG.Ymax - MyWW.L) * Scl_Y)
            LARGHEZZA = (MyWW.W * Scl_X)
            ALTEZZA = (MyWW.L * Scl_Y)

            LARGHEZZA = System.Math.Max(5, LARGHEZZA)

            X1 = NB
            Y1 = PUNTINI

            For i = 0 To MyWW.Nd
                Y2 = (Yo + (MyG.Ymax - MyWW.EL(i)) * Scl_Y)
                ' Same left-of-axis mapping as the first loop, applied to the positive envelope
                ' MenvP.
                X2 = (NB - (MyWW.MenvP(i) / MyWW.S) * SCLDraw)
                MyP2.AddLine(X1, Y1, X2, Y2)
                X1 = X2
                Y1 = Y2
            Next

            MyP2.AddLine(X1, Y1, NB, Y1)

            MyP2.CloseFigure()

            ' The fill brush has alpha 120, so where the two envelopes overlap the shading stays
            ' translucent; without filling, both paths are outlined with the 2-pixel dark green
            ' pen.
            If doFILL Then
                ''You can automatically fill path with the following instruction
                g.FillPath(DrawBrushX, Myp)
                g.FillPath(DrawBrushX, MyP2)
            Else
                g.DrawPath(DrawP, Myp)
                g.DrawPath(DrawP, MyP2)
            End If


            'WRITE NUMBER
            AA = CStr(Round(MyWW.MmaxN / MyWW.S, 2))
            ' Example: MmaxN = 123.456 and S = 1 give the text "123.46" followed by UnitM, "/" and
            ' UnitL.
            AA = AA & MODprojectinfo.GeneralInfo.UnitM & "/" & MODprojectinfo.GeneralInfo.UnitL
            Try
                ' If measuring fails, a message box shows the error and mqlabsize stays
                ' zero-sized, so the label below is drawn without its width offset.
                mqlabsize = g.MeasureString(AA, MyFont)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try

            Y2 = (Yo + (MyG.Ymax - MyWW.EL(MyWW.iMaxN)) * Scl_Y)
            ' Subtracting the measured width right-aligns the label so it ends at NB + MmaxN / S *
            ' SCLDraw, on the row of elevation EL(iMaxN).
            X2 = (NB + (MyWW.MmaxN / MyWW.S) * SCLDraw - (mqlabsize.Width))
            g.DrawString(AA, MyFont, DrawBrushFont, X2, Y2)

            'WRITE NUMBER
            AA = CStr(Round(MyWW.MmaxP / MyWW.S, 2))
            AA = AA & MODprojectinfo.GeneralInfo.UnitM & "/" & MODprojectinfo.GeneralInfo.UnitL
            Y2 = (Yo + (MyG.Ymax - MyWW.EL(MyWW.iMaxP)) * Scl_Y)
            ' This label is left-aligned, starting 5 pixels to the right of NB + MmaxP / S *
            ' SCLDraw, on the row of EL(iMaxP).
            X2 = (NB + (MyWW.MmaxP / MyWW.S) * SCLDraw + 5)
            g.DrawString(AA, MyFont, DrawBrushFont, X2, Y2)

        Catch myerror As Exception

        End Try

        ' Because the Catch swallows exceptions, execution always reaches these Dispose calls,
        ' whether drawing succeeded or failed.
        DrawP.Dispose()
        DrawTraj.Dispose()
        DrawBrush.Dispose()
        DrawBrushX.Dispose()
        DrawBrushFont.Dispose()
        Myp.Dispose()
        MyP2.Dispose()

    End Function


    ''' <summary>
    ''' Plots the global positive and negative moment envelopes through Draw_NewSinglePointGraph
    ''' with DrawResultsSettings(7), keeping that entry's UseLine off only for the duration of the
    ''' call.
    ''' </summary>
    Public Function Draw_MomentEnvelopeGlobal(ByRef g As System.Drawing.Graphics, _
                                     ByVal MyN As Integer, _
                                     ByRef MyWW As Wall, _
                                     ByVal MyG As MODgraphs.GraphSetting, _
                                     ByVal SCLDraw As Double, _
                                     ByVal Xo As Double, _
                                     ByVal Yo As Double, _
                                     ByVal doFILL As Boolean, _
                                     ByRef MyGS As MODgraphs.GraphSetting, _
                                     ByRef MyFont As System.Drawing.Font)

        Dim i As Integer
        Dim counter As Integer = 1
        Dim myunit As String
        Dim UC As Boolean

        Try

            ' The caller's UseLine flag is saved here and restored after the Try, which is reached
            ' even when an error is swallowed.
            UC = DrawResultsSettings(7).UseLine
            DrawResultsSettings(7).UseLine = False

            myunit = MODprojectinfo.GeneralInfo.UnitM & "/" & MODprojectinfo.GeneralInfo.UnitL

            ' A single-column buffer sized from MenvPglobal; the same buffer is reused for both
            ' envelopes.
            Dim doubleqN(MyWW.MenvPglobal.GetUpperBound(0), 0) As Double

            ' This loop's bound comes from MyWW.M, so M must not have more entries than
            ' MenvPglobal, or the IndexOutOfRangeException ends both plots.
            For i = 0 To MyWW.M.GetUpperBound(0)
                ' Values are negated before plotting, e.g. a stored 30 is passed as -30.
                doubleqN(i, 0) = -MyWW.MenvPglobal(i)
            Next

            Draw_NewSinglePointGraph(g, 0, doubleqN, MyWW.EL, MyWW.S, MyG, DrawResultsSettings(7), SCLDraw, MyWW.X, Xo, Yo, True, myunit, _
                      counter, DrawResultsSettings(7).MyFillBrush, False, MyGS, 1, MyFont)

            ' MenvNglobal must not be longer than the buffer. If it is shorter, the trailing rows
            ' keep the negated positive-envelope values from the first pass.
            For i = 0 To MyWW.MenvNglobal.GetUpperBound(0)
                doubleqN(i, 0) = -MyWW.MenvNglobal(i)
            Next


            Draw_NewSinglePointGraph(g, 0, doubleqN, MyWW.EL, MyWW.S, MyG, DrawResultsSettings(7), SCLDraw, MyWW.X, Xo, Yo, True, myunit, _
                       counter, DrawResultsSettings(7).MyFillBrush, False, MyGS, 1, MyFont)


        Catch myerror As Exception

        End Try

        DrawResultsSettings(7).UseLine = UC

    End Function

    ''' <summary>
    ''' Plots the deflection history dx for index MyN, and first dxSlave when it exists, using
    ''' DrawResultsSettings(9) with UseLine forced to True. Decimal places are 4 for the US unit
    ''' system and 2 otherwise. Any runtime error jumps to LBLERR, where the pens and brushes are
    ''' disposed.
    ''' </summary>
    Public Sub Draw_Deflections(ByRef g As System.Drawing.Graphics, _
                                    ByVal MyN As Integer, _
                                    ByRef MyWW As Wall, _
                                    ByVal MyG As MODgraphs.GraphSetting, _
                                    ByVal SCLDraw As Double, _
                                    ByVal Xo As Double, _
                                    ByVal Yo As Double, _
                                    ByRef MyGS As MODgraphs.GraphSetting, _
                                    ByRef MyFont As System.Drawing.Font)
        ''***********************************************************************************************************************
        'THIS SUB DRAWS DEFLECTIONS ALONG STRUCTURE
        '                       BASED ON SPECIFIED SCALE (SCLDraw: pixel to basic unit)

        On Error GoTo LBLERR
        Dim DrawP As New Pen(Color.DarkGray)
        Dim DrawTraj As New Pen(Color.DarkGray)
        DrawP.Width = 3
        Dim DrawBSq As System.Drawing.Pen
        DrawBSq = New System.Drawing.Pen(System.Drawing.Color.Navy)
        DrawResultsSettings(9).UseLine = True

        Dim DrawBrush As New SolidBrush(Color.Black)
        Dim DrawBrushX As New SolidBrush(Color.Black)
        Dim Scl_X As Double = MyG.ScaleX
        Dim Scl_Y As Double = MyG.ScaleY


        Dim DecimalDIg As Integer = 2
        If MODprojectinfo.GeneralInfo.UnitSystem = mkSISMICAD.MAIN.UNIT_SYSTEM.US Then DecimalDIg = 4

        Dim myunit As String

        myunit = MODprojectinfo.GeneralInfo.UnitD

        ' The slave curve is drawn first, so the main dx curve paints over it; it takes its fill
        ' brush from setting 7 instead of 9.
        If MyWW.dxSlave IsNot Nothing Then
            Draw_NewSinglePointGraph(g, MyN, MyWW.dxSlave, MyWW.EL, 1.0, MyG, DrawResultsSettings(9), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, myunit, 2, DrawResultsSettings(7).MyFillBrush, False, MyGS, DecimalDIg, MyFont)
        End If

        Draw_NewSinglePointGraph(g, MyN, MyWW.dx, MyWW.EL, 1.0, MyG, DrawResultsSettings(9), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, myunit, 2, DrawResultsSettings(9).MyFillBrush, False, MyGS, DecimalDIg, MyFont)

' Reached both by falling through after normal drawing and by the error jump, so disposal runs in
' either case.
LBLERR:
        If DrawP IsNot Nothing Then DrawP.Dispose()
        If DrawTraj IsNot Nothing Then DrawTraj.Dispose()
        If DrawBSq IsNot Nothing Then DrawBSq.Dispose()
        If DrawBrush IsNot Nothing Then DrawBrush.Dispose()
        If DrawBrushX IsNot Nothing Then DrawBrushX.Dispose()


    End Sub

    ''' <summary>
    ''' Draws the negative and positive deflection envelopes DXenvN and DXenvP through
    ''' Draw_NewSingleArrayGraph. Setting 9's UseLine and ShowArrows are switched off for the
    ''' duration, and they are restored at LBLERR on both the normal and the error path.
    ''' </summary>
    Public Sub Draw_DeflectionsEnvelope(ByRef g As System.Drawing.Graphics, _
                                    ByVal MyN As Integer, _
                                    ByRef MyWW As Wall, _
                                    ByVal MyG As MODgraphs.GraphSetting, _
                                    ByVal SCLDraw As Double, _
                                    ByVal Xo As Double, _
                                    ByVal Yo As Double, _
                                    ByRef MyGS As MODgraphs.GraphSetting, _
                                    ByRef MyFont As System.Drawing.Font)
        ''***********************************************************************************************************************
        'THIS SUB DRAWS DEFLECTIONS ALONG STRUCTURE
        '                       BASED ON SPECIFIED SCALE (SCLDraw: pixel to basic unit)

        On Error GoTo LBLERR
        Dim DrawP As New Pen(Color.DarkGray)
        Dim DrawTraj As New Pen(Color.DarkGray)
        DrawP.Width = 3

        ' Saved before being overwritten, so the restore at LBLERR puts back the caller's values.
        Dim SHOWARROWS As Boolean = DrawResultsSettings(9).ShowArrows
        Dim UL As Boolean = DrawResultsSettings(9).UseLine

        DrawResultsSettings(9).UseLine = False
        DrawResultsSettings(9).ShowArrows = False


        Dim DrawBSq As System.Drawing.Pen
        DrawBSq = New System.Drawing.Pen(System.Drawing.Color.Navy)

        Dim DrawBrush As New SolidBrush(Color.Black)
        Dim DrawBrushX As New SolidBrush(Color.Black)
        Dim Scl_X As Double = MyG.ScaleX
        Dim Scl_Y As Double = MyG.ScaleY


        Dim DecimalDIg As Integer = 2
        If MODprojectinfo.GeneralInfo.UnitSystem = mkSISMICAD.MAIN.UNIT_SYSTEM.US Then DecimalDIg = 4


        Dim myunit As String

        myunit = MODprojectinfo.GeneralInfo.UnitD

        Draw_NewSingleArrayGraph(g, MyWW.DXenvN, MyWW.EL, 1.0, MyG, DrawResultsSettings(9), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, myunit, 2, DrawResultsSettings(9).MyFillBrush, False, MyGS, DecimalDIg, MyFont)


        Draw_NewSingleArrayGraph(g, MyWW.DXenvP, MyWW.EL, 1.0, MyG, DrawResultsSettings(9), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, myunit, 2, DrawResultsSettings(9).MyFillBrush, False, MyGS, DecimalDIg, MyFont)

LBLERR:

        ' These restores run whether the drawing completed or an error jumped here.
        DrawResultsSettings(9).UseLine = UL
        DrawResultsSettings(9).ShowArrows = SHOWARROWS


    End Sub

    ''' <summary>
    ''' Same flow as Draw_DeflectionsEnvelope but with the global envelope arrays DXenvNglobal and
    ''' DXenvPglobal.
    ''' </summary>
    Public Sub Draw_DeflectionsGlobal(ByRef g As System.Drawing.Graphics, _
                                 ByVal MyN As Integer, _
                                 ByRef MyWW As Wall, _
                                 ByVal MyG As MODgraphs.GraphSetting, _
                                 ByVal SCLDraw As Double, _
                                 ByVal Xo As Double, _
                                 ByVal Yo As Double, _
                                 ByRef MyGS As MODgraphs.GraphSetting, _
                                 ByRef MyFont As System.Drawing.Font)
        ''***********************************************************************************************************************
        'THIS SUB DRAWS DEFLECTIONS ALONG STRUCTURE
        '                       BASED ON SPECIFIED SCALE (SCLDraw: pixel to basic unit)

        On Error GoTo LBLERR
        Dim DrawP As New Pen(Color.DarkGray)
        Dim DrawTraj As New Pen(Color.DarkGray)
        DrawP.Width = 3

        Dim SHOWARROWS As Boolean = DrawResultsSettings(9).ShowArrows
        Dim UL As Boolean = DrawResultsSettings(9).UseLine

        DrawResultsSettings(9).UseLine = False
        DrawResultsSettings(9).ShowArrows = False


        Dim DrawBSq As System.Drawing.Pen
        DrawBSq = New System.Drawing.Pen(System.Drawing.Color.Navy)

        Dim DrawBrush As New SolidBrush(Color.Black)
        Dim DrawBrushX As New SolidBrush(Color.Black)
        Dim Scl_X As Double = MyG.ScaleX
        Dim Scl_Y As Double = MyG.ScaleY


        ' Fixed at 2 decimals here, unlike the other deflection routines, which switch to 4 for
        ' the US unit system.
        Dim DecimalDIg As Integer = 2

        Dim myunit As String

        myunit = MODprojectinfo.GeneralInfo.UnitD

        Draw_NewSingleArrayGraph(g, MyWW.DXenvNglobal, MyWW.EL, 1.0, MyG, DrawResultsSettings(9), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, myunit, 2, DrawResultsSettings(9).MyFillBrush, False, MyGS, DecimalDIg, MyFont)

        Draw_NewSingleArrayGraph(g, MyWW.DXenvPglobal, MyWW.EL, 1.0, MyG, DrawResultsSettings(9), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, myunit, 2, DrawResultsSettings(9).MyFillBrush, False, MyGS, DecimalDIg, MyFont)

LBLERR:
        DrawResultsSettings(9).UseLine = UL
        DrawResultsSettings(9).ShowArrows = SHOWARROWS

    End Sub

    ''' <summary>
    ''' Delegates to the first CustomGraph in CustomUserGraphs, passing the whole collection
    ''' together with MyN, DSindex and Windex. The routine returns at once when no collection
    ''' exists.
    ''' </summary>
    Public Sub Draw_UserDeflections(ByRef g As System.Drawing.Graphics, _
                                    ByVal MyN As Integer, _
                                    ByRef MyWW As Wall, _
                                    ByVal MyG As MODgraphs.GraphSetting, _
                                    ByVal SCLDraw As Double, _
                                    ByVal Xo As Double, _
                                    ByVal Yo As Double, _
                                    ByRef MyGS As MODgraphs.GraphSetting, _
                                    ByRef MyFont As System.Drawing.Font, _
                                    ByRef DSindex As Integer, ByRef Windex As Integer)

        If CustomUserGraphs Is Nothing Then Exit Sub

        Dim DecimalDIg As Integer = 2
        If MODprojectinfo.GeneralInfo.UnitSystem = mkSISMICAD.MAIN.UNIT_SYSTEM.US Then DecimalDIg = 4

        Dim DRAWCustom As CustomGraph
        DRAWCustom = CustomUserGraphs(0)

        DRAWCustom.DrawSelectedType(g, MyG, SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, MyGS, DecimalDIg, MyFont, CustomUserGraphs, MyN, DSindex, Windex, 0)

    End Sub

End Module
