' Stand-in for the Elegant UI library (Elegant.Ui), written from the program's calls: popup menus, application menu, recent documents.

Namespace Elegant.Ui

    ''' <summary>Controls of a popup menu, kept in its Controls in the same order.</summary>
    Public Class PopupItemCollection
        Inherits Collection(Of WF.Control)

        Private ReadOnly _owner As PopupMenu

        Friend Sub New(owner As PopupMenu)
            _owner = owner
        End Sub

        Public Sub AddRange(items As WF.Control())
            If items Is Nothing Then Return
            For Each c As WF.Control In items
                Add(c)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As WF.Control)
            MyBase.InsertItem(index, item)
            _owner.ItemAdded(item)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As WF.Control)
            _owner.ItemRemoved(Me(index))
            MyBase.SetItem(index, item)
            _owner.ItemAdded(item)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Dim c As WF.Control = Me(index)
            MyBase.RemoveItem(index)
            _owner.ItemRemoved(c)
        End Sub

        Protected Overrides Sub ClearItems()
            Dim old As New List(Of WF.Control)(Me)
            MyBase.ClearItems()
            For Each c As WF.Control In old
                _owner.ItemRemoved(c)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Menu of controls stacked top to bottom (each stretched to the widest), opened in a drop-down next to
    ''' the control that owns it (PlacementMode); a click on a Button or ToggleButton item closes it.
    ''' </summary>
    Public Class PopupMenu
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _items As PopupItemCollection
        Private _dropDown As WF.ToolStripDropDown
        Private _host As WF.ToolStripControlHost

        Public Sub New()
            _items = New PopupItemCollection(Me)
            BackColor = Theme.BackgroundLight
            Visible = False
        End Sub

        ''' <summary>The control that opens this menu (DropDown, SplitButton, Gallery, Ribbon).</summary>
        Friend Property Owner As WF.Control

        Public ReadOnly Property Items As PopupItemCollection
            Get
                Return _items
            End Get
        End Property

        Public Property PlacementMode As PopupPlacementMode = PopupPlacementMode.Bottom

        Friend Sub ItemAdded(c As WF.Control)
            If c Is Nothing Then Return
            Controls.Add(c)
            If TypeOf c Is Button OrElse TypeOf c Is ToggleButton Then AddHandler c.Click, AddressOf Item_Click
            If _dropDown IsNot Nothing AndAlso _dropDown.Visible Then Arrange()
        End Sub

        Friend Sub ItemRemoved(c As WF.Control)
            If c Is Nothing Then Return
            RemoveHandler c.Click, AddressOf Item_Click
            If c.Parent Is Me Then Controls.Remove(c)
            If _dropDown IsNot Nothing AndAlso _dropDown.Visible Then Arrange()
        End Sub

        Private Sub Item_Click(sender As Object, e As EventArgs)
            ClosePopup()
        End Sub

        ''' <summary>Places the items and sizes the menu to them.</summary>
        Protected Overridable Sub ArrangeItems()
            Dim w As Integer = 100
            For Each c As WF.Control In _items
                w = Math.Max(w, c.Width)
            Next
            Dim y As Integer = 1
            For Each c As WF.Control In _items
                If Not VisibleState.IsSet(c) Then Continue For
                c.SetBounds(1, y, w, c.Height)
                y += c.Height + 1
            Next
            Size = New Size(w + 2, Math.Max(y, 4))
        End Sub

        Friend Sub Arrange()
            ArrangeItems()
            If _host IsNot Nothing Then _host.Size = Size
        End Sub

        ''' <summary>Opens the menu next to owner as PlacementMode says.</summary>
        Friend Sub ShowFor(owner As WF.Control)
            Arrange()
            Dim pt As Point
            Select Case PlacementMode
                Case PopupPlacementMode.Right : pt = New Point(owner.Width, 0)
                Case PopupPlacementMode.Top : pt = New Point(0, -Height)
                Case PopupPlacementMode.Left : pt = New Point(-Width, 0)
                Case PopupPlacementMode.Absolute, PopupPlacementMode.Relative : pt = owner.PointToClient(WF.Cursor.Position)
                Case Else : pt = New Point(0, owner.Height)
            End Select
            ShowAt(owner, pt)
        End Sub

        ''' <summary>Opens the menu at a point of owner's client area.</summary>
        Friend Sub ShowAt(owner As WF.Control, location As Point)
            If Me.Owner Is Nothing Then Me.Owner = owner
            Arrange()
            If _dropDown Is Nothing Then
                _dropDown = New WF.ToolStripDropDown()
                _dropDown.Padding = WF.Padding.Empty
                _dropDown.AutoClose = True
                _host = New WF.ToolStripControlHost(Me)
                _host.AutoSize = False
                _host.Margin = WF.Padding.Empty
                _host.Padding = WF.Padding.Empty
                _dropDown.Items.Add(_host)
            End If
            Visible = True
            _host.Size = Size
            _dropDown.Show(owner, location)
        End Sub

        Friend Sub ClosePopup()
            If _dropDown IsNot Nothing Then _dropDown.Close(WF.ToolStripDropDownCloseReason.ItemClicked)
        End Sub

        Protected Overrides Sub OnPaint(e As WF.PaintEventArgs)
            MyBase.OnPaint(e)
            Using p As New Pen(Theme.Border)
                e.Graphics.DrawRectangle(p, 0, 0, Width - 1, Height - 1)
            End Using
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ResumeLayout(False)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            ' At exit the runtime finalizes the drop-down's host, which disposes this menu after the X
            ' connection is closed: nothing of the window system is left to free then.
            If Environment.HasShutdownStarted Then Return
            If disposing AndAlso _dropDown IsNot Nothing Then
                ' The host disposes the control it hosts (this menu), so the fields are cleared first.
                Dim DropDown As WF.ToolStripDropDown = _dropDown
                Dim Host As WF.ToolStripControlHost = _host
                _dropDown = Nothing
                _host = Nothing
                Host.Dispose()
                DropDown.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>Popup menu used for the right pane of the application menu (e.g. the recent files).</summary>
    Public Class ApplicationMenuRightPanePopupMenu
        Inherits PopupMenu
    End Class

    ''' <summary>
    ''' The ribbon's application menu: its items in a column on the left, RightPaneControl on the right, an
    ''' Exit button (ExitButtonClick) at the bottom. The Ribbon opens it from its application button.
    ''' </summary>
    Public Class ApplicationMenu
        Inherits PopupMenu

        Private _rightPane As WF.Control
        Private ReadOnly _exit As New WF.Button()

        Public Event ExitButtonClick As EventHandler

        Public Sub New()
            _exit.Text = "Exit"
            _exit.Size = New Size(80, 24)
            _exit.FlatStyle = WF.FlatStyle.Flat
            AddHandler _exit.Click, Sub(s, e)
                                        ClosePopup()
                                        RaiseEvent ExitButtonClick(Me, EventArgs.Empty)
                                    End Sub
            Controls.Add(_exit)
        End Sub

        Public Property RightPaneControl As WF.Control
            Get
                Return _rightPane
            End Get
            Set(value As WF.Control)
                If _rightPane IsNot Nothing AndAlso _rightPane.Parent Is Me Then Controls.Remove(_rightPane)
                _rightPane = value
                If value IsNot Nothing Then Controls.Add(value)
            End Set
        End Property

        Protected Overrides Sub ArrangeItems()
            Dim w As Integer = 160
            For Each c As WF.Control In Items
                w = Math.Max(w, c.Width)
            Next
            Dim y As Integer = 4
            For Each c As WF.Control In Items
                If Not VisibleState.IsSet(c) Then Continue For
                c.SetBounds(4, y, w, c.Height)
                y += c.Height + 1
            Next
            Dim right As Integer = w + 8
            Dim h As Integer = y
            If _rightPane IsNot Nothing Then
                Dim pw As Integer = Math.Max(250, _rightPane.Width)
                Dim ph As Integer = Math.Max(h - 4, _rightPane.Height)
                _rightPane.SetBounds(w + 10, 4, pw, ph)
                right = w + 10 + pw + 4
                h = Math.Max(h, 4 + ph)
            End If
            _exit.Location = New Point(right - _exit.Width - 4, h + 4)
            Size = New Size(right, h + _exit.Height + 8)
        End Sub
    End Class

    Public Class RecentDocumentsControlItemClickEventArgs
        Inherits EventArgs

        Private ReadOnly _item As Object

        Public Sub New(item As Object)
            _item = item
        End Sub

        Public ReadOnly Property Item As Object
            Get
                Return _item
            End Get
        End Property
    End Class

    ''' <summary>List of recent documents under a caption (Text); a click on one raises ItemClick.</summary>
    Public Class RecentDocumentsControl
        Inherits Control

        Private ReadOnly _list As New WF.ListBox()

        Public Event ItemClick As EventHandler(Of RecentDocumentsControlItemClickEventArgs)

        Public Sub New()
            Text = "Recent Documents"
            BackColor = Theme.BackgroundLight
            Size = New Size(300, 250)
            _list.BorderStyle = WF.BorderStyle.None
            _list.IntegralHeight = False
            _list.BackColor = Theme.BackgroundLight
            _list.Bounds = New Rectangle(0, 24, Width, Height - 24)
            _list.Anchor = WF.AnchorStyles.Top Or WF.AnchorStyles.Left Or WF.AnchorStyles.Right Or WF.AnchorStyles.Bottom
            AddHandler _list.MouseClick, AddressOf List_MouseClick
            AddHandler _list.KeyDown, Sub(s, e)
                                          If e.KeyCode = WF.Keys.Enter AndAlso _list.SelectedItem IsNot Nothing Then Raise(_list.SelectedItem)
                                      End Sub
            Controls.Add(_list)
        End Sub

        Public ReadOnly Property Items As WF.ListBox.ObjectCollection
            Get
                Return _list.Items
            End Get
        End Property

        Private Sub List_MouseClick(sender As Object, e As WF.MouseEventArgs)
            Dim i As Integer = _list.IndexFromPoint(e.Location)
            If i >= 0 Then Raise(_list.Items(i))
        End Sub

        Private Sub Raise(item As Object)
            Dim p As WF.Control = Parent
            While p IsNot Nothing AndAlso Not TypeOf p Is PopupMenu
                p = p.Parent
            End While
            If p IsNot Nothing Then DirectCast(p, PopupMenu).ClosePopup()
            RaiseEvent ItemClick(Me, New RecentDocumentsControlItemClickEventArgs(item))
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As WF.PaintEventArgs)
            MyBase.OnPaint(e)
            Using f As New Font(Font, FontStyle.Bold)
                WF.TextRenderer.DrawText(e.Graphics, Text, f, New Rectangle(4, 0, Width - 8, 22), Theme.Caption,
                                         WF.TextFormatFlags.Left Or WF.TextFormatFlags.VerticalCenter)
            End Using
            Using p As New Pen(Theme.Border)
                e.Graphics.DrawLine(p, 2, 22, Width - 3, 22)
            End Using
        End Sub
    End Class

    ''' <summary>Whether a control's own Visible flag is set (Control.Visible is False while a parent is hidden).</summary>
    Friend Module VisibleState
        Private ReadOnly _getState As Reflection.MethodInfo =
            GetType(WF.Control).GetMethod("GetState", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic,
                                          Nothing, {GetType(Integer)}, Nothing)

        ' Mono keeps the flag in a field of its own instead of the state bits.
        Private ReadOnly _isVisible As Reflection.FieldInfo =
            GetType(WF.Control).GetField("is_visible", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)

        Friend Function IsSet(c As WF.Control) As Boolean
            If _getState Is Nothing AndAlso _isVisible IsNot Nothing Then Return CBool(_isVisible.GetValue(c))
            If _getState Is Nothing Then Return c.Visible
            Return CBool(_getState.Invoke(c, New Object() {2}))
        End Function
    End Module

End Namespace
