' Stand-in for the Elegant UI library (Elegant.Ui), written from the program's calls: base control, images, screen tips, licenser, enums.

Namespace Elegant.Ui

    ''' <summary>Image states of the ribbon; ControlImage names them by text ("Normal").</summary>
    Public Enum RibbonGroupState
        Normal = 0
    End Enum

    Public Enum PopupPlacementMode
        Absolute = 0
        Relative = 1
        Right = 2
        Bottom = 3
        Top = 4
        Left = 5
    End Enum

    Public Enum GalleryPopupResizeMode
        None = 0
        Vertical = 1
        Both = 2
    End Enum

    Public Enum SeparatorOrientation
        Vertical = 0
        Horizontal = 1
    End Enum

    ''' <summary>Holds the licence key the program sets; the stand-in checks nothing.</summary>
    Public NotInheritable Class RibbonLicenser
        Private Sub New()
        End Sub
        Public Shared Property LicenseKey As String
    End Class

    ''' <summary>Common base of the library's own controls.</summary>
    Public Class Control
        Inherits WF.Control

        Public Sub New()
            SetStyle(WF.ControlStyles.OptimizedDoubleBuffer Or WF.ControlStyles.ResizeRedraw Or
                     WF.ControlStyles.SupportsTransparentBackColor Or WF.ControlStyles.AllPaintingInWmPaint, True)
        End Sub

        Public Property Id As String = ""
    End Class

    ''' <summary>One image for one state name.</summary>
    Public Class ControlImage
        Public Sub New(stateName As String, image As Image)
            Me.StateName = stateName
            Me.Image = image
        End Sub
        Friend Property StateName As String
        Friend Property Image As Image
    End Class

    Public Class ControlImageCollection
        Inherits Collection(Of ControlImage)

        Friend Event Changed As EventHandler

        Public Sub AddRange(images As ControlImage())
            If images Is Nothing Then Return
            For Each img As ControlImage In images
                Add(img)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As ControlImage)
            MyBase.InsertItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub SetItem(index As Integer, item As ControlImage)
            MyBase.SetItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>One image per RibbonGroupState (large or small image set of a command control).</summary>
    Public Class ImageSet
        Private ReadOnly _images As New ControlImageCollection()

        Friend Event Changed As EventHandler

        Public Sub New()
            AddHandler _images.Changed, Sub(s, e) RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property Images As ControlImageCollection
            Get
                Return _images
            End Get
        End Property

        Public Function GetImage(state As RibbonGroupState) As Image
            Dim name As String = state.ToString()
            For Each ci As ControlImage In _images
                If String.Equals(ci.StateName, name, StringComparison.OrdinalIgnoreCase) Then Return ci.Image
            Next
            Return Nothing
        End Function

        Public Sub SetImage(state As RibbonGroupState, image As Image)
            Dim name As String = state.ToString()
            For i As Integer = 0 To _images.Count - 1
                If String.Equals(_images(i).StateName, name, StringComparison.OrdinalIgnoreCase) Then
                    _images(i) = New ControlImage(name, image)
                    Return
                End If
            Next
            _images.Add(New ControlImage(name, image))
        End Sub
    End Class

    ''' <summary>Caption and text shown as a tooltip over the controls it is attached to.</summary>
    Public Class ScreenTip
        Inherits Component

        Private _caption As String = ""
        Private _text As String = ""
        Private _tip As WF.ToolTip
        Private ReadOnly _targets As New List(Of WF.Control)

        Public Sub New()
        End Sub

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, "")
                Apply()
            End Set
        End Property

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                Apply()
            End Set
        End Property

        Friend Sub Attach(target As WF.Control)
            If target Is Nothing OrElse _targets.Contains(target) Then Return
            _targets.Add(target)
            Apply()
        End Sub

        Friend Sub Detach(target As WF.Control)
            If _targets.Remove(target) AndAlso _tip IsNot Nothing Then _tip.SetToolTip(target, Nothing)
        End Sub

        ''' <summary>
        ''' This stub shows the tip through a standard WinForms ToolTip, with Caption as the title
        ''' only when Text is not empty. The library shows its own screen-tip window instead.
        ''' </summary>
        Private Sub Apply()
            If _targets.Count = 0 Then Return
            Dim body As String = If(_text <> "", _text, _caption)
            If body = "" AndAlso _tip Is Nothing Then Return
            If _tip Is Nothing Then _tip = New WF.ToolTip()
            _tip.ToolTipTitle = If(_text <> "", _caption, "")
            For Each t As WF.Control In _targets
                _tip.SetToolTip(t, If(body = "", Nothing, body))
            Next
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso _tip IsNot Nothing Then _tip.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>Members of a named radio group: only one of them is checked/pressed at a time.</summary>
    Friend Interface IRadioGroupMember
        ReadOnly Property GroupName As String
        Sub ReleaseFromGroup()
    End Interface

    Friend Module RadioGroups
        Private ReadOnly _members As New List(Of WeakReference)

        Friend Sub Register(member As WF.Control)
            SyncLock _members
                _members.Add(New WeakReference(member))
            End SyncLock
        End Sub

        ''' <summary>The window a control belongs to; a popup's items belong to the control that opens the popup.</summary>
        Friend Function LogicalRoot(c As WF.Control) As WF.Control
            Dim cur As WF.Control = c
            Do
                Dim pm As PopupMenu = TryCast(cur, PopupMenu)
                If pm IsNot Nothing AndAlso pm.Owner IsNot Nothing Then
                    cur = pm.Owner
                ElseIf cur.Parent IsNot Nothing Then
                    cur = cur.Parent
                Else
                    Return cur
                End If
            Loop
        End Function

        ''' <summary>Releases every other member of owner's group in the same window.</summary>
        Friend Sub ReleaseOthers(owner As WF.Control, groupName As String)
            Dim root As WF.Control = LogicalRoot(owner)
            Dim others As New List(Of IRadioGroupMember)
            SyncLock _members
                For i As Integer = _members.Count - 1 To 0 Step -1
                    Dim c As WF.Control = TryCast(_members(i).Target, WF.Control)
                    If c Is Nothing OrElse c.IsDisposed Then
                        _members.RemoveAt(i)
                    ElseIf c IsNot owner Then
                        Dim m As IRadioGroupMember = TryCast(c, IRadioGroupMember)
                        If m IsNot Nothing AndAlso m.GroupName = groupName AndAlso LogicalRoot(c) Is root Then others.Add(m)
                    End If
                Next
            End SyncLock
            For Each m As IRadioGroupMember In others
                m.ReleaseFromGroup()
            Next
        End Sub
    End Module

    ''' <summary>
    ''' This stub paints every control with this one fixed palette, whereas the Elegant UI library
    ''' takes its colours from the visual theme in use.
    ''' </summary>
    Friend Module Theme
        Friend ReadOnly Background As Color = Color.FromArgb(223, 233, 245)
        Friend ReadOnly BackgroundLight As Color = Color.FromArgb(239, 245, 252)
        Friend ReadOnly Border As Color = Color.FromArgb(141, 178, 227)
        Friend ReadOnly Caption As Color = Color.FromArgb(21, 66, 139)
        Friend ReadOnly Hot As Color = Color.FromArgb(255, 231, 162)
        Friend ReadOnly Pressed As Color = Color.FromArgb(251, 200, 120)
    End Module

End Namespace
