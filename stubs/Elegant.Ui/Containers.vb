' Stand-in for the Elegant UI library (Elegant.Ui), written from the program's calls: panels, navigation bar, scroll bar, components.

Namespace Elegant.Ui

    ''' <summary>Panel; with UseVisualThemeForBackground it paints the theme background instead of BackColor.</summary>
    Public Class Panel
        Inherits WF.Panel
        Implements ISupportInitialize

        Private _themeBack As Boolean = True

        Public Property Id As String = ""

        Public Property UseVisualThemeForBackground As Boolean
            Get
                Return _themeBack
            End Get
            Set(value As Boolean)
                _themeBack = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaintBackground(e As WF.PaintEventArgs)
            If _themeBack Then
                Using b As New SolidBrush(Theme.BackgroundLight)
                    e.Graphics.FillRectangle(b, ClientRectangle)
                End Using
            Else
                MyBase.OnPaintBackground(e)
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ResumeLayout(True)
        End Sub
    End Class

    ''' <summary>Container whose Tab key moves through its controls (wrapping at the end with WrapNavigation).</summary>
    Public Class NavigationBar
        Inherits WF.Panel

        Public Property Id As String = ""
        Public Property UseTabToNavigate As Boolean = True
        Public Property WrapNavigation As Boolean

        Protected Overrides Function ProcessDialogKey(keyData As WF.Keys) As Boolean
            If UseTabToNavigate AndAlso (keyData And WF.Keys.KeyCode) = WF.Keys.Tab AndAlso
               (keyData And (WF.Keys.Control Or WF.Keys.Alt)) = WF.Keys.None Then
                Dim forward As Boolean = (keyData And WF.Keys.Shift) = WF.Keys.None
                Dim active As WF.Control = Nothing
                Dim cc As WF.ContainerControl = TryCast(TopLevelControl, WF.ContainerControl)
                If cc IsNot Nothing Then active = cc.ActiveControl
                While TypeOf active Is WF.ContainerControl AndAlso DirectCast(active, WF.ContainerControl).ActiveControl IsNot Nothing
                    active = DirectCast(active, WF.ContainerControl).ActiveControl
                End While
                If active IsNot Nothing AndAlso Contains(active) Then
                    If SelectNextControl(active, forward, True, True, WrapNavigation) Then Return True
                End If
            End If
            Return MyBase.ProcessDialogKey(keyData)
        End Function
    End Class

    Public Class VerticalScrollBar
        Inherits WF.VScrollBar

        Public Property Id As String = ""
    End Class

    ''' <summary>Holds the form whose frame it skins.</summary>
    Public Class FormFrameSkinner
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        ''' <summary>
        ''' This stub only stores Form and AllowGlass and draws nothing on the form's frame. The
        ''' library's skinner paints the themed frame of the form it is given.
        ''' </summary>
        Public Property Form As WF.Form
        Public Property AllowGlass As Boolean = True
    End Class

    ''' <summary>Shows a PopupMenu when a control is right-clicked.</summary>
    <ProvideProperty("ContextPopupMenu", GetType(WF.Control))>
    Public Class ContextMenuExtenderProvider
        Inherits Component
        Implements IExtenderProvider

        Private ReadOnly _menus As New Dictionary(Of WF.Control, PopupMenu)

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Function CanExtend(extendee As Object) As Boolean Implements IExtenderProvider.CanExtend
            Return TypeOf extendee Is WF.Control
        End Function

        Public Function GetContextPopupMenu(control As WF.Control) As PopupMenu
            Dim pm As PopupMenu = Nothing
            If control IsNot Nothing Then _menus.TryGetValue(control, pm)
            Return pm
        End Function

        Public Sub SetContextPopupMenu(control As WF.Control, popupMenu As PopupMenu)
            If control Is Nothing Then Return
            If _menus.ContainsKey(control) Then
                RemoveHandler control.MouseUp, AddressOf Control_MouseUp
                _menus.Remove(control)
            End If
            If popupMenu IsNot Nothing Then
                _menus(control) = popupMenu
                AddHandler control.MouseUp, AddressOf Control_MouseUp
            End If
        End Sub

        Private Sub Control_MouseUp(sender As Object, e As WF.MouseEventArgs)
            If e.Button <> WF.MouseButtons.Right Then Return
            Dim c As WF.Control = DirectCast(sender, WF.Control)
            Dim pm As PopupMenu = Nothing
            If _menus.TryGetValue(c, pm) Then pm.ShowAt(c, e.Location)
        End Sub
    End Class

End Namespace
