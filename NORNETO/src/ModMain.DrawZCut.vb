' Draws the stage's Zcut level as a dashed red horizontal line from the wall to the first
' right-side surface point, optionally labelled with its value.
Imports GRAPH
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports DEEPMAIN
Imports System.Math
Imports System.Drawing
Imports DEEPEX

Partial Module ModMain

    Sub Draw_Zcut(ByRef g As Graphics, ByRef MyWW As Wall, ByRef ST As Stage, ByRef MyG As GraphSetting,
                  ByVal Xo As Double, ByVal Yo As Double, ByRef ShowTransparentB As Boolean, ByRef TranLevel1 As Integer,
                  ByRef MyFont As Font, ByRef ShowTextB As Boolean)

        ' Nothing is drawn for wall type 7, or when the stage does not use Zcut.
        If MyWW.WallType = 7 Then Exit Sub
        If ST.Use_Zcut = False Then Exit Sub

        Dim MyP1 As New Pen(Color.Red, 2)
        MyP1.DashStyle = Drawing2D.DashStyle.DashDot  '<- Dash
        MyP1.DashOffset = 4

        '<- Transparency
        If ShowTransparentB = True Then MyP1.Color = Color.FromArgb(TranLevel1, CInt(MyP1.Color.R), CInt(MyP1.Color.G), CInt(MyP1.Color.B))


        ' World X becomes pixels as Xo + (X − Xmin)·ScaleX; e.g. Xo=10, X=5, Xmin=0, ScaleX=2
        ' gives 20.
        Dim X1 As Integer = Xo + (MyWW.X - MyG.Xmin) * MyG.ScaleX
        Dim X5 As Integer
        Dim Yw As Integer

        X5 = Xo + (ST.SurfaceR(0).X - MyG.Xmin) * MyG.ScaleX


        ' Measuring down from Ymax flips the axis, so a higher Zcut draws nearer the top.
        Yw = Yo + (MyG.Ymax - ST.Zcut) * MyG.ScaleY
        g.DrawLine(MyP1, X1, Yw, X5, Yw)
        MyP1.Dispose()
        '<- Draw the Zcut text here
        If ShowTextB = True Then
            Dim Mystyle As Brush = New SolidBrush(Color.Black)
            ' The label sits at the line's right end, 5 pixels above it, with Zcut rounded to two
            ' decimals.
            g.DrawString(" Zcut= " + CStr(Round(ST.Zcut, 2)) + MODprojectInfo.GeneralInfo.UnitL, MyFont, Mystyle, X5, Yw - 5)
            Mystyle.Dispose()
        End If
    End Sub

End Module
