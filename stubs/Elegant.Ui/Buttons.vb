' Stand-in for the Elegant UI library (Elegant.Ui), written from the program's calls: command buttons, toggle/radio/check buttons, drop-downs.

Namespace Elegant.Ui

    ''' <summary>
    ''' Common part of the ribbon command controls (Button, ToggleButton, DropDown, SplitButton): a flat push
    ''' button (a WinForms check box in button appearance, so it can show a pressed state) with large and small
    ''' image sets, a screen tip and word wrap. Controls at least 40 px high show the large image above the
    ''' text, smaller ones the small image before the text.
    ''' </summary>
    Public Class CommandButtonBase
        Inherits WF.CheckBox

        Private ReadOnly _largeImages As New ImageSet()
        Private ReadOnly _smallImages As New ImageSet()
        Private _defaultLarge As Image
        Private _defaultSmall As Image
        Private _screenTip As ScreenTip
        Private _wordWrap As Boolean = True
        Private _relationSet As Boolean

        Public Sub New()
            Appearance = WF.Appearance.Button
            AutoCheck = False
            FlatStyle = WF.FlatStyle.Flat
            FlatAppearance.BorderSize = 0
            FlatAppearance.MouseOverBackColor = Theme.Hot
            FlatAppearance.MouseDownBackColor = Theme.Pressed
            FlatAppearance.CheckedBackColor = Theme.Pressed
            TextAlign = ContentAlignment.MiddleCenter
            ImageAlign = ContentAlignment.MiddleCenter
            AddHandler _largeImages.Changed, Sub(s, e) UpdateShownImage()
            AddHandler _smallImages.Changed, Sub(s, e) UpdateShownImage()
        End Sub

        Public Property Id As String = ""

        Public ReadOnly Property LargeImages As ImageSet
            Get
                Return _largeImages
            End Get
        End Property

        Public ReadOnly Property SmallImages As ImageSet
            Get
                Return _smallImages
            End Get
        End Property

        ''' <summary>The large image: the one set here, else the large image of the Normal state.</summary>
        Public Property DefaultLargeImage As Image
            Get
                Return If(_defaultLarge, _largeImages.GetImage(RibbonGroupState.Normal))
            End Get
            Set(value As Image)
                _defaultLarge = value
                UpdateShownImage()
            End Set
        End Property

        ''' <summary>The small image: the one set here, else the small image of the Normal state.</summary>
        Public Property DefaultSmallImage As Image
            Get
                Return If(_defaultSmall, _smallImages.GetImage(RibbonGroupState.Normal))
            End Get
            Set(value As Image)
                _defaultSmall = value
                UpdateShownImage()
            End Set
        End Property

        Public Property ScreenTip As ScreenTip
            Get
                If _screenTip Is Nothing Then
                    _screenTip = New ScreenTip()
                    _screenTip.Attach(Me)
                End If
                Return _screenTip
            End Get
            Set(value As ScreenTip)
                If _screenTip IsNot Nothing Then _screenTip.Detach(Me)
                _screenTip = value
                If value IsNot Nothing Then value.Attach(Me)
            End Set
        End Property

        ''' <summary>False keeps the caption on one line, cut with an ellipsis.</summary>
        Public Property WordWrap As Boolean
            Get
                Return _wordWrap
            End Get
            Set(value As Boolean)
                _wordWrap = value
                AutoEllipsis = Not value
                Invalidate()
            End Set
        End Property

        ''' <summary>Text/image arrangement; once set it is kept, otherwise it follows the button size.</summary>
        Public Shadows Property TextImageRelation As WF.TextImageRelation
            Get
                Return MyBase.TextImageRelation
            End Get
            Set(value As WF.TextImageRelation)
                _relationSet = True
                MyBase.TextImageRelation = value
            End Set
        End Property

        ''' <summary>Stored informativeness level, e.g. "Elegant.Ui.ButtonInformativenessLevel:LargeImage";
        ''' a LargeImage level makes the button show its large image whatever its height.</summary>
        Public Property InformativenessMinimumLevel As String
            Get
                Return _informativeness
            End Get
            Set(value As String)
                _informativeness = value
                UpdateShownImage()
            End Set
        End Property
        Private _informativeness As String = ""

        Private ReadOnly Property ShowsLarge As Boolean
            Get
                If _informativeness IsNot Nothing AndAlso _informativeness.EndsWith(":LargeImage", StringComparison.OrdinalIgnoreCase) Then Return True
                Return Height >= 40
            End Get
        End Property

        Protected Sub UpdateShownImage()
            If _largeImages Is Nothing OrElse _smallImages Is Nothing Then Return ' still in the base constructor
            Dim large As Boolean = ShowsLarge
            Dim img As Image
            If large Then
                img = If(DefaultLargeImage, DefaultSmallImage)
            Else
                img = If(DefaultSmallImage, DefaultLargeImage)
            End If
            If Image IsNot img Then Image = img
            If Not _relationSet Then
                MyBase.TextImageRelation = If(img Is Nothing, WF.TextImageRelation.Overlay,
                                              If(large, WF.TextImageRelation.ImageAboveText, WF.TextImageRelation.ImageBeforeText))
                TextAlign = If(large OrElse img Is Nothing, ContentAlignment.MiddleCenter, ContentAlignment.MiddleLeft)
                ImageAlign = If(large, ContentAlignment.TopCenter, ContentAlignment.MiddleLeft)
            End If
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            UpdateShownImage()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso _screenTip IsNot Nothing Then _screenTip.Detach(Me)
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>Push button: raises Click.</summary>
    Public Class Button
        Inherits CommandButtonBase
    End Class

    ''' <summary>Button that stays pressed; in a RadioGroupName group only one is pressed.</summary>
    Public Class ToggleButton
        Inherits CommandButtonBase
        Implements IRadioGroupMember

        Private _group As String = ""

        Public Event PressedChanged As EventHandler

        Public Sub New()
            RadioGroups.Register(Me)
        End Sub

        Public Property Pressed As Boolean
            Get
                Return Checked
            End Get
            Set(value As Boolean)
                Checked = value
            End Set
        End Property

        Public Property RadioGroupName As String
            Get
                Return _group
            End Get
            Set(value As String)
                _group = If(value, "")
            End Set
        End Property

        Private ReadOnly Property GroupName As String Implements IRadioGroupMember.GroupName
            Get
                Return _group
            End Get
        End Property

        Private Sub ReleaseFromGroup() Implements IRadioGroupMember.ReleaseFromGroup
            Checked = False
        End Sub

        ''' <summary>A click toggles the button; in a group it presses it (a pressed member stays pressed).</summary>
        Protected Overrides Sub OnClick(e As EventArgs)
            If _group <> "" Then
                If Not Checked Then Checked = True
            Else
                Checked = Not Checked
            End If
            MyBase.OnClick(e)
        End Sub

        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            If Checked AndAlso _group <> "" Then RadioGroups.ReleaseOthers(Me, _group)
            MyBase.OnCheckedChanged(e)
            RaiseEvent PressedChanged(Me, e)
        End Sub
    End Class

    ''' <summary>Button that opens its Popup menu when clicked.</summary>
    Public Class DropDown
        Inherits CommandButtonBase

        Private _popup As PopupMenu

        Public Sub New()
            SetStyle(WF.ControlStyles.StandardClick Or WF.ControlStyles.StandardDoubleClick, True)
        End Sub

        Public Property Popup As PopupMenu
            Get
                Return _popup
            End Get
            Set(value As PopupMenu)
                _popup = value
                If value IsNot Nothing Then value.Owner = Me
            End Set
        End Property

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            If _popup IsNot Nothing Then _popup.ShowFor(Me)
        End Sub

        Protected Overrides Sub OnPaint(pevent As WF.PaintEventArgs)
            MyBase.OnPaint(pevent)
            DrawArrow(pevent.Graphics, ArrowBounds(Me), Enabled)
        End Sub

        Friend Shared Function ArrowBounds(c As WF.Control) As Rectangle
            If c.Height >= 40 Then Return New Rectangle(0, c.Height - 12, c.Width, 12)
            Return New Rectangle(c.Width - 12, 0, 12, c.Height)
        End Function

        Friend Shared Sub DrawArrow(g As Graphics, r As Rectangle, enabled As Boolean)
            Dim cx As Integer = r.Left + r.Width \ 2
            Dim cy As Integer = r.Top + r.Height \ 2
            Dim pts As Point() = {New Point(cx - 3, cy - 1), New Point(cx + 4, cy - 1), New Point(cx, cy + 3)}
            Using b As New SolidBrush(If(enabled, Color.Black, SystemColors.GrayText))
                g.FillPolygon(b, pts)
            End Using
        End Sub
    End Class

    ''' <summary>Button with a main part (raises ButtonClick) and an arrow part (opens Popup).</summary>
    Public Class SplitButton
        Inherits CommandButtonBase

        Private _popup As PopupMenu
        Private _lastMouse As Point = New Point(-1, -1)

        Public Event ButtonClick As EventHandler

        Public Property Popup As PopupMenu
            Get
                Return _popup
            End Get
            Set(value As PopupMenu)
                _popup = value
                If value IsNot Nothing Then value.Owner = Me
            End Set
        End Property

        Protected Overrides Sub OnMouseUp(mevent As WF.MouseEventArgs)
            _lastMouse = mevent.Location
            MyBase.OnMouseUp(mevent)
            _lastMouse = New Point(-1, -1)
        End Sub

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            If _popup IsNot Nothing AndAlso DropDown.ArrowBounds(Me).Contains(_lastMouse) Then
                _popup.ShowFor(Me)
            Else
                RaiseEvent ButtonClick(Me, EventArgs.Empty)
            End If
        End Sub

        Protected Overrides Sub OnPaint(pevent As WF.PaintEventArgs)
            MyBase.OnPaint(pevent)
            Dim r As Rectangle = DropDown.ArrowBounds(Me)
            Using p As New Pen(Theme.Border)
                If Height >= 40 Then
                    pevent.Graphics.DrawLine(p, 2, r.Top, Width - 3, r.Top)
                Else
                    pevent.Graphics.DrawLine(p, r.Left, 2, r.Left, Height - 3)
                End If
            End Using
            DropDown.DrawArrow(pevent.Graphics, r, Enabled)
        End Sub
    End Class

    ''' <summary>Radio button grouped by RadioGroupName (without a name: by parent, as in WinForms).</summary>
    Public Class RadioButton
        Inherits WF.RadioButton
        Implements IRadioGroupMember

        Private _group As String = ""
        Private ReadOnly _smallImages As New ImageSet()

        Public Sub New()
            AutoCheck = False
            RadioGroups.Register(Me)
            AddHandler _smallImages.Changed, Sub(s, e)
                                                 Image = _smallImages.GetImage(RibbonGroupState.Normal)
                                                 If Image IsNot Nothing Then TextImageRelation = WF.TextImageRelation.ImageBeforeText
                                             End Sub
        End Sub

        Public Property Id As String = ""

        Public Property RadioGroupName As String
            Get
                Return _group
            End Get
            Set(value As String)
                _group = If(value, "")
            End Set
        End Property

        Public ReadOnly Property SmallImages As ImageSet
            Get
                Return _smallImages
            End Get
        End Property

        Public Property WordWrap As Boolean
            Get
                Return Not AutoEllipsis
            End Get
            Set(value As Boolean)
                AutoEllipsis = Not value
            End Set
        End Property

        Private ReadOnly Property GroupName As String Implements IRadioGroupMember.GroupName
            Get
                Return _group
            End Get
        End Property

        Private Sub ReleaseFromGroup() Implements IRadioGroupMember.ReleaseFromGroup
            Checked = False
        End Sub

        Protected Overrides Sub OnClick(e As EventArgs)
            If Not Checked Then Checked = True
            ' Mono's base OnClick turns Checked over when AutoCheck is off: with it on, a checked button stays checked
            AutoCheck = True
            MyBase.OnClick(e)
            AutoCheck = False
        End Sub

        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            If Checked Then
                If _group <> "" Then
                    RadioGroups.ReleaseOthers(Me, _group)
                ElseIf Parent IsNot Nothing Then
                    For Each c As WF.Control In Parent.Controls
                        Dim rb As RadioButton = TryCast(c, RadioButton)
                        If rb IsNot Nothing AndAlso rb IsNot Me AndAlso rb._group = "" Then rb.Checked = False
                    Next
                End If
            End If
            MyBase.OnCheckedChanged(e)
        End Sub
    End Class

    Public Class CheckBox
        Inherits WF.CheckBox

        Private _screenTip As ScreenTip

        Public Property Id As String = ""

        Public Property WordWrap As Boolean
            Get
                Return Not AutoEllipsis
            End Get
            Set(value As Boolean)
                AutoEllipsis = Not value
            End Set
        End Property

        Public Property ScreenTip As ScreenTip
            Get
                If _screenTip Is Nothing Then
                    _screenTip = New ScreenTip()
                    _screenTip.Attach(Me)
                End If
                Return _screenTip
            End Get
            Set(value As ScreenTip)
                If _screenTip IsNot Nothing Then _screenTip.Detach(Me)
                _screenTip = value
                If value IsNot Nothing Then value.Attach(Me)
            End Set
        End Property
    End Class

    Public Class Label
        Inherits WF.Label

        Public Property Id As String = ""

        Public Property TextAlignment As ContentAlignment
            Get
                Return TextAlign
            End Get
            Set(value As ContentAlignment)
                TextAlign = value
            End Set
        End Property
    End Class

End Namespace
