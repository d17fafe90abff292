Public Class DialogsTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' Presses an Elegant.Ui button the way a mouse click does (it has no PerformClick).
    Private Sub Click(ByVal B As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(B, New Object() {EventArgs.Empty})
    End Sub

    ' The section-rename box (DeepMainElegant.editSectionName) opens with the old name; the name
    ' typed and confirmed with OK comes back through getValue with DialogResult OK, without the
    ' blanks around it.
    <Fact>
    Public Sub GenericInput_OK_ReturnsTypedValue()
        Dim sTitle As String = "Section Edit"
        Dim sMessage As String = "Insert the new section name:"
        Dim sOld As String = "Section 1"
        Dim F As New FRM_GenericInput(sTitle, sMessage, sOld)
        Try
            Assert.Equal(sTitle, F.Text)
            Assert.Equal(sOld, F.getValue)
            F.TXT_Value.Text = "  North wall "
            Click(F.BTNOk)
            Assert.Equal(DialogResult.OK, F.DialogResult)
            Assert.Equal("North wall", F.getValue)
        Finally
            F.Dispose()
        End Try
    End Sub
End Class
