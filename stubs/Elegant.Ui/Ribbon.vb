' Stand-in for the Elegant UI library (Elegant.Ui), written from the program's calls: ribbon, tab pages, groups, button groups, separators.

Namespace Elegant.Ui

    ''' <summary>
    ''' Ribbon: a strip of tabs, one per RibbonTabPage among its controls (a hidden page has no tab), and
    ''' below it the current page. An ApplicationMenu among its controls is opened from a "File" button at the
    ''' left of the strip. Text is shown at the right of the strip.
    ''' </summary>
    Public Class Ribbon
        Inherits Control

        Private Const StripHeight As Integer = 24
        Private _current As RibbonTabPage
        Private _appMenu As ApplicationMenu
        Private _hotTab As Object

        Public Sub New()
            BackColor = Theme.Background
            Size = New Size(600, 140)
        End Sub

        Public Property CurrentTabPage As RibbonTabPage
            Get
                Return _current
            End Get
            Set(value As RibbonTabPage)
                _current = value
                UpdatePages()
            End Set
        End Property

        Private Function Pages() As List(Of RibbonTabPage)
            Dim list As New List(Of RibbonTabPage)
            For Each c As WF.Control In Controls
                Dim p As RibbonTabPage = TryCast(c, RibbonTabPage)
                If p IsNot Nothing Then list.Add(p)
            Next
            Return list
        End Function

        Private Sub UpdatePages()
            For Each p As RibbonTabPage In Pages()
                p.SetBounds(0, StripHeight, Width, Math.Max(0, Height - StripHeight))
                p.ApplyShown(p Is _current)
            Next
            Invalidate()
        End Sub

        Friend Sub PageVisibilityChanged(page As RibbonTabPage)
            If page Is _current AndAlso Not page.TabVisible Then
                _current = Pages().FirstOrDefault(Function(p) p.TabVisible)
            ElseIf _current Is Nothing AndAlso page.TabVisible Then
                _current = page
            End If
            UpdatePages()
        End Sub

        Protected Overrides Sub OnControlAdded(e As WF.ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim page As RibbonTabPage = TryCast(e.Control, RibbonTabPage)
            If page IsNot Nothing Then
                If _current Is Nothing AndAlso page.TabVisible Then _current = page
                UpdatePages()
            ElseIf TypeOf e.Control Is ApplicationMenu Then
                _appMenu = DirectCast(e.Control, ApplicationMenu)
                _appMenu.Owner = Me
                _appMenu.Visible = False
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnControlRemoved(e As WF.ControlEventArgs)
            MyBase.OnControlRemoved(e)
            If e.Control Is _current Then _current = Pages().FirstOrDefault(Function(p) p.TabVisible)
            If e.Control Is _appMenu Then _appMenu = Nothing
            UpdatePages()
        End Sub

        Protected Overrides Sub OnLayout(levent As WF.LayoutEventArgs)
            MyBase.OnLayout(levent)
            For Each p As RibbonTabPage In Pages()
                p.SetBounds(0, StripHeight, Width, Math.Max(0, Height - StripHeight))
            Next
        End Sub

        ''' <summary>Tab rectangles, the application button first (keyed by the menu).</summary>
        Private Function Tabs(g As Graphics) As List(Of KeyValuePair(Of Object, Rectangle))
            Dim list As New List(Of KeyValuePair(Of Object, Rectangle))
            Dim x As Integer = 2
            If _appMenu IsNot Nothing Then
                list.Add(New KeyValuePair(Of Object, Rectangle)(_appMenu, New Rectangle(x, 2, 54, StripHeight - 2)))
                x += 58
            End If
            For Each p As RibbonTabPage In Pages()
                If Not p.TabVisible Then Continue For
                Dim w As Integer = WF.TextRenderer.MeasureText(g, p.Text, Font).Width + 20
                list.Add(New KeyValuePair(Of Object, Rectangle)(p, New Rectangle(x, 2, w, StripHeight - 2)))
                x += w + 2
            Next
            Return list
        End Function

        Private Function HitTab(pt As Point) As Object
            Using g As Graphics = CreateGraphics()
                For Each kv In Tabs(g)
                    If kv.Value.Contains(pt) Then Return kv.Key
                Next
            End Using
            Return Nothing
        End Function

        Protected Overrides Sub OnMouseDown(e As WF.MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button <> WF.MouseButtons.Left Then Return
            Dim hit As Object = HitTab(e.Location)
            If hit Is Nothing Then Return
            If hit Is _appMenu Then
                _appMenu.ShowAt(Me, New Point(2, StripHeight))
            Else
                Dim p As RibbonTabPage = DirectCast(hit, RibbonTabPage)
                If p.Enabled Then CurrentTabPage = p
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(e As WF.MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim hit As Object = If(e.Y < StripHeight, HitTab(e.Location), Nothing)
            If hit IsNot _hotTab Then
                _hotTab = hit
                Invalidate(New Rectangle(0, 0, Width, StripHeight))
            End If
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            If _hotTab IsNot Nothing Then
                _hotTab = Nothing
                Invalidate(New Rectangle(0, 0, Width, StripHeight))
            End If
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As WF.PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            Using pen As New Pen(Theme.Border)
                g.DrawLine(pen, 0, StripHeight, Width, StripHeight)
                For Each kv In Tabs(g)
                    Dim r As Rectangle = kv.Value
                    If kv.Key Is _appMenu Then
                        Using b As New SolidBrush(Theme.Caption)
                            g.FillRectangle(b, r)
                        End Using
                        WF.TextRenderer.DrawText(g, "File", Font, r, Color.White,
                                                 WF.TextFormatFlags.HorizontalCenter Or WF.TextFormatFlags.VerticalCenter)
                        Continue For
                    End If
                    Dim p As RibbonTabPage = DirectCast(kv.Key, RibbonTabPage)
                    If p Is _current Then
                        Using b As New SolidBrush(Theme.BackgroundLight)
                            g.FillRectangle(b, r.X, r.Y, r.Width, r.Height + 1)
                        End Using
                        g.DrawLine(pen, r.Left, r.Bottom, r.Left, r.Top)
                        g.DrawLine(pen, r.Left, r.Top, r.Right, r.Top)
                        g.DrawLine(pen, r.Right, r.Top, r.Right, r.Bottom)
                    ElseIf kv.Key Is _hotTab Then
                        Using b As New SolidBrush(Theme.Hot)
                            g.FillRectangle(b, r)
                        End Using
                    End If
                    WF.TextRenderer.DrawText(g, p.Text, Font, r, If(p.Enabled, Theme.Caption, SystemColors.GrayText),
                                             WF.TextFormatFlags.HorizontalCenter Or WF.TextFormatFlags.VerticalCenter Or WF.TextFormatFlags.SingleLine)
                Next
            End Using
            If Not String.IsNullOrEmpty(Text) Then
                WF.TextRenderer.DrawText(g, Text, Font, New Rectangle(0, 0, Width - 6, StripHeight), Theme.Caption,
                                         WF.TextFormatFlags.Right Or WF.TextFormatFlags.VerticalCenter Or WF.TextFormatFlags.SingleLine)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' A ribbon page: shown while it is the ribbon's current page; its Visible says whether it has a tab.
    ''' Its groups are placed left to right in the order they were added, each with its own width and the page's height.
    ''' </summary>
    Public Class RibbonTabPage
        Inherits Control

        Private _tabVisible As Boolean = True

        Public Sub New()
            BackColor = Theme.BackgroundLight
        End Sub

        Friend ReadOnly Property TabVisible As Boolean
            Get
                Return _tabVisible
            End Get
        End Property

        Protected Overrides Sub SetVisibleCore(value As Boolean)
            _tabVisible = value
            Dim r As Ribbon = TryCast(Parent, Ribbon)
            If r Is Nothing Then
                MyBase.SetVisibleCore(value)
            Else
                r.PageVisibilityChanged(Me)
            End If
        End Sub

        Friend Sub ApplyShown(shown As Boolean)
            MyBase.SetVisibleCore(shown)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            If Parent IsNot Nothing Then Parent.Invalidate()
        End Sub

        Protected Overrides Sub OnEnabledChanged(e As EventArgs)
            MyBase.OnEnabledChanged(e)
            If Parent IsNot Nothing Then Parent.Invalidate()
        End Sub

        Protected Overrides Sub OnLayout(levent As WF.LayoutEventArgs)
            MyBase.OnLayout(levent)
            Dim groups As New List(Of RibbonGroup)
            For Each c As WF.Control In Controls
                Dim g As RibbonGroup = TryCast(c, RibbonGroup)
                If g IsNot Nothing Then groups.Add(g)
            Next
            Dim x As Integer = 3
            For Each g As RibbonGroup In groups
                If Not VisibleState.IsSet(g) Then Continue For
                g.SetBounds(x, 2, g.Width, Math.Max(0, ClientSize.Height - 4))
                x += g.Width + 3
            Next
        End Sub
    End Class

    ''' <summary>Captioned panel of commands (caption = Text, at the bottom).</summary>
    Public Class RibbonGroup
        Inherits Control

        Private Const CaptionHeight As Integer = 17

        Public Sub New()
            BackColor = Theme.BackgroundLight
            Padding = New WF.Padding(2, 2, 2, CaptionHeight)
            Size = New Size(120, 100)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As WF.PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            Dim cap As New Rectangle(1, Height - CaptionHeight, Width - 2, CaptionHeight - 1)
            Using b As New SolidBrush(Theme.Background)
                g.FillRectangle(b, cap)
            End Using
            WF.TextRenderer.DrawText(g, Text, Font, cap, If(Enabled, Theme.Caption, SystemColors.GrayText),
                                     WF.TextFormatFlags.HorizontalCenter Or WF.TextFormatFlags.VerticalCenter Or
                                     WF.TextFormatFlags.SingleLine Or WF.TextFormatFlags.EndEllipsis)
            Using p As New Pen(Theme.Border)
                g.DrawRectangle(p, 0, 0, Width - 1, Height - 1)
            End Using
        End Sub
    End Class

    ''' <summary>Buttons joined in a row: placed left to right in their order; the group fits them.</summary>
    Public Class ButtonGroup
        Inherits Control

        Private _arranging As Boolean

        Protected Overrides Sub OnLayout(levent As WF.LayoutEventArgs)
            MyBase.OnLayout(levent)
            If _arranging Then Return
            _arranging = True
            Try
                Dim x As Integer = 1
                Dim h As Integer = 0
                For Each c As WF.Control In Controls
                    If Not VisibleState.IsSet(c) Then Continue For
                    c.Location = New Point(x, 1)
                    x += c.Width
                    h = Math.Max(h, c.Height)
                Next
                If Controls.Count > 0 Then Size = New Size(x + 1, h + 2)
            Finally
                _arranging = False
            End Try
        End Sub

        Protected Overrides Sub OnPaint(e As WF.PaintEventArgs)
            MyBase.OnPaint(e)
            Using p As New Pen(Theme.Border)
                e.Graphics.DrawRectangle(p, 0, 0, Width - 1, Height - 1)
            End Using
        End Sub
    End Class

    ''' <summary>A line across (Horizontal) or down (Vertical) the middle of the control.</summary>
    Public Class Separator
        Inherits Control

        Private _orientation As SeparatorOrientation = SeparatorOrientation.Vertical

        Public Property Orientation As SeparatorOrientation
            Get
                Return _orientation
            End Get
            Set(value As SeparatorOrientation)
                _orientation = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As WF.PaintEventArgs)
            MyBase.OnPaint(e)
            Using p As New Pen(Theme.Border)
                If _orientation = SeparatorOrientation.Horizontal Then
                    e.Graphics.DrawLine(p, 0, Height \ 2, Width - 1, Height \ 2)
                Else
                    e.Graphics.DrawLine(p, Width \ 2, 0, Width \ 2, Height - 1)
                End If
            End Using
        End Sub
    End Class

End Namespace
