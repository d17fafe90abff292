''' <summary>
''' One drawing/edit command of the main window: a name ("PushAddTieback", ...), its state and the
''' two buttons that show it, the ribbon toggle and the tool button of the drawing tool strip.
''' Either button may be Nothing. A click on either button presses or releases the command
''' through DeepCommandManager.PushButton, so both buttons and the state always agree.
''' </summary>
Public Class DeepCommand
    Public ReadOnly Name As String
    Private _active As Boolean
    Public ReadOnly RibbonButton As Elegant.Ui.ToggleButton
    Public ReadOnly ToolButton As ToolStripButton

    Public Sub New(ByVal CommandName As String, ByVal InitialState As Boolean, ByVal RibbonToggle As Elegant.Ui.ToggleButton, ByVal Tool As ToolStripButton)
        Name = CommandName
        RibbonButton = RibbonToggle
        ToolButton = Tool
        If RibbonButton IsNot Nothing Then AddHandler RibbonButton.Click, AddressOf RibbonButton_Click
        If ToolButton IsNot Nothing Then AddHandler ToolButton.Click, AddressOf ToolButton_Click
        SetState(InitialState)
    End Sub

    Public ReadOnly Property IsActive As Boolean
        Get
            Return _active
        End Get
    End Property

    ''' <summary>Stores the state and shows it on both buttons.</summary>
    Friend Sub SetState(ByVal Pressed As Boolean)
        _active = Pressed
        Try
            If RibbonButton IsNot Nothing AndAlso RibbonButton.Pressed <> Pressed Then RibbonButton.Pressed = Pressed
        Catch ex As Exception
        End Try
        Try
            If ToolButton IsNot Nothing AndAlso ToolButton.Checked <> Pressed Then ToolButton.Checked = Pressed
        Catch ex As Exception
        End Try
    End Sub

    ' The ribbon toggle has already changed its Pressed state when Click is raised.
    Private Sub RibbonButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        DeepCommandManager.PushButton(Name, RibbonButton.Pressed)
    End Sub

    ' The tool button may or may not check itself on click, so the command's own state decides.
    Private Sub ToolButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        DeepCommandManager.PushButton(Name, Not _active)
    End Sub
End Class

''' <summary>
''' Registry of the drawing/edit commands of the main window. Only one command is active at a
''' time: pressing one releases all others. The mouse handlers of FormMainNew ask IsActive(name).
''' </summary>
Public Module DeepCommandManager
    Private ReadOnly Commands As New Dictionary(Of String, DeepCommand)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>Registers a command; a command registered again under the same name replaces the old one.</summary>
    Public Sub AddCommand(ByVal Command As DeepCommand)
        If Command Is Nothing Then Exit Sub
        Commands(Command.Name) = Command
    End Sub

    ''' <summary>True if the named command is pressed. Unknown names are never active.</summary>
    Public Function IsActive(ByVal CommandName As String) As Boolean
        Dim C As DeepCommand = Nothing
        If CommandName Is Nothing Then Return False
        If Commands.TryGetValue(CommandName, C) Then Return C.IsActive
        Return False
    End Function

    ''' <summary>
    ''' Presses or releases the named command. Pressing it releases every other command first
    ''' and starts the clicks of the section views afresh.
    ''' </summary>
    Public Sub PushButton(ByVal CommandName As String, ByVal Pressed As Boolean)
        Dim C As DeepCommand = Nothing
        If CommandName Is Nothing OrElse Not Commands.TryGetValue(CommandName, C) Then Exit Sub
        If Pressed Then
            For Each other As DeepCommand In Commands.Values
                If other IsNot C AndAlso other.IsActive Then other.SetState(False)
            Next
            For Each View As FormMainNew In MyMainForm.tabFormHash.Values
                View.ClickIs = 0
            Next
        End If
        C.SetState(Pressed)
    End Sub

    ''' <summary>Releases every command.</summary>
    Public Sub ResetAllCommand()
        For Each C As DeepCommand In Commands.Values
            C.SetState(False)
        Next
    End Sub

    ''' <summary>True if any command is pressed.</summary>
    Public Function IsDrawButtonPushed() As Boolean
        For Each C As DeepCommand In Commands.Values
            If C.IsActive Then Return True
        Next
        Return False
    End Function
End Module
