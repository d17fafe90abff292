''' <summary>
''' Program settings (TXTdata\Default.xml): default company and engineer, default unit system of
''' new projects, autosave and its interval in minutes, work directory and temporary files. OK
''' refuses a unit system other than 1 to 6 and an interval that is not a whole number of at least
''' one minute; otherwise it sets the settings and writes the file (WriteSettingsToFile).
''' </summary>
Public Class FRM_Settings
    Inherits Form

    Friend TXT_Company As New TextBox
    Friend TXT_Engineer As New TextBox
    Friend TXT_UnitSystem As New TextBox
    Friend CHK_AutoSave As New CheckBox
    Friend TXT_AutoSaveTime As New TextBox
    Friend CHK_UseWorkDirectory As New CheckBox
    Friend TXT_WorkDirectory As New TextBox
    Friend CHK_TempInMyDocuments As New CheckBox
    Friend WithEvents BTNOk As New Button
    Friend WithEvents BTNCancel As New Button
    Private TBL As New TableLayoutPanel

    ''' <summary>
    ''' Each AddRow adds a label and then its control, so the two-column table puts labels in column
    ''' 0 and controls in column 1; the buttons, added last, share the final row.
    ''' </summary>
    Public Sub New()
        Me.Text = "Settings"
        Me.Size = New Size(460, 330)
        Me.StartPosition = FormStartPosition.CenterParent
        TBL.Dock = DockStyle.Fill
        TBL.ColumnCount = 2
        Me.Controls.Add(TBL)
        AddRow("Default company", TXT_Company, DefaultCompany)
        AddRow("Default engineer", TXT_Engineer, DefaultEngineer)
        AddRow("Unit system of new projects (1 US, 2-6 metric)", TXT_UnitSystem, CStr(ReadSettingsUnitSystem()))
        AddRow("Autosave", CHK_AutoSave, "")
        ' AddRow sets text only on text boxes, so each check box's state is set after its row is
        ' added.
        CHK_AutoSave.Checked = AutoSave
        AddRow("Autosave interval (minutes)", TXT_AutoSaveTime, CStr(AutoSaveTime))
        AddRow("Use work directory", CHK_UseWorkDirectory, "")
        CHK_UseWorkDirectory.Checked = UseWorkDirectory
        AddRow("Work directory", TXT_WorkDirectory, WorkDirectory)
        AddRow("Temporary files in My Documents", CHK_TempInMyDocuments, "")
        CHK_TempInMyDocuments.Checked = WriteTemporaryFilesInMyDocuments
        BTNOk.Text = "OK"
        BTNCancel.Text = "Cancel"
        TBL.Controls.Add(BTNOk)
        TBL.Controls.Add(BTNCancel)
        ' Enter runs BTNOk_Click and Escape runs BTNCancel_Click.
        Me.AcceptButton = BTNOk
        Me.CancelButton = BTNCancel
    End Sub

    ''' <summary>
    ''' A check box keeps its own text, and sValue is ignored for it.
    ''' </summary>
    Private Sub AddRow(ByVal sLabel As String, ByVal C As Control, ByVal sValue As String)
        TBL.Controls.Add(New Label With {.Text = sLabel, .AutoSize = True})
        If TypeOf C Is TextBox Then
            C.Text = sValue
            C.Width = 200
        End If
        TBL.Controls.Add(C)
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Dim Unit, Minutes As Integer
        ' A text such as 7 parses but fails the range check. A text such as abc fails TryParse,
        ' which leaves Unit at 0, so it is rejected either way.
        If Not Integer.TryParse(TXT_UnitSystem.Text.Trim, Unit) OrElse Unit < 1 Or Unit > 6 Then
            MsgBox("The unit system must be a number from 1 to 6.", MsgBoxStyle.OkOnly, "Trench: Warning")
            Exit Sub
        End If
        If Not Integer.TryParse(TXT_AutoSaveTime.Text.Trim, Minutes) OrElse Minutes < 1 Then
            MsgBox("The autosave interval must be a whole number of minutes (1 or more).", MsgBoxStyle.OkOnly, "Trench: Warning")
            Exit Sub
        End If
        ' The shared settings are assigned before the file is written, so a failed write leaves
        ' them changed in memory while the dialog stays open.
        DefaultCompany = TXT_Company.Text
        DefaultEngineer = TXT_Engineer.Text
        AutoSave = CHK_AutoSave.Checked
        AutoSaveTime = Minutes
        UseWorkDirectory = CHK_UseWorkDirectory.Checked
        WorkDirectory = TXT_WorkDirectory.Text
        WriteTemporaryFilesInMyDocuments = CHK_TempInMyDocuments.Checked
        Try
            ' The unit system is passed to the writer rather than assigned to a setting here.
            WriteSettingsToFile(Unit)
        Catch ex As Exception
            MsgBox("The settings could not be saved:" & vbNewLine & ex.Message, MsgBoxStyle.OkOnly, "Trench: Warning")
            Exit Sub
        End Try
        ' Setting DialogResult ends the modal ShowDialog, and the caller reads OK from it.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Nothing is assigned, so every setting keeps its earlier value.
    ''' </summary>
    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

End Class
