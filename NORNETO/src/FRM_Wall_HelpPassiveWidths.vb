''' <summary>
''' Help window for the passive width of a wall pile (Spassive in the wall editor). A plan view of
''' three piles at spacing S is drawn, with the width the passive resistance acts on: a multiple
''' of the pile width D (or flange width Bf) that may not exceed the spacing S, as the wall editor's
''' Spassive menu sets it.
''' </summary>
Public Class FRM_Wall_HelpPassiveWidths

    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)

    End Sub

    ''' <summary>
    ''' Shows the help window modally; New returns when it is closed.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        ShowDialog()
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub PNL_Picture_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PNL_Picture.Resize
        PNL_Picture.Invalidate()
    End Sub

    ''' <summary>
    ''' Plan view: the excavation is below the piles, the retained soil above. Each pile is a square
    ''' of width D; the passive width is drawn centred on the middle pile as 2.5 D, and the spacing S
    ''' between pile centres.
    ''' </summary>
    Private Sub PNL_Picture_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PNL_Picture.Paint
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
        Dim W As Integer = PNL_Picture.ClientSize.Width
        Dim H As Integer = PNL_Picture.ClientSize.Height
        If W < 100 Or H < 100 Then Exit Sub

        Dim S As Single = W / 3.5F          ' spacing of pile centres in pixels
        Dim D As Single = S / 4.0F          ' pile width in pixels
        Dim Ywall As Single = H * 0.35F     ' pile centre line
        Dim X0 As Single = W / 2.0F         ' centre of the middle pile
        Dim myFont As New Font("Arial", 9)
        Dim myBrush As New SolidBrush(Color.FromArgb(21, 66, 139))
        Dim PilePen As New Pen(Color.Black, 1.5F)
        Dim DimPen As New Pen(Color.FromArgb(21, 66, 139), 1.0F)
        DimPen.StartCap = System.Drawing.Drawing2D.LineCap.ArrowAnchor
        DimPen.EndCap = System.Drawing.Drawing2D.LineCap.ArrowAnchor
        Dim PassPen As New Pen(Color.Red, 2.0F)
        PassPen.StartCap = System.Drawing.Drawing2D.LineCap.ArrowAnchor
        PassPen.EndCap = System.Drawing.Drawing2D.LineCap.ArrowAnchor

        ' Retained side and excavation side
        g.FillRectangle(New SolidBrush(Color.FromArgb(222, 200, 160)), 0, 0, W, Ywall)
        g.DrawString("Retained soil (active side)", myFont, myBrush, 5, 5)
        g.DrawString("Excavation side (passive side, below subgrade)", myFont, myBrush, 5, H - 20)

        ' Piles
        Dim i As Integer
        For i = -1 To 1
            Dim xc As Single = X0 + i * S
            g.FillRectangle(Brushes.Gray, xc - D / 2, Ywall - D / 2, D, D)
            g.DrawRectangle(PilePen, xc - D / 2, Ywall - D / 2, D, D)
        Next i

        ' Pile width D
        Dim yD As Single = Ywall - D / 2 - 12
        g.DrawLine(DimPen, X0 - D / 2, yD, X0 + D / 2, yD)
        g.DrawString("D (or Bf)", myFont, myBrush, X0 - D / 2, yD - 16)

        ' Spacing S between centres
        Dim yS As Single = Ywall + D / 2 + 18
        g.DrawLine(Pens.Gray, X0, Ywall, X0, yS + 4)
        g.DrawLine(Pens.Gray, X0 + S, Ywall, X0 + S, yS + 4)
        g.DrawLine(DimPen, X0, yS, X0 + S, yS)
        g.DrawString("S (pile spacing)", myFont, myBrush, X0 + S / 2 - 40, yS + 2)

        ' Passive width, e.g. 2.5 D, never more than S
        Dim Wp As Single = Math.Min(2.5F * D, S)
        Dim yP As Single = yS + 40
        g.DrawLine(Pens.Red, X0 - Wp / 2, Ywall + D / 2, X0 - Wp / 2, yP + 4)
        g.DrawLine(Pens.Red, X0 + Wp / 2, Ywall + D / 2, X0 + Wp / 2, yP + 4)
        g.DrawLine(PassPen, X0 - Wp / 2, yP, X0 + Wp / 2, yP)
        g.DrawString("Spassive = k D <= S", myFont, Brushes.Red, X0 - Wp / 2, yP + 4)

        myFont.Dispose()
        myBrush.Dispose()
        PilePen.Dispose()
        DimPen.Dispose()
        PassPen.Dispose()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub

End Class
