''' <summary>
''' Project information (name, file number, engineer, company, date, description) of the project
''' (GeneralInfo) or of one design section (its ProjectInfo and MyInfo). OK writes the texts back
''' into Info; the caller stores it.
''' </summary>
Public Class FRM_ProjectInfo
    Inherits Form

    Friend TXT_Name As New TextBox
    Friend TXT_FileNumber As New TextBox
    Friend TXT_Engineer As New TextBox
    Friend TXT_Company As New TextBox
    Friend TXT_CalcDate As New TextBox
    Friend TXT_Description As New TextBox
    Friend WithEvents BTNOk As New Button
    Friend WithEvents BTNCancel As New Button
    Private TBL As New TableLayoutPanel
    Friend Info As ProjectInformation

    Friend Sub New(ByVal sTitle As String, ByVal MyInfo As ProjectInformation)
        Me.Text = sTitle
        Info = MyInfo
        Me.Size = New Size(420, 280)
        Me.StartPosition = FormStartPosition.CenterParent
        TBL.Dock = DockStyle.Fill
        ' A two-column TableLayoutPanel fills its cells left to right in the order controls are
        ' added, so each AddRow call makes one label-and-box row, and OK and Cancel share the last
        ' row.
        TBL.ColumnCount = 2
        Me.Controls.Add(TBL)
        AddRow("Name", TXT_Name, Info.Name)
        AddRow("File number", TXT_FileNumber, Info.FileNumber)
        AddRow("Engineer", TXT_Engineer, Info.Engineer)
        AddRow("Company", TXT_Company, Info.Company)
        AddRow("Date", TXT_CalcDate, Info.CalcDate)
        AddRow("Description", TXT_Description, Info.Description)
        BTNOk.Text = "OK"
        BTNCancel.Text = "Cancel"
        TBL.Controls.Add(BTNOk)
        TBL.Controls.Add(BTNCancel)
        ' Enter clicks OK and Esc clicks Cancel, so keyboard use runs the same handlers as the
        ' buttons.
        Me.AcceptButton = BTNOk
        Me.CancelButton = BTNCancel
    End Sub

    Private Sub AddRow(ByVal sLabel As String, ByVal T As TextBox, ByVal sValue As String)
        TBL.Controls.Add(New Label With {.Text = sLabel, .AutoSize = True})
        T.Text = sValue
        T.Width = 250
        TBL.Controls.Add(T)
    End Sub

    ''' <summary>
    ''' Every text is copied as typed, without checks, so the date stays free text.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Info.Name = TXT_Name.Text
        Info.FileNumber = TXT_FileNumber.Text
        Info.Engineer = TXT_Engineer.Text
        Info.Company = TXT_Company.Text
        Info.CalcDate = TXT_CalcDate.Text
        Info.Description = TXT_Description.Text
        ' Setting DialogResult and hiding ends a modal ShowDialog, and the caller can read the
        ' result to tell OK from Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Info is left unchanged here, so no field edited in the dialog reaches it.
    ''' </summary>
    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

End Class
