' Stand-in for the Elegant UI library (Elegant.Ui), written from the program's calls: labelled editors (TextBox, ComboBox, NumericUpDown).

Namespace Elegant.Ui

    ''' <summary>
    ''' A caption (LabelText) on the left and a WinForms editor on the right, TextEditorWidth pixels wide
    ''' (when not set, the editor takes what the caption leaves). Text, BackColor, focus and the editor's
    ''' key, focus and text events are those of the editor; Validating/Validated come from the focus
    ''' leaving this control.
    ''' </summary>
    Public MustInherit Class LabeledEditorBase
        Inherits Control

        Private ReadOnly _editor As WF.Control
        Private _labelText As String = ""
        Private _editorWidth As Integer
        Private _screenTip As ScreenTip
        Private _labelStyle As FontStyle = FontStyle.Regular
        Private _editorImage As Image

        Protected Sub New(editor As WF.Control)
            _editor = editor
            SetStyle(WF.ControlStyles.Selectable, False)
            BackColor = Color.Transparent
            _editor.TabIndex = 0
            Controls.Add(_editor)
            AddHandler _editor.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler _editor.KeyUp, Sub(s, e) OnKeyUp(e)
            AddHandler _editor.KeyPress, Sub(s, e) OnKeyPress(e)
            AddHandler _editor.TextChanged, Sub(s, e) OnTextChanged(e)
            AddHandler _editor.GotFocus, Sub(s, e) OnGotFocus(e)
            AddHandler _editor.LostFocus, Sub(s, e) OnLostFocus(e)
            AddHandler _editor.Click, Sub(s, e) OnClick(e)
            AddHandler _editor.DoubleClick, Sub(s, e) OnDoubleClick(e)
            AddHandler _editor.MouseDown, Sub(s, e) OnMouseDown(e)
            AddHandler _editor.MouseUp, Sub(s, e) OnMouseUp(e)
        End Sub

        Protected ReadOnly Property Editor As WF.Control
            Get
                Return _editor
            End Get
        End Property

        Public Property LabelText As String
            Get
                Return _labelText
            End Get
            Set(value As String)
                _labelText = If(value, "")
                PerformLayout()
                Invalidate()
            End Set
        End Property

        Public Property TextEditorWidth As Integer
            Get
                Return _editorWidth
            End Get
            Set(value As Integer)
                _editorWidth = value
                PerformLayout()
                Invalidate()
            End Set
        End Property

        ''' <summary>Font style of the caption.</summary>
        Public Property BannerTextStyle As FontStyle
            Get
                Return _labelStyle
            End Get
            Set(value As FontStyle)
                _labelStyle = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Image drawn before the caption.</summary>
        Public Property EditorImage As Image
            Get
                Return _editorImage
            End Get
            Set(value As Image)
                _editorImage = value
                PerformLayout()
                Invalidate()
            End Set
        End Property

        Public Property ScreenTip As ScreenTip
            Get
                If _screenTip Is Nothing Then
                    _screenTip = New ScreenTip()
                    _screenTip.Attach(Me)
                    _screenTip.Attach(_editor)
                End If
                Return _screenTip
            End Get
            Set(value As ScreenTip)
                If _screenTip IsNot Nothing Then
                    _screenTip.Detach(Me)
                    _screenTip.Detach(_editor)
                End If
                _screenTip = value
                If value IsNot Nothing Then
                    value.Attach(Me)
                    value.Attach(_editor)
                End If
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                If _editor Is Nothing Then Return MyBase.Text
                Return _editor.Text
            End Get
            Set(value As String)
                If _editor Is Nothing Then
                    MyBase.Text = value
                Else
                    _editor.Text = value
                End If
            End Set
        End Property

        ''' <summary>Colour of the editing field.</summary>
        Public Overrides Property BackColor As Color
            Get
                If _editor Is Nothing Then Return MyBase.BackColor
                Return _editor.BackColor
            End Get
            Set(value As Color)
                If _editor Is Nothing OrElse value = Color.Transparent Then
                    MyBase.BackColor = value
                Else
                    _editor.BackColor = value
                End If
            End Set
        End Property

        Public Shadows Function Focus() As Boolean
            Return _editor.Focus()
        End Function

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            If Not _editor.Focused AndAlso _editor.CanFocus Then _editor.Focus()
        End Sub

        Private Function LabelWidth() As Integer
            Dim imgW As Integer = If(_editorImage Is Nothing, 0, _editorImage.Width + 3)
            If _editorWidth > 0 Then Return Math.Max(0, Width - _editorWidth)
            If _labelText = "" Then Return imgW
            Using f As New Font(Font, _labelStyle)
                Return Math.Min(Width \ 2, imgW + WF.TextRenderer.MeasureText(_labelText, f).Width + 4)
            End Using
        End Function

        Protected Overrides Sub OnLayout(levent As WF.LayoutEventArgs)
            MyBase.OnLayout(levent)
            If _editor Is Nothing Then Return
            Dim lw As Integer = LabelWidth()
            _editor.SetBounds(lw, Math.Max(0, (Height - _editor.Height) \ 2), Math.Max(10, Width - lw), _editor.Height,
                              WF.BoundsSpecified.All)
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            PerformLayout()
        End Sub

        Protected Overrides Sub OnPaint(e As WF.PaintEventArgs)
            MyBase.OnPaint(e)
            If _editor Is Nothing Then Return
            Dim lw As Integer = LabelWidth()
            Dim x As Integer = 0
            If _editorImage IsNot Nothing Then
                e.Graphics.DrawImage(_editorImage, 0, (Height - _editorImage.Height) \ 2, _editorImage.Width, _editorImage.Height)
                x = _editorImage.Width + 3
            End If
            If _labelText = "" OrElse lw <= x Then Return
            Using f As New Font(Font, _labelStyle)
                WF.TextRenderer.DrawText(e.Graphics, _labelText, f, New Rectangle(x, 0, lw - x - 2, Height),
                                         If(Enabled, ForeColor, SystemColors.GrayText),
                                         WF.TextFormatFlags.Left Or WF.TextFormatFlags.VerticalCenter Or
                                         WF.TextFormatFlags.EndEllipsis Or WF.TextFormatFlags.SingleLine)
            End Using
        End Sub

        Protected Overrides Sub OnEnabledChanged(e As EventArgs)
            MyBase.OnEnabledChanged(e)
            Invalidate()
        End Sub
    End Class

    Public Class TextBox
        Inherits LabeledEditorBase

        Public Sub New()
            MyBase.New(New WF.TextBox())
        End Sub

        Private ReadOnly Property Box As WF.TextBox
            Get
                Return DirectCast(Editor, WF.TextBox)
            End Get
        End Property

        Public Property TextAlign As WF.HorizontalAlignment
            Get
                Return Box.TextAlign
            End Get
            Set(value As WF.HorizontalAlignment)
                Box.TextAlign = value
            End Set
        End Property
    End Class

    Public Class ComboBox
        Inherits LabeledEditorBase

        Public Event SelectedIndexChanged As EventHandler
        Public Event SelectedValueChanged As EventHandler
        Public Event SelectionChangeCommitted As EventHandler

        Public Sub New()
            MyBase.New(New WF.ComboBox())
            AddHandler Box.SelectedIndexChanged, Sub(s, e) RaiseEvent SelectedIndexChanged(Me, e)
            AddHandler Box.SelectedValueChanged, Sub(s, e) RaiseEvent SelectedValueChanged(Me, e)
            AddHandler Box.SelectionChangeCommitted, Sub(s, e) RaiseEvent SelectionChangeCommitted(Me, e)
        End Sub

        Private ReadOnly Property Box As WF.ComboBox
            Get
                Return DirectCast(Editor, WF.ComboBox)
            End Get
        End Property

        Public ReadOnly Property Items As WF.ComboBox.ObjectCollection
            Get
                Return Box.Items
            End Get
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return Box.SelectedIndex
            End Get
            Set(value As Integer)
                Box.SelectedIndex = value
            End Set
        End Property

        Public Property SelectedItem As Object
            Get
                Return Box.SelectedItem
            End Get
            Set(value As Object)
                Box.SelectedItem = value
            End Set
        End Property

        Public Property ValueMember As String
            Get
                Return Box.ValueMember
            End Get
            Set(value As String)
                Box.ValueMember = value
            End Set
        End Property

        ''' <summary>False: the text can only be picked from the list.</summary>
        Public Property Editable As Boolean
            Get
                Return Box.DropDownStyle <> WF.ComboBoxStyle.DropDownList
            End Get
            Set(value As Boolean)
                Box.DropDownStyle = If(value, WF.ComboBoxStyle.DropDown, WF.ComboBoxStyle.DropDownList)
            End Set
        End Property

        Public Property DrawMode As WF.DrawMode
            Get
                Return Box.DrawMode
            End Get
            Set(value As WF.DrawMode)
                Box.DrawMode = value
            End Set
        End Property

        Public Property DroppedDown As Boolean
            Get
                Return Box.DroppedDown
            End Get
            Set(value As Boolean)
                If Box.IsHandleCreated OrElse Not value Then Box.DroppedDown = value
            End Set
        End Property

        Public Property FormatInfo As IFormatProvider
            Get
                Return Box.FormatInfo
            End Get
            Set(value As IFormatProvider)
                Box.FormatInfo = value
            End Set
        End Property

        Public Property FormatString As String
            Get
                Return Box.FormatString
            End Get
            Set(value As String)
                Box.FormatString = value
            End Set
        End Property

        Public Property FormattingEnabled As Boolean
            Get
                Return Box.FormattingEnabled
            End Get
            Set(value As Boolean)
                Box.FormattingEnabled = value
            End Set
        End Property

        Public Property Sorted As Boolean
            Get
                Return Box.Sorted
            End Get
            Set(value As Boolean)
                Box.Sorted = value
            End Set
        End Property

        Public Property DropDownHeight As Integer
            Get
                Return Box.DropDownHeight
            End Get
            Set(value As Integer)
                Box.DropDownHeight = value
            End Set
        End Property
    End Class

    ''' <summary>Number editor with up/down arrows; Value is a Double.</summary>
    Public Class NumericUpDown
        Inherits LabeledEditorBase
        Implements ISupportInitialize

        Public Event ValueChanged As EventHandler

        Public Sub New()
            MyBase.New(New WF.NumericUpDown())
            Box.Minimum = -1000000000000D
            Box.Maximum = 1000000000000D
            AddHandler Box.ValueChanged, Sub(s, e)
                                             FitDecimals(Box.Value)
                                             RaiseEvent ValueChanged(Me, e)
                                         End Sub
        End Sub

        ''' <summary>Shows as many decimals as the value has (at most 6), so what is shown is what is stored.</summary>
        Private Sub FitDecimals(v As Decimal)
            Dim places As Integer = 0
            While places < 6 AndAlso Math.Round(v, places) <> Math.Round(v, 6)
                places += 1
            End While
            If places > Box.DecimalPlaces Then Box.DecimalPlaces = places
        End Sub

        Private ReadOnly Property Box As WF.NumericUpDown
            Get
                Return DirectCast(Editor, WF.NumericUpDown)
            End Get
        End Property

        ''' <summary>Stored level, e.g. "Elegant.Ui.NumericUpDownInformativenessLevel:NumericUpDownWithLabel".</summary>
        Public Property InformativenessFixedLevel As String = ""

        Public Property Value As Double
            Get
                Return CDbl(Box.Value)
            End Get
            Set(value As Double)
                Dim d As Decimal = CDec(Math.Max(CDbl(Box.Minimum), Math.Min(CDbl(Box.Maximum), value)))
                Dim r As Decimal = Math.Round(d, 6)
                FitDecimals(r)
                Box.Value = r
            End Set
        End Property

        ''' <summary>Text that reads as a number sets Value.</summary>
        Public Overrides Property Text As String
            Get
                Return Box.Text
            End Get
            Set(value As String)
                Dim d As Double
                If Double.TryParse(value, d) Then
                    Me.Value = d
                Else
                    Box.Text = value
                End If
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            Box.BeginInit()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Box.EndInit()
        End Sub
    End Class

End Namespace
