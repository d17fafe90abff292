' Splits a surface surcharge between x1 and x2 into equal strips and returns the text of their
' strip commands. Each strip carries the mean of the linearly interpolated loads at its two edges,
' times MyLF. Offsets are taken from the wall when the span ends at or before it, otherwise from
' the stage's first right-surface point.
Option Strict Off
Option Explicit On

Partial Module MOD_PARATIE

    Public Function PAR_GenerateStripsBetweenTwoPoints(ByRef MyN As Integer, ByRef Wname As String, ByRef IsUphillB As Boolean, ByRef EL As Double, ByRef MyW As Wall, ByRef x1 As Double, ByRef x2 As Double, ByRef SV1 As Double, ByRef SV2 As Double, ByRef DXmin As Double, ByRef nDIV As Double, ByRef nMAx As Integer, ByRef MyLF As Double, ByRef ST As Stage) As String
        Dim sBuf As String
        Dim s As String
        Dim i, nStrips As Integer
        Dim n2p As Integer
        Dim num As Double
        Dim DX, n1p, Cforce, x3, slope As Double

        num = Math.Abs(x2 - x1)
        n2p = MyN + 1
        n1p = MyW.X

        'we have one single elements
        If num = 0 Then
        Else
            'we have more than one element
            nStrips = num / DXmin
            ' num / DXmin was rounded on assignment; the count is then capped at nMAx and raised
            ' to at least 1.
            nStrips = Math.Min(nStrips, nMAx)
            nStrips = Math.Max(nStrips, 1)
            'interpolate surcharge between SV1 and SV2
            slope = (SV2 - SV1) / (x2 - x1)
            ' A uniform load needs only one strip.
            If SV1 = SV2 Then nStrips = 1
            DX = num / nStrips
            Dim yd(0 To nStrips) As Double
            yd(0) = SV1 ' load value
            yd(nStrips) = SV2 ' load value
            sBuf += "* At step: " + CStr(n2p) + "surface between x1= " + CStr(Math.Round(x1, 3)) + " & x2= " + CStr(Math.Round(x2, 3)) + " divided into " + CStr(nStrips) + " elements" + vbNewLine
            sBuf += "*          with load at x1, sv1= " + CStr(Math.Round(SV1, 3)) + " " + GeneralInfo.UnitS + ", and sv2= " + CStr(Math.Round(SV2, 3)) + " " + GeneralInfo.UnitS + " times LF= " + CStr(MyLF) + vbNewLine
            'strips are not involving the wall
            If n1p >= x2 Then
                For i = 1 To nStrips
                    x3 = x1 + DX * (i)
                    yd(i) = yd(0) + slope * (x3 - x1)
                    ' Example: x1=0, x2=3, DXmin=1, SV1=10, SV2=40 gives edge loads 10, 20, 30,
                    ' 40, so the first strip carries 15 times MyLF.
                    Cforce = 0.5 * (yd(i) + yd(i - 1)) * MyLF
                    ' The offset runs from the wall to the strip's far edge.
                    sBuf += PAR_ADD_STRIP(Wname, n2p, n2p, n1p - x3, DX, Cforce, EL, 45)
                Next i
                'strips are involving the wall
            Else
                n1p = ST.SurfaceR(0).X
                For i = 0 To nStrips - 1
                    x3 = x1 + DX * (i + 1)
                    yd(i + 1) = yd(0) + slope * (x3 - x1)
                    Cforce = 0.5 * (yd(i + 1) + yd(i)) * MyLF
                    ' The offset is the strip's near edge minus the surface reference, clipped at
                    ' zero.
                    sBuf += PAR_ADD_STRIP(Wname, n2p, n2p, Math.Max(x3 - DX - n1p, 0), DX, Cforce, EL, 45)
                Next i
            End If
        End If
        ' A zero-width span leaves s unassigned, so the function returns Nothing.
        If sBuf <> "" Then s = sBuf

        PAR_GenerateStripsBetweenTwoPoints = s

    End Function

End Module
